' Stand-in for SmartNet's rinex service, {au,nz,us,uk,ca}.smartnet.example/xpos/api, for the
' accounts in ROOT/smartnet/accounts.txt (user,password):
' - POST signin (HTTP Basic user:password): {"client","token"}, which the X-SDC-Client and X-SDC-Auth
'   headers of the other calls carry (401 for an unknown account, 403 for a call without them);
' - GET Sites/nearest/withData?startTime&endTime&latitude&Longitude&radiusOfInterest (metres): the
'   nearest site of this host's network (ROOT/smartnet/sites.csv: host, id, name, latitude,
'   longitude, ellipsoidal height of the marker, antenna height) within the radius, when the span
'   is over, as [{"siteId","siteName","longitude","latitude","height"}]; else [];
' - GET rinex/zulu/{siteId}?startTime&endTime: {"files":[{"fileId"}]}, one file for the span;
' - GET downloads/rinex/zulu/{fileId}: a zip of NAMEDDD0.YYo (RINEX 2.11, 1 s apart, over the span
'   and 2 minutes either side), NAMEDDD0.YYn and NAMEDDD0.YYg.
' Times are UTC, "yyyy-MM-ddTHH:mm:ssZ".
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization

Module SmartNet
    ReadOnly Secret As String = Guid.NewGuid().ToString()

    Function Token(user As String) As String
        Using sha = SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(user & ":" & Secret))).Replace("-", "")
        End Using
    End Function

    Function Zulu(v As String) As Double
        Return GpsSeconds(DateTime.ParseExact(v, "yyyy-MM-dd'T'HH:mm:ss'Z'", CultureInfo.InvariantCulture), True)
    End Function

    Sub Serve(ctx As HttpListenerContext, host As String)
        Dim p = ctx.Request.Url.AbsolutePath, q = ctx.Request.QueryString, json As New JavaScriptSerializer
        Dim accounts = DataLines("smartnet", "accounts.txt").Select(Function(l) l.Split(","c)).ToArray()
        If p = "/xpos/api/signin" Then
            Dim basic = Encoding.UTF8.GetString(Convert.FromBase64String(If(ctx.Request.Headers("Authorization"), "Basic ").Substring(6))).Split({":"c}, 2)
            If Not accounts.Any(Function(a) a(0) = basic(0) AndAlso basic.Length = 2 AndAlso a(1) = basic(1)) Then Reply(ctx, 401, "{""message"":""wrong user name or password""}", "application/json") : Return
            Reply(ctx, 200, json.Serialize(New Dictionary(Of String, String) From {{"client", basic(0)}, {"token", Token(basic(0))}}), "application/json")
            Return
        End If
        Dim client = If(ctx.Request.Headers("X-SDC-Client"), "")
        If Not accounts.Any(Function(a) a(0) = client) OrElse ctx.Request.Headers("X-SDC-Auth") <> Token(client) Then Reply(ctx, 403, "{}", "application/json", "Access denied: sign in to SmartNet first") : Return
        Dim sites = Stations("smartnet", "sites.csv").Where(Function(s) s(0) = host).ToArray()
        If p = "/xpos/api/Sites/nearest/withData" Then
            Dim lat = Num(q("latitude")), lon = Num(q("Longitude")), radius = Num(q("radiusOfInterest")) / 1000
            Dim inRange = sites.Where(Function(s) Km(lat, lon, Num(s(3)), Num(s(4))) <= radius).OrderBy(Function(s) Km(lat, lon, Num(s(3)), Num(s(4)))).ToArray()
            If inRange.Length = 0 OrElse Zulu(q("endTime")) + 120 > GpsNow() Then Reply(ctx, 200, "[]", "application/json") : Return
            Dim s0 = inRange(0)
            Reply(ctx, 200, json.Serialize({New Dictionary(Of String, Object) From {{"siteId", CInt(s0(1))}, {"siteName", s0(2)}, {"longitude", Num(s0(4))}, {"latitude", Num(s0(3))}, {"height", Num(s0(5))}}}), "application/json")
            Return
        End If
        Dim m = Text.RegularExpressions.Regex.Match(p, "^/xpos/api/(rinex|downloads/rinex)/zulu/([^/]+)$")
        If Not m.Success Then Reply(ctx, 404, "{}", "application/json") : Return
        If m.Groups(1).Value = "rinex" Then
            If Not sites.Any(Function(s) s(1) = m.Groups(2).Value) Then Reply(ctx, 404, "{}", "application/json") : Return
            Dim id = m.Groups(2).Value & "_" & Zulu(q("startTime")) & "_" & Zulu(q("endTime"))
            Reply(ctx, 200, json.Serialize(New Dictionary(Of String, Object) From {{"files", {New Dictionary(Of String, String) From {{"fileId", id}}}}}), "application/json")
            Return
        End If
        Dim f = m.Groups(2).Value.Split("_"c), site = sites.FirstOrDefault(Function(s) s(1) = f(0))
        If site Is Nothing Or f.Length <> 3 Then Reply(ctx, 404, "{}", "application/json") : Return
        Dim t1 = Num(f(1)) - 120, t2 = Num(f(2)) + 120, d = GpsDate(t1)
        Dim name = site(2).ToUpperInvariant().PadRight(4, "X"c).Substring(0, 4) & d.DayOfYear.ToString("000") & "0." & d.ToString("yy")
        Reply(ctx, 200, Zip(New Dictionary(Of String, Object) From {
            {name & "o", StationObs(site(2), Num(site(3)), Num(site(4)), Num(site(5)), Num(site(6)), t1, t2, 1)},
            {name & "n", NavText(2, Num(site(3)), Num(site(4)), t1, t2)}, {name & "g", GlonassNav()}}), "application/zip")
    End Sub
End Module
