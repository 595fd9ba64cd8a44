' Stand-in for NOAA's CORS archive, geodesy.noaa.gov/corsdata:
' - /corsdata/coord/cors_stations.csv: the network's stations, ROOT/noaa/stations.csv (id,
'   latitude, longitude, ellipsoidal height of the marker, antenna height);
' - /corsdata/rinex/YYYY/DDD/ssss/ssssDDDh.YYo.gz: a station's RINEX 2.11 observations for one GPS
'   hour (h = a..x), 1 s apart, once the hour is over; ssssDDD0.YYo.gz: the whole day, 30 s apart,
'   once the day is over;
' - /corsdata/rinex/YYYY/DDD/brdcDDD0.YYn.gz and brdcDDD0.YYg.gz: the day's GPS ephemerides so far,
'   over the network's region (ROOT/noaa/region.txt), and its GLONASS navigation file.
Imports System.Text.RegularExpressions

Module Noaa
    Sub Serve(ctx As HttpListenerContext)
        Dim p = ctx.Request.Url.AbsolutePath
        If p = "/corsdata/coord/cors_stations.csv" Then Reply(ctx, 200, "id,latitude,longitude,height,antenna" & vbLf & String.Join(vbLf, DataLines("noaa", "stations.csv")) & vbLf, "text/csv") : Return
        Dim m = Regex.Match(p, "^/corsdata/rinex/(\d{4})/(\d{3})/(?:([a-z0-9]{4})/([a-z0-9]{4})(\d{3})([a-x0])\.(\d\d)o|brdc(\d{3})0\.(\d\d)([ng]))\.gz$")
        If Not m.Success Then Reply(ctx, 404, "Not Found") : Return
        Dim day = New DateTime(CInt(m.Groups(1).Value), 1, 1).AddDays(CInt(m.Groups(2).Value) - 1), yy = day.ToString("yy")
        Dim t1 = GpsSeconds(day), now = GpsNow()
        If m.Groups(10).Success Then
            If m.Groups(8).Value <> m.Groups(2).Value Or m.Groups(9).Value <> yy Or t1 > now Then Reply(ctx, 404, "Not Found") : Return
            Dim place = Region("noaa")
            Reply(ctx, 200, Gzip(If(m.Groups(10).Value = "n", NavText(2, place(0), place(1), t1, Math.Min(t1 + 86399, now)), GlonassNav())), "application/gzip")
            Return
        End If
        Dim st = Stations("noaa", "stations.csv").FirstOrDefault(Function(s) s(0).ToLowerInvariant() = m.Groups(3).Value)
        If st Is Nothing Or m.Groups(4).Value <> m.Groups(3).Value Or m.Groups(5).Value <> m.Groups(2).Value Or m.Groups(7).Value <> yy Then Reply(ctx, 404, "Not Found") : Return
        Dim session = m.Groups(6).Value
        Dim a = If(session = "0", t1, t1 + 3600 * (AscW(session) - AscW("a"c))), b = a + If(session = "0", 86400, 3600)
        If b > now Then Reply(ctx, 404, "Not Found") : Return
        Reply(ctx, 200, Gzip(StationObs(st(0).ToUpperInvariant(), Num(st(1)), Num(st(2)), Num(st(3)), Num(st(4)), a, b - 1, If(session = "0", 30, 1))), "application/gzip")
    End Sub
End Module
