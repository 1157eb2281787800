' On load, the form gathers CPU name and clock speed, total RAM, OS details, domain, user, host
' name and first IP into one text block. It writes that block to TFout.txt beside the executable
' and closes itself. Errors are skipped, and since the error state is cleared first, only a
' failure in the file steps sets exit code 1.
Public Partial Class MainForm
	Public Sub New()
		'
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		'
		Me.InitializeComponent()
		
	End Sub
	Sub MainFormLoad(sender As Object, e As EventArgs)
		' A failing step is skipped silently, so a WMI or DNS failure just leaves that line out of
		' logs.
		On Error Resume Next
		Dim objWMIService As Object = GetObject("WinMgmts:")
		Dim objItems As Object = objWMIService.instancesof("Win32_Processor")
		Dim objItem As Object
		Dim logs As String
		For Each objItem In objItems
			logs = logs & "CPU: " & objItem.Name.ToString & " " & objItem.CurrentClockSpeed.ToString & " Mhz" & vbCrLf
		Next
		Dim ComputerInfo = My.Computer.Info
		' Bytes divided by 1024 three times give gibibytes, rounded to a whole number; 8589934592
		' bytes gives "8".
		logs = logs &"ram: "& Format(ComputerInfo.TotalPhysicalMemory/1024/1024/1024 , "0") & " GB" & vbCrLf
			
		logs = logs & "OS: " & ComputerInfo.OSFullName & " Version: " & ComputerInfo.OSVersion & " Platform: " & ComputerInfo.OSPlatform & vbCrLf
		logs = logs & "Domain: " & Environment.UserDomainName & vbCrLf
		logs = logs & "User:" & Environment.UserName & vbCrLf
		Dim strHostName As  String = System.Net.Dns.GetHostName()
		Dim sAddress As String = System.Net.Dns.GetHostByName(strHostName).AddressList(0).ToString()
		logs = logs & "Host Name: " & strHostName & vbCrLf
		logs = logs & "IP: " & sAddress & vbCrLf
		Err.Clear()
		' Deleting an existing file first makes AppendText start empty, so the file holds only
		' this run's report.
		If Dir(My.Application.Info.DirectoryPath & "\TFout.txt") <> "" Then
			Kill(My.Application.Info.DirectoryPath & "\TFout.txt")
		End if
		Dim sw As IO.StreamWriter = IO.File.AppendText(My.Application.Info.DirectoryPath & "\TFout.txt")
		sw.WriteLine(logs)
		If sw IsNot Nothing Then sw.Dispose()
		If Err.Number <> 0 Then Environment.ExitCode = 1
		Me.Close
		
	End Sub
	
	
End Class
