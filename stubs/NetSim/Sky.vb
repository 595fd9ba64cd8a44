' The simulated GNSS data the network parts serve, made with the GNSS simulator's own code
' (GnssSim, by project reference): a station's RINEX 2.11 observations for a time span, and the
' broadcast ephemerides of the sky over a place for every GPS hour of a span. The simulator's sky is
' the same for every receiver of a 5° cell in one hour, so a station's data fit a flight that the
' simulator made nearby in that hour.
Imports System.IO.Compression

Module Sky
    ReadOnly IC As CultureInfo = CultureInfo.InvariantCulture
    ReadOnly SimLock As New Object

    ' GPS seconds since 1980-01-06 of a time given in GPS time, or in UTC when utc is set.
    Function GpsSeconds(d As DateTime, Optional utc As Boolean = False) As Double
        Return (d - New DateTime(1980, 1, 6)).TotalSeconds + If(utc, LEAP, 0)
    End Function

    ' The current GPS time.
    Function GpsNow() As Double
        Return GpsSeconds(DateTime.UtcNow, True)
    End Function

    ' The broadcast ephemerides over lat/lon for every GPS hour from t1 to t2.
    Function HourEphs(lat As Double, lon As Double, t1 As Double, t2 As Double) As List(Of Eph)
        Dim res As New List(Of Eph)
        SyncLock SimLock
            For hr = Math.Floor(t1 / 3600) To Math.Floor(t2 / 3600)
                res.AddRange(SkyEphs(lat, lon, hr * 3600))
            Next
        End SyncLock
        Return res
    End Function

    ' A station's RINEX 2.11 observation file from t1 to t2 every dt seconds: the marker at
    ' lat/lon/h, the antenna antH above it, its phase observed at the L1 phase centre.
    Function StationObs(marker As String, lat As Double, lon As Double, h As Double, antH As Double, t1 As Double, t2 As Double, dt As Double) As String
        Return RinexText(StationLines(marker, lat, lon, h, antH, t1, t2, dt))
    End Function

    Function StationLines(marker As String, lat As Double, lon As Double, h As Double, antH As Double, t1 As Double, t2 As Double, dt As Double) As List(Of String)
        Dim eps As New List(Of Epoch), amb As New Dictionary(Of Integer, Integer())
        Dim apc = Ecef(lat, lon, h + antH + PhaseCentreL1), ephs As List(Of Eph) = Nothing, hour = -1.0
        SyncLock SimLock
            For t = Math.Ceiling(t1 / dt) * dt To t2 Step dt
                If Math.Floor(t / 3600) <> hour Then
                    hour = Math.Floor(t / 3600)
                    Dim keep = Gnss.Rnd
                    ephs = SkyEphs(lat, lon, t)
                    Gnss.Rnd = keep
                End If
                eps.Add(New Epoch With {.T = t, .Obs = Observe(ephs, apc, t, amb, 0.2)})
            Next
        End SyncLock
        Return ObsFile(2, marker, Ecef(lat, lon, h), antH, eps, dt)
    End Function

    ' The GPS navigation file (RINEX 2.11 or 3.03) over lat/lon for the hours from t1 to t2.
    Function NavText(ver As Integer, lat As Double, lon As Double, t1 As Double, t2 As Double) As String
        Return RinexText(NavFile(ver, HourEphs(lat, lon, t1, t2)))
    End Function

    ' The GLONASS navigation file: the simulator has no GLONASS satellites, so it holds its header.
    Function GlonassNav() As String
        Return RinexText({H("     2.11           G: GLONASS NAV DATA", "RINEX VERSION / TYPE"), H("NetSim".PadRight(20) & "stubs", "PGM / RUN BY / DATE"), H("", "END OF HEADER")}.ToList())
    End Function

    Function RinexText(lines As List(Of String)) As String
        Return String.Join(vbLf, lines.Select(Function(l) l.TrimEnd())) & vbLf
    End Function

    ' A place's latitude and longitude as a region file under ROOT holds them ("lat,lon").
    Function Region(part As String) As Double()
        Return DataLines(part, "region.txt")(0).Split(","c).Select(Function(v) Double.Parse(v, IC)).ToArray()
    End Function

    Function Gzip(text As String) As Byte()
        Dim ms As New MemoryStream
        Using gz As New GZipStream(ms, CompressionLevel.Optimal)
            Dim b = Encoding.ASCII.GetBytes(text)
            gz.Write(b, 0, b.Length)
        End Using
        Return ms.ToArray()
    End Function

    ' A zip holding the named texts or byte arrays.
    Function Zip(files As Dictionary(Of String, Object)) As Byte()
        Dim ms As New MemoryStream
        Using z As New ZipArchive(ms, ZipArchiveMode.Create, True)
            For Each fl In files
                Dim b As Byte() = If(TypeOf fl.Value Is String, Encoding.ASCII.GetBytes(CStr(fl.Value)), fl.Value)
                Using s = z.CreateEntry(fl.Key).Open()
                    s.Write(b, 0, b.Length)
                End Using
            Next
        End Using
        Return ms.ToArray()
    End Function

    ' Distance in km between two places on a sphere of 6371 km.
    Function Km(lat1 As Double, lon1 As Double, lat2 As Double, lon2 As Double) As Double
        Dim r = Math.PI / 180, c = Math.Sin(lat1 * r) * Math.Sin(lat2 * r) + Math.Cos(lat1 * r) * Math.Cos(lat2 * r) * Math.Cos((lon2 - lon1) * r)
        Return 6371 * Math.Acos(Math.Min(1, Math.Max(-1, c)))
    End Function

    ' Rows of a comma-separated station file under ROOT, split into fields.
    Function Stations(ParamArray parts As String()) As String()()
        Return DataLines(parts).Select(Function(l) l.Split(","c).Select(Function(f) f.Trim()).ToArray()).ToArray()
    End Function

    Function Num(s As String) As Double
        Return Double.Parse(s, IC)
    End Function
End Module
