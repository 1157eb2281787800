' Each test starts the built audit.exe as its users do, from a copy of its folder that holds a stale TFout.txt,
' and compares the report with what this machine tells of itself.
Public Class ReportTests
	''' <summary>
	''' Copies the build into a fresh temporary folder, seeds it with a stale TFout.txt, runs the
	''' command there through sh, and returns the report's lines; the process must end within 120
	''' seconds with the expected exit code.
	''' </summary>
	Private Shared Function RunAudit(command As String, Optional exitCode As Integer = 0) As String()
		Dim built As String = Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "src", "bin", "Debug", "net48")
		Dim folder As String = Directory.CreateTempSubdirectory("audit").FullName
		For Each builtFile As String In Directory.GetFiles(built)
			File.Copy(builtFile, Path.Combine(folder, Path.GetFileName(builtFile)))
		Next
		' A report left unchanged still reads "stale report", so later asserts can tell it from a
		' newly written one.
		File.WriteAllText(Path.Combine(folder, "TFout.txt"), "stale report")
		Dim start As New ProcessStartInfo("sh", {"-c", command}) With {.WorkingDirectory = folder}
		start.Environment("MONO_IOMAP") = "all"
		Using audit As Process = Process.Start(start)
			Assert.True(audit.WaitForExit(120000), "audit.exe did not end by itself")
			Assert.Equal(exitCode, audit.ExitCode)
		End Using
		Dim report As String() = File.ReadAllLines(Path.Combine(folder, "TFout.txt"))
		Directory.Delete(folder, True)
		Return report
	End Function

	<Fact>
	Sub ReplacesTheReportWithThisMachinesFacts()
		Dim report As String() = RunAudit("xvfb-run -a mono audit.exe")
		Assert.DoesNotContain("stale report", report)

		Dim cpuinfo As String() = File.ReadAllLines("/proc/cpuinfo")
		Dim fieldValues = Function(name As String) cpuinfo.Where(Function(l) l.Split(":"c)(0).Trim() = name).Select(Function(l) l.Substring(l.IndexOf(":") + 1).Trim())
		' Without any physical id line the count is still 1, so one CPU line is expected; ids 0
		' and 1 would expect two.
		Dim processors As Integer = Math.Max(1, fieldValues("physical id").Distinct().Count())
		Dim cpuLines As String() = report.TakeWhile(Function(l) l.StartsWith("CPU: ")).ToArray()
		Assert.Equal(processors, cpuLines.Length)
		' With no model name the one pattern left becomes "CPU:  <digits> Mhz".
		Dim models = fieldValues("model name").DefaultIfEmpty("")
		Assert.All(cpuLines, Sub(l) Assert.Contains(models, Function(m) Regex.IsMatch(l, "^CPU: " & Regex.Escape(m) & " \d+ Mhz$")))

		' Substring(9) drops "MemTotal:" and Val stops at "kB"; 16384000 kB gives 15.6, rounded to
		' 16 GB.
		Dim memTotalKb As Double = Val(File.ReadAllLines("/proc/meminfo").First(Function(l) l.StartsWith("MemTotal:")).Substring(9))
		' Lines after the CPU block come in a fixed order: ram, OS, three identity lines, then the
		' IP at processors + 5.
		Assert.Equal("ram: " & Math.Round(memTotalKb / 1024 / 1024, MidpointRounding.AwayFromZero) & " GB", report(processors))
		Assert.Matches("^OS: .+ Version: .+ Platform: .+$", report(processors + 1))
		Assert.Equal({"Domain: " & Environment.UserDomainName, "User:" & Environment.UserName, "Host Name: " & Dns.GetHostName()}, report.Skip(processors + 2).Take(3))
		Dim ownAddresses = NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(a) "IP: " & a.Address.ToString())
		Assert.Contains(report(processors + 5), ownAddresses)
	End Sub

	' "Any failing step is skipped and later steps still run": a host name that resolves nowhere leaves the IP empty.
	<Fact>
	Sub WritesAnEmptyAddressForAHostNameThatResolvesNowhere()
		' unshare -u gives sh its own host name, and the .invalid domain never resolves.
		Dim report As String() = RunAudit("unshare -u sh -c 'hostname audit-test.invalid; xvfb-run -a mono audit.exe'")
		Assert.Equal({"Host Name: audit-test.invalid", "IP: "}, report.SkipWhile(Function(l) Not l.StartsWith("Host Name: ")).Take(2))
	End Sub

	<Fact>
	Sub EndsWithExitCode1WhereTheReportCannotBeWritten()
		' As nobody the read-only folder cannot take a new TFout.txt, so the stale text must
		' survive.
		Assert.Equal({"stale report"}, RunAudit("chmod 555 .; runuser -u nobody -- xvfb-run -a mono audit.exe", 1))
	End Sub
End Class
