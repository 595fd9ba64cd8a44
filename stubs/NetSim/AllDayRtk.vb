' Stand-in for the AllDayRTK RINEX API, rinex-api.alldayrtk.com.au, for the Bearer tokens in
' ROOT/alldayrtk/tokens.txt (any other gets 401):
' - POST /List.Sites: the sites of ROOT/alldayrtk/sites.csv (id, latitude, longitude, ellipsoidal
'   height of the marker, antenna height) as [{"id","lat","lng","height"}];
' - POST /Get.Files {"type": "Hourly" or "Daily", "start_time", "end_time" (UTC), "sites": [id]}: a
'   zip of the site's Hatanaka-compressed RINEX 2.11 observations, one file for each hour of the
'   span that is over (SITEDDDh.YYD, 1 s apart) or for each day that is over (SITEDDD0.YYD, 30 s
'   apart), with the span's GPS and GLONASS navigation files (brdcDDD0.YYn, brdcDDD0.YYg); 404 when
'   nothing of the span is over yet.
Imports System.Web.Script.Serialization

Module AllDayRtk
    Sub Serve(ctx As HttpListenerContext)
        Dim auth = If(ctx.Request.Headers("Authorization"), "")
        If Not auth.StartsWith("Bearer ") OrElse Not DataLines("alldayrtk", "tokens.txt").Contains(auth.Substring(7).Trim()) Then
            Reply(ctx, 401, "{""message"":""invalid token""}", "application/json") : Return
        End If
        Dim sites = Stations("alldayrtk", "sites.csv")
        Dim body = New JavaScriptSerializer().DeserializeObject(New StreamReader(ctx.Request.InputStream).ReadToEnd())
        If ctx.Request.Url.AbsolutePath = "/List.Sites" Then
            Reply(ctx, 200, New JavaScriptSerializer().Serialize(sites.Select(Function(s) New Dictionary(Of String, Object) From {
                {"id", s(0)}, {"lat", Num(s(1))}, {"lng", Num(s(2))}, {"height", Num(s(3))}}).ToArray()), "application/json")
        ElseIf ctx.Request.Url.AbsolutePath = "/Get.Files" Then
            Dim site = sites.FirstOrDefault(Function(s) body("sites")(0).ToString() = s(0))
            If site Is Nothing Then Reply(ctx, 404, "{""message"":""no such site""}", "application/json") : Return
            Dim daily = body("type").ToString() = "Daily", stepS = If(daily, 86400, 3600)
            Dim t1 = GpsSeconds(DateTime.Parse(body("start_time").ToString(), CultureInfo.InvariantCulture))
            Dim t2 = GpsSeconds(DateTime.Parse(body("end_time").ToString(), CultureInfo.InvariantCulture))
            Dim files As New Dictionary(Of String, Object), now = GpsNow(), first = Double.NaN, last = 0.0
            For a = Math.Floor(t1 / stepS) * stepS To t2 - 1 Step stepS
                If a + stepS > now Then Exit For
                Dim d = GpsDate(a), name = site(0) & d.DayOfYear.ToString("000") & If(daily, "0", ChrW(AscW("a"c) + d.Hour)) & "." & d.ToString("yy") & "D"
                files(name) = RinexText(Hatanaka(StationLines(site(0), Num(site(1)), Num(site(2)), Num(site(3)), Num(site(4)), a, a + stepS - 1, If(daily, 30, 1))))
                If Double.IsNaN(first) Then first = a
                last = a + stepS - 1
            Next
            If files.Count = 0 Then Reply(ctx, 404, "{""message"":""no data for this span yet""}", "application/json") : Return
            Dim nav = "brdc" & GpsDate(first).DayOfYear.ToString("000") & "0." & GpsDate(first).ToString("yy")
            files(nav & "n") = NavText(2, Num(site(1)), Num(site(2)), first, last)
            files(nav & "g") = GlonassNav()
            Reply(ctx, 200, Zip(files), "application/zip")
        Else
            Reply(ctx, 404, "{""message"":""not found""}", "application/json")
        End If
    End Sub
End Module
