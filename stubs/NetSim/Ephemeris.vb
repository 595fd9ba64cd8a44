' Stand-in for the IGS broadcast ephemeris archive, igs.bkg.bund.de/root_ftp/IGS/BRDC/YYYY/DDD/:
' a day's folder lists its merged navigation file, BRDC00WRD_S_YYYYDDD0000_01D_MN.rnx.gz (RINEX 3,
' from 2016 on) and brdcDDD0.YYn.gz (RINEX 2), each holding the simulator's ephemerides for every
' hour of the day gone by so far, over the place in ROOT/igs/region.txt.
Module Ephemeris
    Sub Serve(ctx As HttpListenerContext)
        Dim m = Text.RegularExpressions.Regex.Match(ctx.Request.Url.AbsolutePath, "^/root_ftp/IGS/BRDC/(\d{4})/(\d{3})(/(.*))?$")
        If Not m.Success Then Reply(ctx, 404, "Not Found") : Return
        Dim day = New DateTime(CInt(m.Groups(1).Value), 1, 1).AddDays(CInt(m.Groups(2).Value) - 1)
        Dim t1 = GpsSeconds(day), t2 = Math.Min(t1 + 86399, GpsNow())
        If t2 < t1 Or day.Year <> CInt(m.Groups(1).Value) Then Reply(ctx, 404, "Not Found") : Return
        If Not m.Groups(3).Success Then ctx.Response.Redirect(ctx.Request.Url.AbsolutePath & "/") : ctx.Response.Close() : Return
        Dim rnx3 = "BRDC00WRD_S_" & day.ToString("yyyy") & m.Groups(2).Value & "0000_01D_MN.rnx.gz"
        Dim rnx2 = "brdc" & m.Groups(2).Value & "0." & day.ToString("yy") & "n.gz"
        Dim names = If(day.Year >= 2016, {rnx3, rnx2}, {rnx2})
        Dim file = m.Groups(4).Value, place = Region("igs")
        If file = "" Then
            Reply(ctx, 200, "<html><body><h1>Index of " & ctx.Request.Url.AbsolutePath & "</h1>" & vbLf &
                  String.Join(vbLf, names.Select(Function(n) "<a href=""" & n & """>" & n & "</a><br>")) & vbLf & "</body></html>" & vbLf, "text/html")
        ElseIf names.Contains(file) Then
            Reply(ctx, 200, Gzip(NavText(If(file = rnx3, 3, 2), place(0), place(1), t1, t2)), "application/gzip")
        Else
            Reply(ctx, 404, "Not Found")
        End If
    End Sub
End Module
