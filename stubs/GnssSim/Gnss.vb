' Stand-in for the GPS constellation: broadcast ephemerides, satellite positions and clocks by the
' IS-GPS-200 equations, and the L1/L2 code and phase a receiver would measure from them.
Imports System.Math

Public Class Eph
    Public Prn, Week, Iode As Integer
    Public Toe, SqrtA, Dn, M0, E, W, Cuc, Cus, Crc, Crs, Cic, Cis, I0, Idot, Omg0, OmgD, Af0, Af1, Af2 As Double
End Class

Public Class Ob
    Public Prn As Integer
    Public P1, L1, S1, P2, L2, S2, El As Double
End Class

Public Module Gnss
    Public Const C As Double = 299792458.0, MU As Double = 398600500000000.0, OMGE As Double = 0.000072921151467
    Public Const SC As Double = 3.1415926535898, F1 As Double = 1575420000.0, F2 As Double = 1227600000.0
    Public ReadOnly LAM1 As Double = C / F1, LAM2 As Double = C / F2
    Public Const WGS_A As Double = 6378137.0, WGS_F As Double = 1 / 298.257223563
    Public Const LEAP As Integer = 18
    Public Rnd As New Random(7)

    Public Function Gauss() As Double
        Return Sqrt(-2 * Log(1 - Rnd.NextDouble())) * Cos(2 * PI * Rnd.NextDouble())
    End Function

    ' Rounds x to a multiple of scale, as the broadcast message would carry it.
    Function Q(x As Double, scale As Double) As Double
        Return Round(x / scale) * scale
    End Function

    Public Function Ecef(lat As Double, lon As Double, h As Double) As Double()
        Dim e2 = WGS_F * (2 - WGS_F), sl = Sin(lat * PI / 180), cl = Cos(lat * PI / 180)
        Dim n = WGS_A / Sqrt(1 - e2 * sl * sl)
        Return {(n + h) * cl * Cos(lon * PI / 180), (n + h) * cl * Sin(lon * PI / 180), (n * (1 - e2) + h) * sl}
    End Function

    ' ECEF to latitude, longitude (degrees) and ellipsoidal height.
    Public Function Llh(r As Double()) As Double()
        Dim e2 = WGS_F * (2 - WGS_F), p = Sqrt(r(0) ^ 2 + r(1) ^ 2), z = r(2), zk = 0.0, v = WGS_A
        Do While Abs(z - zk) >= 0.0001
            zk = z
            Dim s = z / Sqrt(p * p + z * z)
            v = WGS_A / Sqrt(1 - e2 * s * s)
            z = r(2) + v * e2 * s
        Loop
        Return {Atan(z / p) * 180 / PI, Atan2(r(1), r(0)) * 180 / PI, Sqrt(p * p + z * z) - v}
    End Function

    ' Local east/north/up (metres) about lat/lon to an ECEF offset.
    Public Function Enu2Ecef(lat As Double, lon As Double, enu As Double()) As Double()
        Dim sp = Sin(lat * PI / 180), cp = Cos(lat * PI / 180), sl = Sin(lon * PI / 180), cl = Cos(lon * PI / 180)
        Return {-sl * enu(0) - sp * cl * enu(1) + cp * cl * enu(2), cl * enu(0) - sp * sl * enu(1) + cp * sl * enu(2), cp * enu(1) + sp * enu(2)}
    End Function

    ' Azimuth and elevation (radians) of a line of sight d seen from lat/lon.
    Public Function AzEl(lat As Double, lon As Double, d As Double()) As Double()
        Dim sp = Sin(lat * PI / 180), cp = Cos(lat * PI / 180), sl = Sin(lon * PI / 180), cl = Cos(lon * PI / 180)
        Dim e = -sl * d(0) + cl * d(1), n = -sp * cl * d(0) - sp * sl * d(1) + cp * d(2), u = cp * cl * d(0) + cp * sl * d(1) + sp * d(2)
        Return {Atan2(e, n), Atan2(u, Sqrt(e * e + n * n))}
    End Function

    ' Satellite ECEF position and clock bias (s, relativity included) at GPS time t (seconds since
    ' 1980-01-06), by the IS-GPS-200 broadcast ephemeris equations.
    Public Function SatPos(ep As Eph, t As Double, ByRef dts As Double) As Double()
        Dim tk = t - (ep.Week * 604800.0 + ep.Toe), a = ep.SqrtA ^ 2
        Dim m = ep.M0 + (Sqrt(MU / a ^ 3) + ep.Dn) * tk, ek = m, ekp = 0.0
        Do While Abs(ek - ekp) > 0.0000000000001
            ekp = ek
            ek = ek - (ek - ep.E * Sin(ek) - m) / (1 - ep.E * Cos(ek))
        Loop
        Dim nu = Atan2(Sqrt(1 - ep.E ^ 2) * Sin(ek), Cos(ek) - ep.E), ph = nu + ep.W
        Dim s2 = Sin(2 * ph), c2 = Cos(2 * ph)
        Dim u = ph + ep.Cus * s2 + ep.Cuc * c2, r = a * (1 - ep.E * Cos(ek)) + ep.Crs * s2 + ep.Crc * c2
        Dim i = ep.I0 + ep.Cis * s2 + ep.Cic * c2 + ep.Idot * tk
        Dim o = ep.Omg0 + (ep.OmgD - OMGE) * tk - OMGE * ep.Toe
        Dim x = r * Cos(u), y = r * Sin(u)
        dts = ep.Af0 + ep.Af1 * tk + ep.Af2 * tk * tk - 2 * Sqrt(MU * a) * ep.E * Sin(ek) / C ^ 2
        Return {x * Cos(o) - y * Cos(i) * Sin(o), x * Sin(o) + y * Cos(i) * Cos(o), y * Sin(i)}
    End Function

    ' Makes broadcast ephemerides (toe = toc near tMid) for n satellites spread over the sky of
    ' the receiver at rr; every value is rounded to its navigation-message resolution.
    Public Function MakeEphs(rr As Double(), lat As Double, lon As Double, tMid As Double, n As Integer) As List(Of Eph)
        Dim eps As New List(Of Eph), prns = Enumerable.Range(1, 32).OrderBy(Function(x) Rnd.Next()).Take(n).OrderBy(Function(x) x).ToList()
        Dim els = {72, 38, 55, 27, 63, 33, 47, 25, 58, 42, 30, 50}
        Dim week = CInt(Floor(tMid / 604800)), toe = Round((tMid - week * 604800.0) / 16) * 16
        For k = 0 To n - 1
            Dim az = (k * 360.0 / n + Rnd.Next(-12, 12)) * PI / 180, el = els(k Mod els.Length) * PI / 180
            Dim los = Enu2Ecef(lat, lon, {Cos(el) * Sin(az), Cos(el) * Cos(az), Sin(el)})
            Dim a = (5153.6 + Rnd.NextDouble() * 2 - 1) ^ 2
            Dim b = rr(0) * los(0) + rr(1) * los(1) + rr(2) * los(2)
            Dim s = -b + Sqrt(b * b - (rr(0) ^ 2 + rr(1) ^ 2 + rr(2) ^ 2) + a * a)
            Dim p = {rr(0) + s * los(0), rr(1) + s * los(1), rr(2) + s * los(2)}, pn = Sqrt(p(0) ^ 2 + p(1) ^ 2 + p(2) ^ 2)
            Dim inc = (55 + Rnd.NextDouble() * 2 - 1) * PI / 180
            If Abs(p(2) / pn) > 0.99 * Sin(inc) Then inc = Asin(Abs(p(2) / pn) / 0.99)
            Dim su = p(2) / pn / Sin(inc), u = Asin(su)
            If Rnd.Next(2) = 1 Then u = PI - u
            Dim omk = Atan2(p(1), p(0)) - Atan2(Sin(u) * Cos(inc), Cos(u))
            Dim ec = 0.002 + Rnd.NextDouble() * 0.012, w = (Rnd.NextDouble() * 2 - 1) * PI
            Dim nu = u - w, ea = 2 * Atan(Sqrt((1 - ec) / (1 + ec)) * Tan(nu / 2))
            Dim ep As New Eph With {.Prn = prns(k), .Week = week, .Toe = toe, .Iode = Rnd.Next(1, 255)}
            ep.SqrtA = Q(Sqrt(a), 2 ^ -19) : ep.E = Q(ec, 2 ^ -33)
            ep.M0 = Ang(ea - ec * Sin(ea), 31) : ep.W = Ang(w, 31) : ep.I0 = Ang(inc, 31)
            ep.Omg0 = Ang(omk + OMGE * toe, 31)
            ep.Dn = Q((4.3 + Rnd.NextDouble()) * 0.000000001 / SC, 2 ^ -43) * SC
            ep.Idot = Q((Rnd.NextDouble() - 0.5) * 0.0000000006 / SC, 2 ^ -43) * SC
            ep.OmgD = Q(-(7.8 + Rnd.NextDouble()) * 0.000000001 / SC, 2 ^ -43) * SC
            ep.Cuc = Q(Gauss() * 0.000004, 2 ^ -29) : ep.Cus = Q(Gauss() * 0.000004, 2 ^ -29)
            ep.Cic = Q(Gauss() * 0.0000001, 2 ^ -29) : ep.Cis = Q(Gauss() * 0.0000001, 2 ^ -29)
            ep.Crc = Q(200 + Gauss() * 40, 2 ^ -5) : ep.Crs = Q(Gauss() * 50, 2 ^ -5)
            ep.Af0 = Q(Gauss() * 0.0001, 2 ^ -31) : ep.Af1 = Q(Gauss() * 0.000000000005, 2 ^ -43)
            eps.Add(ep)
        Next
        Return eps
    End Function

    ' The simulated sky: the ephemerides of the satellites over the 5° cell that holds lat/lon, for
    ' the GPS hour that holds t (toe at its middle). Every receiver simulated in that cell and hour
    ' (a drone, its base, a network's stations) sees the same satellites, as receivers near each
    ' other do.
    Public Function SkyEphs(lat As Double, lon As Double, t As Double) As List(Of Eph)
        Dim clat = Floor(lat / 5) * 5 + 2.5, clon = Floor(lon / 5) * 5 + 2.5
        Rnd = New Random(7)
        Return MakeEphs(Ecef(clat, clon, 0), clat, clon, Floor(t / 3600) * 3600 + 1800, 10)
    End Function

    Function Ang(x As Double, bits As Integer) As Double
        x = IEEERemainder(x, 2 * PI)
        Return Q(x / SC, 2 ^ -bits) * SC
    End Function

    ' Hydrostatic Saastamoinen zenith delay on the standard atmosphere with the Niell hydrostatic
    ' mapping function: the model RTKLIB subtracts, so base and rover see the same troposphere.
    Function Tropo(llh As Double(), el As Double, doy As Double) As Double
        Dim h = Max(llh(2), 0), lat = llh(0)
        Dim pres = 1013.25 * (1 - 0.000022557 * h) ^ 5.2568
        Dim zhd = 0.0022768 * pres / (1 - 0.00266 * Cos(2 * lat * PI / 180) - 0.00028 * h / 1000.0)
        Dim av = {{0.0012769934, 0.001268323, 0.0012465397, 0.0012196049, 0.0012045996}, {0.0029153695, 0.0029152299, 0.0029288445, 0.0029022565, 0.0029024912}, {0.062610505, 0.062837393, 0.063721774, 0.063824265, 0.064258455}}
        Dim am = {{0, 0.000012709626, 0.000026523662, 0.000034000452, 0.000041202191}, {0, 0.000021414979, 0.000030160779, 0.000072562722, 0.00011723375}, {0, 0.0000901284, 0.000043497037, 0.00084795348, 0.0017037206}}
        Dim y = (doy - 28) / 365.25 + If(lat < 0, 0.5, 0), cy = Cos(2 * PI * y), al = Abs(lat)
        Dim ah(2) As Double
        For i = 0 To 2
            ah(i) = Interp(av, i, al) - Interp(am, i, al) * cy
        Next
        Dim dm = (1 / Sin(el) - Mapf(el, 0.0000253, 0.00549, 0.00114)) * llh(2) / 1000.0
        Return zhd * (Mapf(el, ah(0), ah(1), ah(2)) + dm)
    End Function

    Function Interp(t As Double(,), row As Integer, lat As Double) As Double
        Dim i = CInt(Floor(lat / 15))
        If i < 1 Then Return t(row, 0)
        If i > 4 Then Return t(row, 4)
        Dim d = lat / 15 - i
        Return t(row, i - 1) * (1 - d) + t(row, i) * d
    End Function

    Function Mapf(el As Double, a As Double, b As Double, cc As Double) As Double
        Dim s = Sin(el)
        Return (1 + a / (1 + b / (1 + cc))) / (s + a / (s + b / (s + cc)))
    End Function

    ' One receiver epoch at GPS time t for antenna position rr: code and phase on L1 and L2 with
    ' the receiver's integer ambiguities amb(prn) and white noise; satellites under 10° are left out.
    Public Function Observe(eps As List(Of Eph), rr As Double(), t As Double, amb As Dictionary(Of Integer, Integer()), codeSd As Double) As List(Of Ob)
        Dim res As New List(Of Ob), g = Llh(rr)
        Dim doy = (New DateTime(1980, 1, 6).AddSeconds(t - LEAP)).DayOfYear
        For Each ep In eps
            Dim tau = 0.075, dts = 0.0, rs As Double() = Nothing, rho = 0.0
            For it = 1 To 3
                rs = SatPos(ep, t - tau, dts)
                rho = Sqrt((rs(0) - rr(0)) ^ 2 + (rs(1) - rr(1)) ^ 2 + (rs(2) - rr(2)) ^ 2)
                tau = rho / C
            Next
            rho += OMGE * (rs(0) * rr(1) - rs(1) * rr(0)) / C
            Dim ae = AzEl(g(0), g(1), {rs(0) - rr(0), rs(1) - rr(1), rs(2) - rr(2)})
            If ae(1) < 10 * PI / 180 Then Continue For
            If Not amb.ContainsKey(ep.Prn) Then amb(ep.Prn) = {Rnd.Next(-150, 150), Rnd.Next(-150, 150)}
            Dim r = rho - C * dts + Tropo(g, ae(1), doy)
            Dim sn = Round((32 + 18 * Sin(ae(1))) * 4) / 4
            res.Add(New Ob With {.Prn = ep.Prn, .El = ae(1),
                .P1 = r + Gauss() * codeSd, .L1 = (r + Gauss() * 0.002) / LAM1 + amb(ep.Prn)(0), .S1 = sn,
                .P2 = r + Gauss() * codeSd, .L2 = (r + Gauss() * 0.002) / LAM2 + amb(ep.Prn)(1), .S2 = sn - 6})
        Next
        Return res.OrderBy(Function(o) o.Prn).ToList()
    End Function
End Module
