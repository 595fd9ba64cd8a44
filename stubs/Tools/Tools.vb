' Stand-in for the Windows programs PhotoPPK starts beside PhotoPPK.exe: bin\rnx2rtkp.exe and
' bin\convbin.exe (Debian's rtklib), bin\7z.exe and 7z.exe (p7zip-full), bin\exiftool.exe
' (libimage-exiftool-perl), wget.exe (wget) and bin\crx2rnx.exe. The one exe is copied under each
' name; started as NAME.exe it runs /usr/bin/NAME with the same arguments, Windows paths turned into
' Unix ones (backslashes to '/', drive letter dropped), passing stdout/stderr through and returning
' its exit code; exiftool's text output gets the CRLF line ends that exiftool.exe prints on Windows. crx2rnx, which no package provides, is done here: Compact RINEX 1.0 to RINEX 2.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Module Tools
    Function Main() As Integer
        Dim name = Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location).ToLowerInvariant()
        Dim args = Environment.GetCommandLineArgs().Skip(1).Select(Function(a) Regex.Replace(a.Replace("\", "/"), "^([^:/]*[=<>])?[A-Za-z]:/", "$1/")).ToArray()
        Try
            If name = "crx2rnx" Then Return Crx2Rnx(args)
            Dim psi As New Diagnostics.ProcessStartInfo("/usr/bin/" & name, String.Join(" ", args.Select(Function(a) """" & a.Replace("""", "\""") & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = (name = "exiftool")}
            Using p = Diagnostics.Process.Start(psi)
                If name = "exiftool" Then Console.Write(p.StandardOutput.ReadToEnd().Replace(vbLf, vbCrLf))
                p.WaitForExit()
                Return p.ExitCode
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(name & ": " & ex.Message)
            Return 1
        End Try
    End Function

    ' Applies a Compact RINEX text difference: ' ' keeps the old character, '&' makes a blank.
    Function Undiff(old As String, d As String) As String
        Dim sb As New StringBuilder
        For k = 0 To Math.Max(old.Length, d.Length) - 1
            If k >= d.Length Then
                sb.Append(old(k))
            ElseIf d(k) = " "c Then
                sb.Append(If(k < old.Length, old(k), " "c))
            Else
                sb.Append(If(d(k) = "&"c, " "c, d(k)))
            End If
        Next
        Return sb.ToString()
    End Function

    ' crx2rnx FILE.yyd: writes FILE.yyo beside it (Compact RINEX 1.0, as rnx2crx writes it).
    Function Crx2Rnx(args As String()) As Integer
        Dim inp = args.FirstOrDefault(Function(a) Not a.StartsWith("-"))
        If inp Is Nothing Then Console.Error.WriteLine("usage: crx2rnx file.yyd") : Return 1
        Dim L = File.ReadAllLines(inp), o As New List(Of String), i = 2, ntype = 0
        If Not L(0).StartsWith("1.0") Then Console.Error.WriteLine("crx2rnx: only Compact RINEX 1.0 is supported") : Return 1
        Do
            If L(i).Length > 60 AndAlso L(i).Substring(60).StartsWith("# / TYPES OF OBSERV") Then ntype = CInt(L(i).Substring(0, 6))
            o.Add(L(i)) : i += 1
        Loop Until L(i - 1).Length > 60 AndAlso L(i - 1).Substring(60).StartsWith("END OF HEADER")
        Dim epoch = "", arcs As New Dictionary(Of String, Long()()), flags As New Dictionary(Of String, String)
        Do While i < L.Count AndAlso L(i) <> ""
            If L(i).StartsWith("&") Then epoch = "" : arcs.Clear() : flags.Clear()
            epoch = Undiff(epoch, L(i)).TrimEnd() : i += 2
            Dim ns = CInt(epoch.Substring(29, 3)), na As New Dictionary(Of String, Long()()), nf As New Dictionary(Of String, String)
            For k = 0 To ns - 1 Step 12
                o.Add(If(k = 0, epoch.Substring(0, 32), Space(32)) & epoch.Substring(32 + 3 * k, 3 * Math.Min(12, ns - k)))
            Next
            For s = 0 To ns - 1
                Dim sv = epoch.Substring(32 + 3 * s, 3), tok = L(i).Split({" "c}, ntype + 1), prev As Long()() = Nothing
                i += 1
                arcs.TryGetValue(sv, prev)
                Dim cur(ntype - 1)() As Long, fl = Undiff(If(flags.ContainsKey(sv), flags(sv), ""), If(tok.Length > ntype, tok(ntype), "")).PadRight(2 * ntype)
                Dim rec = ""
                For k = 0 To ntype - 1
                    Dim t = If(k < tok.Length, tok(k), "")
                    If t.Contains("&") Then
                        cur(k) = {CLng(t.Substring(t.IndexOf("&") + 1))}
                    ElseIf t <> "" Then
                        Dim n = Math.Min(prev(k).Length, 3), c(n) As Long
                        c(n) = CLng(t)
                        For j = n - 1 To 0 Step -1 : c(j) = prev(k)(j) + c(j + 1) : Next
                        cur(k) = c
                    End If
                    rec &= If(cur(k) Is Nothing, Space(14), (cur(k)(0) / 1000D).ToString("0.000", Globalization.CultureInfo.InvariantCulture).PadLeft(14)) & fl.Substring(2 * k, 2)
                    If k Mod 5 = 4 Or k = ntype - 1 Then o.Add(rec.TrimEnd()) : rec = ""
                Next
                na(sv) = cur : nf(sv) = fl
            Next
            arcs = na : flags = nf
        Loop
        File.WriteAllText(Regex.Replace(inp, "[dD]$", Function(m) If(m.Value = "d", "o", "O")), String.Join(vbLf, o) & vbLf)
        Return 0
    End Function
End Module
