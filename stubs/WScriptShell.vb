' Stand-in for the Windows Script Host's WScript.Shell COM object, which CreateObject("Wscript.shell")
' asks for. Run(command, style, wait) starts the command line's program (the first word, quoted or
' not) with the rest as its arguments, relative to the working directory, and waits when asked. As
' on Windows, a program named without an extension is NAME.exe, and the rest is split into arguments
' by Windows' rules (a backslash is literal except before a quote); each is handed on quoted for
' Mono, which would otherwise read backslashes as escapes.
Imports System.Diagnostics

<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function Run(command As String, Optional windowStyle As Integer = 1, Optional waitOnReturn As Boolean = False) As Integer
        command = command.Trim
        Dim program = If(command.StartsWith(""""), command.Substring(1).Split(""""c)(0), command.Split(" "c)(0))
        Dim rest = command.Substring(Math.Min(command.Length, program.Length + If(command.StartsWith(""""), 2, 0)))
        If IO.Path.GetExtension(program) = "" Then program &= ".exe"
        command = """" & program & """ " & String.Join(" ", WindowsArgs(rest).Select(Function(a) """" & a.Replace("\", "\\").Replace("""", "\""") & """"))
        Dim fileEnd = If(command.StartsWith(""""), command.IndexOf(""""c, 1), command.IndexOf(" "c))
        If fileEnd < 0 Then fileEnd = command.Length
        Dim info As New ProcessStartInfo(IO.Path.GetFullPath(command.Substring(0, fileEnd).Trim(""""c)), command.Substring(Math.Min(fileEnd + 1, command.Length)))
        info.UseShellExecute = False
        Using p = Process.Start(info)
            If Not waitOnReturn Then Return 0
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ' Windows' splitting: blanks outside quotes end an argument, quotes group, and n backslashes
    ' before a quote give n \ 2 backslashes (and a literal quote when n is odd).
    Private Function WindowsArgs(line As String) As List(Of String)
        Dim args As New List(Of String), cur As New System.Text.StringBuilder, quoted = False, started = False, i = 0
        While i < line.Length
            Dim n = 0
            While i < line.Length AndAlso line(i) = "\"c
                n += 1 : i += 1
            End While
            If n > 0 Then
                Dim beforeQuote = i < line.Length AndAlso line(i) = """"c
                cur.Append("\"c, If(beforeQuote, n \ 2, n))
                If beforeQuote And n Mod 2 = 1 Then cur.Append(""""c) : i += 1
                started = True
            ElseIf line(i) = """"c Then
                quoted = Not quoted : started = True : i += 1
            ElseIf (line(i) = " "c Or line(i) = vbTab) And Not quoted Then
                If started Then args.Add(cur.ToString) : cur.Clear() : started = False
                i += 1
            Else
                cur.Append(line(i)) : started = True : i += 1
            End If
        End While
        If started Then args.Add(cur.ToString)
        Return args
    End Function
End Class
