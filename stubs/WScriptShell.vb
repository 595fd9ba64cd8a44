' Stand-in for the Windows Script Host's WScript.Shell COM object, which CreateObject("Wscript.shell")
' asks for. Run(command, style, wait) starts the command line's program (the first word, quoted or
' not) with the rest as its arguments, relative to the working directory, and waits when asked.
Imports System.Diagnostics

<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function Run(command As String, Optional windowStyle As Integer = 1, Optional waitOnReturn As Boolean = False) As Integer
        command = command.Trim
        Dim fileEnd = If(command.StartsWith(""""), command.IndexOf(""""c, 1), command.IndexOf(" "c))
        If fileEnd < 0 Then fileEnd = command.Length
        ' A relative program path ("bin\tool.exe") is found from the working directory, as on Windows.
        Dim program = command.Substring(0, fileEnd).Trim(""""c).Replace("\", "/")
        Dim info As New ProcessStartInfo(If(program.Contains("/"), IO.Path.GetFullPath(program), program), command.Substring(Math.Min(fileEnd + 1, command.Length)))
        info.UseShellExecute = False
        Using p = Process.Start(info)
            If Not waitOnReturn Then Return 0
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function
End Class
