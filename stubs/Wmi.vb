' Stand-in for WMI (Windows Management Instrumentation), which this machine lacks; built in only where
' the build is not on Windows, it answers MainForm's calls from /proc/cpuinfo.
Module Wmi
	' Found before Microsoft.VisualBasic's GetObject; serves MainForm's GetObject("WinMgmts:").
	Function GetObject(PathName As String) As Object
		Return New WmiService
	End Function
End Module

Class WmiService
	' Serves Win32_Processor alone: one per physical id in /proc/cpuinfo, or one in all where there is none.
	Public Function InstancesOf(ClassName As String) As Object
		Dim processors As New Dictionary(Of String, Win32Processor)
		For Each block As String In IO.File.ReadAllText("/proc/cpuinfo").Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
			Dim fields As New Dictionary(Of String, String)
			For Each line As String In block.Split(vbLf)
				Dim colon As Integer = line.IndexOf(":")
				If colon > 0 Then fields(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
			Next
			Dim physicalId As String = If(fields.ContainsKey("physical id"), fields("physical id"), "")
			If Not processors.ContainsKey(physicalId) Then processors(physicalId) = New Win32Processor(fields)
		Next
		Return processors.Values
	End Function
End Class

Class Win32Processor
	Public Name As String = ""
	Public CurrentClockSpeed As Integer

	Sub New(fields As Dictionary(Of String, String))
		Dim value As String = ""
		If fields.TryGetValue("model name", value) Then Name = value
		If fields.TryGetValue("cpu MHz", value) Then CurrentClockSpeed = CInt(Val(value))
	End Sub
End Class
