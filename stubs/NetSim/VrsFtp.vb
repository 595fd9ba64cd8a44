' Stand-in for the VRS service's FTP server, ftp.vrs-service.example, on 127.0.0.1:21: a plain FTP
' server (passive mode) over ROOT/ftp that takes the login it is given (the program's credentials
' are placeholders), with a folder JENOBA/USER_name for each name in ROOT/vrs/users.txt. It answers
' a request as the service does: when the request's T.state file comes in beside its folder T
' (which holds data.zip with analyze.ini, and status.csv), it takes T.state away, checks the request
' and puts qc.zip in the folder, or Error.txt saying what is wrong; when the status.csv sent back
' says "rrun", it puts result.zip there: vrs.obs, vrs.nav and vrs.glo simulated at the requested
' place for the requested span (times in UTC). One session's failure ends that session alone.
Imports System.IO.Compression
Imports System.Net.Sockets
Imports System.Threading

Class VrsFtp
    ReadOnly root As String
    ReadOnly listener As New TcpListener(IPAddress.Loopback, 21)
    Dim running As Boolean = True

    Sub New(ftpRoot As String)
        root = ftpRoot
        For Each u In DataLines("vrs", "users.txt")
            Directory.CreateDirectory(Path.Combine(root, "JENOBA", "USER_" & u))
        Next
    End Sub

    Sub Start()
        listener.Start()
        Dim th As New Thread(Sub()
                                 Do While running
                                     Try
                                         Dim c = listener.AcceptTcpClient()
                                         ThreadPool.QueueUserWorkItem(Sub()
                                                                          Try
                                                                              Session(c)
                                                                          Catch ex As Exception
                                                                              Console.WriteLine(ex.ToString())
                                                                          End Try
                                                                      End Sub)
                                     Catch ex As Exception When Not running
                                     End Try
                                 Loop
                             End Sub) With {.IsBackground = True}
        th.Start()
    End Sub

    Sub [Stop]()
        running = False
        listener.Stop()
    End Sub

    ' The FTP path p (absolute, or relative to cwd) made plain, never above the root.
    Function Resolve(cwd As String, p As String) As String
        Dim parts As New List(Of String)
        For Each s In (If(p.StartsWith("/"), "", cwd) & "/" & p).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If s = ".." Then
                If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
            ElseIf s <> "." Then
                parts.Add(s)
            End If
        Next
        Return "/" & String.Join("/", parts)
    End Function

    Function Local(p As String) As String
        Return Path.Combine(root, p.TrimStart("/"c).Replace("/", Path.DirectorySeparatorChar))
    End Function

    Sub Session(client As TcpClient)
        Dim pasv As TcpListener = Nothing, cwd = "/"
        Using s = client.GetStream(), r As New StreamReader(s, Encoding.ASCII), w As New StreamWriter(s, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
            w.WriteLine("220 VRS service FTP")
            For n = 1 To 10000
                Dim line = r.ReadLine()
                If line Is Nothing Then Exit For
                Dim sp = line.IndexOf(" "c), cmd = If(sp < 0, line, line.Substring(0, sp)).ToUpperInvariant(), arg = If(sp < 0, "", line.Substring(sp + 1).Trim())
                Dim target = Resolve(cwd, If(arg.StartsWith("-"), "", arg)), file = Local(target)
                Select Case cmd
                    Case "USER" : w.WriteLine("331 Password required")
                    Case "PASS" : w.WriteLine("230 Logged in")
                    Case "SYST" : w.WriteLine("215 UNIX Type: L8")
                    Case "PWD", "XPWD" : w.WriteLine("257 """ & cwd & """ is the current directory")
                    Case "TYPE", "MODE", "STRU", "OPTS", "NOOP" : w.WriteLine("200 OK")
                    Case "CWD", "XCWD", "CDUP"
                        If cmd = "CDUP" Then target = Resolve(cwd, "..")
                        If Directory.Exists(Local(target)) Then cwd = target : w.WriteLine("250 OK") Else w.WriteLine("550 No such directory")
                    Case "PASV", "EPSV"
                        pasv = New TcpListener(IPAddress.Loopback, 0)
                        pasv.Start()
                        Dim port = CType(pasv.LocalEndpoint, IPEndPoint).Port
                        w.WriteLine(If(cmd = "PASV", "227 Entering Passive Mode (127,0,0,1," & (port \ 256) & "," & (port Mod 256) & ")", "229 Entering Extended Passive Mode (|||" & port & "|)"))
                    Case "NLST", "LIST"
                        Dim names = If(Directory.Exists(file), Directory.GetFileSystemEntries(file).Select(Function(e) Path.GetFileName(e)).OrderBy(Function(e) e).ToArray(), New String() {})
                        If names.Length = 0 Then
                            w.WriteLine("550 No files found")
                        Else
                            Transfer(w, pasv, Sub(d) d.Write(Encoding.ASCII.GetBytes(String.Join(vbCrLf, names) & vbCrLf), 0, Encoding.ASCII.GetByteCount(String.Join(vbCrLf, names) & vbCrLf)))
                        End If
                        pasv = Nothing
                    Case "RETR"
                        If IO.File.Exists(file) Then Transfer(w, pasv, Sub(d) d.Write(IO.File.ReadAllBytes(file), 0, CInt(New FileInfo(file).Length))) Else w.WriteLine("550 No such file")
                        pasv = Nothing
                    Case "STOR"
                        Dim ms As New MemoryStream
                        Transfer(w, pasv, Sub(d) d.CopyTo(ms), Sub() IO.File.WriteAllBytes(file, ms.ToArray()))
                        pasv = Nothing
                        Arrived(file)
                    Case "SIZE"
                        If IO.File.Exists(file) Then w.WriteLine("213 " & New FileInfo(file).Length) Else w.WriteLine("550 No such file")
                    Case "DELE"
                        If IO.File.Exists(file) Then IO.File.Delete(file) : w.WriteLine("250 Deleted") Else w.WriteLine("550 No such file")
                    Case "MKD", "XMKD"
                        Directory.CreateDirectory(file)
                        w.WriteLine("257 """ & target & """ created")
                    Case "QUIT"
                        w.WriteLine("221 Bye")
                        Exit For
                    Case Else
                        w.WriteLine("502 Not implemented")
                End Select
            Next
        End Using
        client.Close()
    End Sub

    ' Runs one data transfer over the passive connection, then closes it; done runs after the
    ' data connection closes and before the 226 reply.
    Sub Transfer(w As StreamWriter, pasv As TcpListener, move As Action(Of Stream), Optional done As Action = Nothing)
        If pasv Is Nothing Then w.WriteLine("425 Use PASV first") : Return
        w.WriteLine("150 Opening data connection")
        Using d = pasv.AcceptTcpClient(), ds = d.GetStream()
            move(ds)
        End Using
        pasv.Stop()
        If done IsNot Nothing Then done()
        w.WriteLine("226 Transfer complete")
    End Sub

    ' A request's T.state file starts its check; its status.csv saying "rrun" starts its run.
    Sub Arrived(file As String)
        Dim dir = Path.GetDirectoryName(file)
        If file.EndsWith(".state") Then
            Check(Path.Combine(dir, Path.GetFileNameWithoutExtension(file)))
            IO.File.Delete(file)
        ElseIf Path.GetFileName(file) = "status.csv" AndAlso IO.File.ReadAllText(file).Contains("rrun") AndAlso IO.File.Exists(Path.Combine(dir, "qc.zip")) Then
            Run(dir)
        End If
    End Sub

    ' The request in data.zip's analyze.ini: "NN,value..." lines by their number.
    Function Request(dir As String) As Dictionary(Of String, String())
        Dim res As New Dictionary(Of String, String())
        Using z = ZipFile.OpenRead(Path.Combine(dir, "data.zip")), rd As New StreamReader(z.GetEntry("analyze.ini").Open())
            For Each l In rd.ReadToEnd().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                res(l.Split(","c)(0)) = l.Split(","c).Skip(1).ToArray()
            Next
        End Using
        Return res
    End Function

    Function Utc(v As String) As DateTime
        Return DateTime.ParseExact(v, "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
    End Function

    ' Checks the request: the span and the place must be there, and the span over.
    Sub Check(dir As String)
        Dim problem = ""
        Dim q As Dictionary(Of String, String()) = Nothing
        Try
            q = Request(dir)
            Dim t1 = Utc(q("06")(0)), t2 = Utc(q("07")(0)), geo = q("10")
            If geo(0) <> "geo" OrElse Math.Abs(Num(geo(1))) > 90 OrElse Math.Abs(Num(geo(2))) > 180 Then problem = "the place is not given as geo,latitude,longitude,height"
            If t2 <= t1 Then problem = "the span ends before it starts"
            If t2 > DateTime.UtcNow.AddHours(-2) Then problem = "the data for the span are not in yet"
        Catch ex As Exception
            problem = "the request cannot be read: " & ex.Message
        End Try
        If problem <> "" Then IO.File.WriteAllText(Path.Combine(dir, "Error.txt"), problem & vbLf) : Return
        Dim qc = "user " & q("04")(0) & vbLf & "span " & q("06")(0) & " - " & q("07")(0) & " UTC" & vbLf &
                 "place " & String.Join(" ", q("10").Skip(1)) & vbLf & "systems " & String.Join(",", q("02")) & " (GPS served)" & vbLf & "output " & String.Join(",", q("12")) & vbLf
        IO.File.WriteAllBytes(Path.Combine(dir, "qc.zip"), Zip(New Dictionary(Of String, Object) From {{"qc.txt", qc}}))
        IO.File.AppendAllText(Path.Combine(dir, "status.csv"), "2,qc" & vbLf)
    End Sub

    ' Makes the virtual reference station's files for the request.
    Sub Run(dir As String)
        Dim q = Request(dir), geo = q("10")
        Dim t1 = GpsSeconds(Utc(q("06")(0)), True) - 120, t2 = GpsSeconds(Utc(q("07")(0)), True) + 120
        Dim lat = Num(geo(1)), lon = Num(geo(2)), h = Num(geo(3))
        IO.File.WriteAllBytes(Path.Combine(dir, "result.zip"), Zip(New Dictionary(Of String, Object) From {
            {"vrs.obs", StationObs("VRS", lat, lon, h, 0, t1, t2, 1)}, {"vrs.nav", NavText(2, lat, lon, t1, t2)}, {"vrs.glo", GlonassNav()}}))
    End Sub
End Class
