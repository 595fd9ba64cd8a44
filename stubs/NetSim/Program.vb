' Stand-in for the servers PhotoPPK reaches by host name: one program serving plain HTTP on
' 127.0.0.1:8480, behind the nginx front that stubs/netsim.sh sets up for HTTPS (the front hands on
' the host name that was asked for in X-Host), and FTP on 127.0.0.1:21. Each part is in its own file,
' saying what it stands in for; each serves what is asked from the files under ROOT (see
' stubs/README.md) and from the GNSS simulator (GnssSim, by project reference).
' Usage: mono NetSim.exe ROOT        GET http://127.0.0.1:8480/stop ends it.
Imports System.Threading

Module Program
    Public Root As String

    Function Main(args As String()) As Integer
        If args.Length = 0 Then Console.Error.WriteLine("usage: NetSim.exe ROOT") : Return 1
        Root = Path.GetFullPath(args(0))
        Dim http As New HttpListener
        http.Prefixes.Add("http://127.0.0.1:8480/")
        http.Start()
        Dim ftp As New VrsFtp(Path.Combine(Root, "ftp"))
        ftp.Start()
        Console.WriteLine("NetSim: http 127.0.0.1:8480, ftp 127.0.0.1:21, data " & Root)
        Do
            Dim ctx = http.GetContext()
            If ctx.Request.Url.AbsolutePath = "/stop" Then Reply(ctx, 200, "stopping") : Exit Do
            ThreadPool.QueueUserWorkItem(Sub() Handle(ctx))
        Loop
        ftp.Stop()
        http.Stop()
        Return 0
    End Function

    ' Hands the request to the part that stands in for the host it was sent to.
    Sub Handle(ctx As HttpListenerContext)
        Try
            Dim host = If(ctx.Request.Headers("X-Host"), "").ToLowerInvariant()
            Console.WriteLine(Date.UtcNow.ToString("HH:mm:ss ") & ctx.Request.HttpMethod & " " & host & ctx.Request.Url.PathAndQuery)
            If host = "downloads.example" Then
                Downloads.Serve(ctx)
            ElseIf host = "igs.bkg.bund.de" Then
                Ephemeris.Serve(ctx)
            ElseIf host = "geodesy.noaa.gov" Then
                Noaa.Serve(ctx)
            ElseIf host = "rinex-api.alldayrtk.com.au" Then
                AllDayRtk.Serve(ctx)
            ElseIf host.EndsWith(".smartnet.example") Then
                SmartNet.Serve(ctx, host.Split("."c)(0))
            Else
                Reply(ctx, 404, "no such host")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Try
                Reply(ctx, 500, ex.Message)
            Catch
            End Try
        End Try
    End Sub

    Sub Reply(ctx As HttpListenerContext, status As Integer, body As Byte(), Optional type As String = "application/octet-stream", Optional description As String = Nothing)
        ctx.Response.StatusCode = status
        If description IsNot Nothing Then ctx.Response.StatusDescription = description
        ctx.Response.ContentType = type
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.OutputStream.Close()
    End Sub

    Sub Reply(ctx As HttpListenerContext, status As Integer, text As String, Optional type As String = "text/plain", Optional description As String = Nothing)
        Reply(ctx, status, Encoding.UTF8.GetBytes(text), type, description)
    End Sub

    ' A data file's lines under ROOT, blank lines and # comments left out.
    Function DataLines(ParamArray parts As String()) As String()
        Dim file = Path.Combine({Root}.Concat(parts).ToArray())
        If Not IO.File.Exists(file) Then Return {}
        Return IO.File.ReadAllLines(file).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#")).ToArray()
    End Function
End Module
