' Stand-in for the drone and the base station: writes a flight folder as the drone leaves it
' (raw RTCM log, rover RINEX, Timestamp.MRK, one JPEG per camera event) and the base station's
' files in every kind the program reads (RINEX 3.03/2.11, Hatanaka .yyd, DJI .DAT, .UBX, .ppk).
' Usage: mono GnssSim.exe <outdir> [--start yyyy-mm-ddThh:mm:ss] [--minutes N] [--lat L --lon L --h H]
'        [--events N] [--rate HZ] [--anth M]
' --start is GPS time (default: today 02:00, or yesterday's if that is still ahead); --lat/--lon/--h
' place the base marker (default near Brisbane); --rate is the drone's observation rate (default 5);
' --anth the base antenna height above its marker (default 1.5).
Imports System.IO
Imports System.Drawing
Imports System.Globalization
Imports System.Text

    Module Program
        ReadOnly IC As CultureInfo = CultureInfo.InvariantCulture

        ' Drone antenna east/north/up (m) from the base marker, s seconds after the start: 10 s on
        ' the ground, a climb to 100 m, then a lawnmower pattern at 8 m/s flown over and over.
        Function PathEnu(s As Double) As Double()
            If s < 10 Then Return {20, 0, 0}
            If s < 35 Then Return {20, 0, (s - 10) * 4}
            Dim w As New List(Of Double()) From {New Double() {20, 0}}
            For k = 0 To 5
                Dim n = -100 + 40 * k
                w.Add(If(k Mod 2 = 0, New Double() {-150, n}, New Double() {150, n}))
                w.Add(If(k Mod 2 = 0, New Double() {150, n}, New Double() {-150, n}))
            Next
            w.Add(New Double() {20, 0})
            Dim lens = Enumerable.Range(0, w.Count - 1).Select(Function(i) Math.Sqrt((w(i + 1)(0) - w(i)(0)) ^ 2 + (w(i + 1)(1) - w(i)(1)) ^ 2)).ToList()
            Dim d = ((s - 35) * 8) Mod lens.Sum()
            For i = 0 To lens.Count - 1
                If d <= lens(i) Then Return {w(i)(0) + (w(i + 1)(0) - w(i)(0)) * d / lens(i), w(i)(1) + (w(i + 1)(1) - w(i)(1)) * d / lens(i), 100}
                d -= lens(i)
            Next
            Return {20, 0, 100}
        End Function

        Sub Save(path As String, lines As List(Of String))
            File.WriteAllText(path, String.Join(vbLf, lines) & vbLf)
        End Sub

        Function Main(args As String()) As Integer
            If args.Length = 0 Then Console.Error.WriteLine("usage: GnssSim.exe <outdir> [--start yyyy-mm-ddThh:mm:ss] [--minutes N] [--lat L --lon L --h H] [--events N] [--rate HZ] [--anth M]") : Return 1
            Dim o As New Dictionary(Of String, String)
            For i = 1 To args.Length - 2 Step 2 : o(args(i).TrimStart("-"c)) = args(i + 1) : Next
            Dim g = Function(k As String, d As String) If(o.ContainsKey(k), o(k), d)
            Dim now = DateTime.UtcNow, st = now.Date.AddHours(2)
            If st > now Then st = st.AddDays(-1)
            If o.ContainsKey("start") Then st = DateTime.Parse(o("start"), IC)
            Dim minutes = Double.Parse(g("minutes", "10"), IC), nev = Integer.Parse(g("events", "20"))
            Dim lat = Double.Parse(g("lat", "-27.4698"), IC), lon = Double.Parse(g("lon", "153.0251"), IC), hgt = Double.Parse(g("h", "40"), IC)
            Dim rate = Double.Parse(g("rate", "5"), IC), antH = Double.Parse(g("anth", "1.5"), IC)
            Dim t0 = (st - New DateTime(1980, 1, 6)).TotalSeconds, dur = minutes * 60
            Dim marker = Ecef(lat, lon, hgt), arp = Ecef(lat, lon, hgt + antH), apc = Ecef(lat, lon, hgt + antH + PhaseCentreL1)
            Dim ephs = SkyEphs(lat, lon, t0 + dur / 2)

            ' Base: 1 Hz from 2 minutes before to 2 minutes after the flight.
            Dim bamb As New Dictionary(Of Integer, Integer()), beps As New List(Of Epoch)
            For t = t0 - 120 To t0 + dur + 120
                beps.Add(New Epoch With {.T = t, .Obs = Observe(ephs, apc, t, bamb, 0.2)})
            Next
            ' Drone: antenna path at the chosen rate; truth.txt keeps the simulated positions.
            Dim ramb As New Dictionary(Of Integer, Integer()), reps As New List(Of Epoch), truth As New List(Of String)
            truth.Add("% GPS week, seconds of week, latitude, longitude, ellipsoidal height of the drone antenna")
            For k = 0 To CInt(dur * rate)
                Dim t = t0 + k / rate, e = PathEnu(k / rate), d = Enu2Ecef(lat, lon, e)
                Dim rr = {marker(0) + d(0), marker(1) + d(1), marker(2) + d(2)}, p = Llh(rr)
                reps.Add(New Epoch With {.T = t, .Obs = Observe(ephs, rr, t, ramb, 0.3)})
                truth.Add(String.Format(IC, "{0} {1:0.000} {2:0.000000000} {3:0.000000000} {4:0.0000}", Math.Floor(t / 604800), t Mod 604800, p(0), p(1), p(2)))
            Next

            Dim sd = GpsDate(t0), yy = (sd.Year Mod 100).ToString("00"), doy = sd.DayOfYear.ToString("000")
            Dim bdir = Path.Combine(args(0), "base"), fdir = Path.Combine(args(0), "flight")
            Directory.CreateDirectory(bdir) : Directory.CreateDirectory(fdir)
            Dim r2 = ObsFile(2, "SIMB", marker, antH, beps, 1)
            Save(Path.Combine(bdir, "SIMB.obs"), ObsFile(3, "SIMB", marker, antH, beps, 1))
            Save(Path.Combine(bdir, "SIMB.nav"), NavFile(3, ephs))
            Save(Path.Combine(bdir, "SIMB" & doy & "0." & yy & "o"), r2)
            Save(Path.Combine(bdir, "SIMB" & doy & "0." & yy & "n"), NavFile(2, ephs))
            Save(Path.Combine(bdir, "SIMB" & doy & "0." & yy & "d"), Hatanaka(r2))
            WriteRtcm(Path.Combine(bdir, "SIMB_DJI.DAT"), beps, ephs, apc, 0)
            WriteUbx(Path.Combine(bdir, "SIMB_UBX.UBX"), beps, ephs)
            WriteNovatel(Path.Combine(bdir, "SIMB_NOV.ppk"), beps, ephs)

            Dim pre = Path.Combine(fdir, "DJI_" & GpsDate(t0 - LEAP).ToString("yyyyMMddHHmm") & "_001_")
            WriteRtcm(pre & "PPKRAW.bin", reps, ephs, marker, 0)
            Save(pre & "PPKRAW.obs", ObsFile(3, "DRONE", Ecef(lat, lon, hgt + 100), 0, reps, 1 / rate))
            Save(pre & "PPKRAW.nav", NavFile(3, ephs))
            Save(Path.Combine(args(0), "truth.txt"), truth)
            For Each fl In {pre & "PPKRAW.bin", Path.Combine(bdir, "SIMB_DJI.DAT"), Path.Combine(bdir, "SIMB_UBX.UBX"), Path.Combine(bdir, "SIMB_NOV.ppk")}
                File.SetLastWriteTimeUtc(fl, GpsDate(t0 - LEAP))
            Next

            ' Camera events: Timestamp.MRK (index, seconds of week, [week], N/E/V offset of the camera
            ' from the antenna in mm with V up, camera latitude/longitude/ellipsoidal height, accuracy,
            ' flag) and one photo per event whose EXIF time is the event's UTC second.
            Dim mrk As New List(Of String)
            For k = 1 To nev
                Dim s = 40 + (k - 1) * (dur - 50) / nev + 0.123457 + 0.01 * (k Mod 50), t = t0 + s
                Dim a = PathEnu(s), b = PathEnu(s + 0.2), yaw = Math.Atan2(b(0) - a(0), b(1) - a(1))
                Dim off = {Math.Round(50 * Math.Sin(yaw)), Math.Round(50 * Math.Cos(yaw)), -200.0}
                Dim d = Enu2Ecef(lat, lon, {a(0) + off(0) / 1000, a(1) + off(1) / 1000, a(2) + off(2) / 1000})
                Dim p = Llh({marker(0) + d(0), marker(1) + d(1), marker(2) + d(2)})
                mrk.Add(String.Format(IC, "{0}" & vbTab & "{1:0.000000}" & vbTab & "[{2}]" & vbTab & "{3,6},N" & vbTab & "{4,6},E" & vbTab & "{5,6},V" & vbTab &
                    "{6:0.00000000},Lat" & vbTab & "{7:0.00000000},Lon" & vbTab & "{8:0.000},Ellh" & vbTab & "0.010000, 0.010000, 0.020000" & vbTab & "50,Q",
                    k, t Mod 604800, Math.Floor(t / 604800), off(1), off(0), off(2), p(0), p(1), p(2)))
                Dim jpg = Path.Combine(fdir, "DJI_" & k.ToString("0000") & ".JPG")
                File.WriteAllBytes(jpg, Photo(GpsDate(t - LEAP), 0.3 * Gauss(), -1 + 0.3 * Gauss(), yaw * 180 / Math.PI))
                File.SetLastWriteTimeUtc(jpg, GpsDate(t - LEAP))
            Next
            Save(pre & "Timestamp.MRK", mrk)
            Console.WriteLine("flight: " & fdir & "  base: " & bdir & "  start " & sd.ToString("yyyy-MM-dd HH:mm:ss") & " GPST, " & reps.Count & " drone epochs, " & nev & " events")
            Dim bl = Llh(arp)
            Console.WriteLine(String.Format(IC, "base antenna (ARP) lat/lon/h: {0:0.000000000} {1:0.000000000} {2:0.0000}", bl(0), bl(1), bl(2)))
            Return 0
        End Function

        ' A 64x48 JPEG with EXIF Make/Model/DateTimeOriginal and the drone's XMP attitude tags.
        Function Photo(tm As DateTime, roll As Double, pitch As Double, yaw As Double) As Byte()
            Dim ms As New MemoryStream
            Using bmp As New Bitmap(64, 48), gr = Graphics.FromImage(bmp)
                gr.Clear(Color.FromArgb(90, 140 + CInt(yaw / 4), 70))
                bmp.Save(ms, Imaging.ImageFormat.Jpeg)
            End Using
            Dim jpg = ms.ToArray(), ex As New List(Of Byte)
            ' TIFF, little-endian: IFD0 {Make, Model, ExifIFD} at 8, Model text at 50, ExifIFD at 56, date at 74.
            ex.AddRange(Encoding.ASCII.GetBytes("Exif" & vbNullChar & vbNullChar & "II*" & vbNullChar))
            Dim u16 = Sub(x As Integer) ex.AddRange(BitConverter.GetBytes(CUShort(x)))
            Dim u32 = Sub(x As Integer) ex.AddRange(BitConverter.GetBytes(x))
            Dim ent = Sub(tag As Integer, typ As Integer, cnt As Integer, val As Integer)
                          u16(tag) : u16(typ) : u32(cnt) : u32(val)
                      End Sub
            u32(8) : u16(3) : ent(&H10F, 2, 4, &H494A44) : ent(&H110, 2, 6, 50) : ent(&H8769, 4, 1, 56) : u32(0)
            ex.AddRange(Encoding.ASCII.GetBytes("SIM01" & vbNullChar))
            u16(1) : ent(&H9003, 2, 20, 74) : u32(0)
            ex.AddRange(Encoding.ASCII.GetBytes(tm.ToString("yyyy:MM:dd HH:mm:ss", IC) & vbNullChar))
            Dim xmp = "http://ns.adobe.com/xap/1.0/" & vbNullChar & "<?xpacket begin='' id='W5M0MpCehiHzreSzNTczkc9d'?><x:xmpmeta xmlns:x='adobe:ns:meta/'>" &
                "<rdf:RDF xmlns:rdf='http://www.w3.org/1999/02/22-rdf-syntax-ns#'><rdf:Description rdf:about='' xmlns:tiff='http://ns.adobe.com/tiff/1.0/'" &
                " xmlns:drone-dji='http://www.dji.com/drone-dji/1.0/' tiff:Make='DJI' tiff:Model='SIM01'" &
                String.Format(IC, " drone-dji:FlightRollDegree='{0:+0.00;-0.00}' drone-dji:FlightPitchDegree='{1:+0.00;-0.00}' drone-dji:FlightYawDegree='{2:+0.00;-0.00}'", roll, pitch, yaw) &
                "/></rdf:RDF></x:xmpmeta><?xpacket end='w'?>"
            Dim res As New List(Of Byte)({jpg(0), jpg(1)})
            For Each seg In {ex.ToArray(), Encoding.UTF8.GetBytes(xmp)}
                res.AddRange({&HFF, &HE1, CByte((seg.Length + 2) >> 8), CByte((seg.Length + 2) And 255)})
                res.AddRange(seg)
            Next
            res.AddRange(jpg.Skip(2))
            Return res.ToArray()
        End Function
    End Module
