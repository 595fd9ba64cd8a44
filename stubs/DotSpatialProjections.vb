' Stand-in for DotSpatial.Projections, which NuGet does not serve here: it parses proj4 strings and
' hands the arithmetic to ProjNET (map projections; the towgs84 datum step is a plain Helmert below,
' because ProjNET's own is about 1 cm off). Only the members that PhotoPPK calls are provided.
Imports System.Globalization
Imports PN = ProjNet.CoordinateSystems
Imports PT = ProjNet.CoordinateSystems.Transformations

Namespace DotSpatial.Projections

    Public Enum DatumType
        Unknown
        Param3
        Param7
        GridShift
        WGS84
    End Enum

    ''' <summary>Ellipsoid and shift to WGS84 (towgs84, position-vector convention, rotations in arc-seconds, scale in ppm).</summary>
    Public Class Datum
        Public Property Name As String
        Public Property DatumType As DatumType
        ''' <summary>Kept for callers only: no grid files are read, the towgs84 parameters (if any) are used instead.</summary>
        Public Property NadGrids As String()
        Friend SemiMajor As Double
        Friend SemiMinor As Double
        Friend InverseFlattening As Double ' 0 when the ellipsoid is given by a and b
        Friend ToWgs84 As Double() ' Nothing: unknown datum, latitude and longitude are taken unchanged
    End Class

    Public Class GeographicInfo
        Public Property Name As String
        Public Property Datum As New Datum()
    End Class

    Public Class ProjectionTransform
        Public Property Proj4Name As String
    End Class

    Public Class ProjectionInfo
        Public Property Name As String
        Public Property GeographicInfo As New GeographicInfo()
        Public Property Transform As ProjectionTransform
        Friend ToMeter As Double = 1
        Friend Definition As String
        Private ReadOnly Params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Friend ReadOnly Property IsLatLon As Boolean
            Get
                Return Transform.Proj4Name = "longlat"
            End Get
        End Property

        Public Overrides Function ToString() As String
            If Not String.IsNullOrEmpty(Name) Then Return Name
            If Not String.IsNullOrEmpty(GeographicInfo.Name) Then Return GeographicInfo.Name
            Return Definition
        End Function

        Private Shared ReadOnly Ellipsoids As New Dictionary(Of String, Double())(StringComparer.OrdinalIgnoreCase) From {
            {"WGS84", {6378137, 0, 298.257223563}}, {"GRS80", {6378137, 0, 298.257222101}},
            {"intl", {6378388, 0, 297}}, {"aust_SA", {6378160, 0, 298.25}},
            {"bessel", {6377397.155, 0, 299.1528128}}, {"airy", {6377563.396, 0, 299.3249646}},
            {"clrk66", {6378206.4, 6356583.8, 0}}, {"clrk80", {6378249.145, 0, 293.4663}},
            {"krass", {6378245, 0, 298.3}}, {"WGS72", {6378135, 0, 298.26}}}

        ' datum name -> ellipsoid, towgs84, geographic name. NAD27 has no grids here, so the mean CONUS 3-parameter shift is used.
        Private Shared ReadOnly Datums As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase) From {
            {"WGS84", {"WGS84", New Double() {0, 0, 0}, "GCS_WGS_1984"}},
            {"NAD83", {"GRS80", New Double() {0, 0, 0}, "GCS_North_American_1983"}},
            {"NAD27", {"clrk66", New Double() {-8, 160, 176}, "GCS_North_American_1927"}},
            {"potsdam", {"bessel", New Double() {598.1, 73.7, 418.2, 0.202, 0.045, -2.455, 6.7}, "GCS_Deutsches_Hauptdreiecksnetz"}},
            {"OSGB36", {"airy", New Double() {446.448, -125.157, 542.06, 0.15, 0.247, 0.842, -20.489}, "GCS_OSGB_1936"}},
            {"nzgd49", {"intl", New Double() {59.47, -5.04, 187.44, 0.47, -0.1, 1.024, -4.5993}, "GCS_New_Zealand_1949"}}}

        Private Shared ReadOnly Units As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase) From {
            {"m", 1}, {"km", 1000}, {"ft", 0.3048}, {"us-ft", 1200 / 3937}}

        Private Function Num(key As String, Optional dflt As Double = 0) As Double
            Dim s As String = Nothing
            If Params.TryGetValue(key, s) AndAlso s <> "" Then Return Double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture)
            Return dflt
        End Function

        ''' <summary>Reads a proj4 string. Spaces around '+' and '=' are tolerated ("+ ellps = aust_SA").</summary>
        Public Shared Function FromProj4String(proj4String As String) As ProjectionInfo
            Dim p As New ProjectionInfo With {.Definition = proj4String}
            For Each part In proj4String.Split("+"c)
                Dim kv = part.Split(New Char() {"="c}, 2)
                If kv(0).Trim() <> "" Then p.Params(kv(0).Trim()) = If(kv.Length > 1, kv(1).Trim(), "")
            Next
            Dim proj As String = Nothing
            If Not p.Params.TryGetValue("proj", proj) Then Throw New ArgumentException("No +proj in " & proj4String)
            If {"latlong", "lonlat", "latlon"}.Contains(proj.ToLowerInvariant()) Then proj = "longlat"
            p.Transform = New ProjectionTransform With {.Proj4Name = proj.ToLowerInvariant()}

            Dim d = p.GeographicInfo.Datum
            Dim ellps = "WGS84", datumName As String = Nothing, s As String = Nothing
            If p.Params.TryGetValue("datum", datumName) Then
                Dim def As Object() = Nothing
                ' Only the six datums in the table above are known here, and NAD27 gets a fixed
                ' three-parameter shift where DotSpatial reads its grid files.
                If Not Datums.TryGetValue(datumName, def) Then Throw New NotSupportedException("datum " & datumName)
                ellps = CStr(def(0)) : d.ToWgs84 = CType(def(1), Double()) : p.GeographicInfo.Name = CStr(def(2))
                d.DatumType = If(d.ToWgs84.Length = 7, DatumType.Param7, If(ellps = "WGS84", DatumType.WGS84, DatumType.Param3))
            End If
            If p.Params.TryGetValue("ellps", s) Then ellps = s
            Dim e As Double() = Nothing
            If p.Params.ContainsKey("a") Then
                ellps = "User" : e = {p.Num("a"), p.Num("b"), p.Num("rf")}
            ElseIf Not Ellipsoids.TryGetValue(ellps, e) Then
                ' The table holds ten ellipsoid names, and any other +ellps value throws
                ' NotSupportedException. DotSpatial recognises many more proj4 ellipsoid names.
                Throw New NotSupportedException("ellps " & ellps)
            End If
            d.SemiMajor = e(0) : d.SemiMinor = e(1) : d.InverseFlattening = e(2)
            If d.InverseFlattening = 0 AndAlso d.SemiMinor = 0 Then d.SemiMinor = d.SemiMajor

            If p.Params.TryGetValue("towgs84", s) Then
                Dim t = s.Split(","c).Select(Function(v) Double.Parse(v.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture)).ToArray()
                d.ToWgs84 = t : d.DatumType = If(t.Length = 7, DatumType.Param7, DatumType.Param3)
            ElseIf d.ToWgs84 Is Nothing AndAlso (ellps.ToUpperInvariant() = "WGS84" OrElse ellps.ToUpperInvariant() = "GRS80") Then
                d.ToWgs84 = {0, 0, 0} : d.DatumType = DatumType.WGS84
            End If
            If p.GeographicInfo.Name Is Nothing Then p.GeographicInfo.Name = If(ellps.ToUpperInvariant() = "WGS84" AndAlso d.ToWgs84 IsNot Nothing, "GCS_WGS_1984", "GCS_" & ellps)
            d.Name = "D_" & p.GeographicInfo.Name.Replace("GCS_", "")

            ' Only m, km, ft and us-ft are accepted here, and any other +units value throws.
            ' DotSpatial reads a longer list of proj4 unit names.
            If p.Params.TryGetValue("units", s) AndAlso Not Units.TryGetValue(s, p.ToMeter) Then Throw New NotSupportedException("units " & s)
            If p.Params.ContainsKey("to_meter") Then p.ToMeter = p.Num("to_meter")
            Return p
        End Function

        ''' <summary>The EPSG codes whose definition follows from the code itself: 4326, and UTM zones on WGS84
        ''' (326zz north, 327zz south), NAD83 (269zz), ETRS89 (258zz), GDA94 MGA (283zz) and GDA2020 MGA (78zz).</summary>
        Public Shared Function FromEpsgCode(code As Integer) As ProjectionInfo
            Dim zone = code Mod 100, datum As String
            Select Case code
                Case 4326 : Return FromProj4String("+proj=longlat +datum=WGS84 +no_defs")
                Case 32601 To 32660, 32701 To 32760 : datum = If(code > 32700, "+south ", "") & "+datum=WGS84"
                Case 26901 To 26923 : datum = "+datum=NAD83"
                Case 25828 To 25838 : datum = "+ellps=GRS80 +towgs84=0,0,0,0,0,0,0"
                Case 28348 To 28358, 7846 To 7859 : datum = "+south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0"
                ' Any code outside these ranges throws NotSupportedException in this stub.
                ' DotSpatial instead resolves EPSG codes from its own table of many thousands of
                ' systems.
                Case Else : Throw New NotSupportedException("EPSG:" & code)
            End Select
            Dim info = FromProj4String("+proj=utm +zone=" & zone & " " & datum & " +units=m +no_defs")
            info.Name = "EPSG:" & code
            Return info
        End Function

        Private Shared ReadOnly Cache As New Dictionary(Of String, PT.MathTransform())

        ''' <summary>ProjNET's map projection for this system on its own datum: (0) degrees -> metres, (1) metres -> degrees.
        ''' Nothing for longlat. Foot units are scaled by Reproject.</summary>
        Friend Function Projection() As PT.MathTransform()
            If IsLatLon Then Return Nothing
            SyncLock Cache
                Dim found As PT.MathTransform() = Nothing
                If Cache.TryGetValue(Definition, found) Then Return found
                Dim f As New PN.CoordinateSystemFactory()
                Dim d = GeographicInfo.Datum
                Dim ell = If(d.InverseFlattening > 0,
                    f.CreateFlattenedSphere("E", d.SemiMajor, d.InverseFlattening, PN.LinearUnit.Metre),
                    f.CreateEllipsoid("E", d.SemiMajor, d.SemiMinor, PN.LinearUnit.Metre))
                Dim hd = f.CreateHorizontalDatum("D", Global.ProjNet.CoordinateSystems.DatumType.HD_Geocentric, ell, Nothing)
                Dim gcs = f.CreateGeographicCoordinateSystem("G", PN.AngularUnit.Degrees, hd, PN.PrimeMeridian.Greenwich,
                    New PN.AxisInfo("Lon", PN.AxisOrientationEnum.East), New PN.AxisInfo("Lat", PN.AxisOrientationEnum.North))

                Dim kind As String, prm As New List(Of PN.ProjectionParameter)
                Dim add = Sub(n As String, v As Double) prm.Add(New PN.ProjectionParameter(n, v))
                Select Case Transform.Proj4Name
                    Case "utm"
                        Dim zone = CInt(Num("zone"))
                        If zone < 1 OrElse zone > 60 Then Throw New ArgumentException("UTM zone " & zone)
                        kind = "Transverse_Mercator"
                        add("latitude_of_origin", 0) : add("central_meridian", zone * 6 - 183) : add("scale_factor", 0.9996)
                        add("false_easting", 500000) : add("false_northing", If(Params.ContainsKey("south"), 10000000, 0))
                    Case "tmerc", "merc", "sterea", "stere"
                        kind = If(Transform.Proj4Name = "tmerc", "Transverse_Mercator", If(Transform.Proj4Name = "merc", "Mercator_1SP",
                            If(Transform.Proj4Name = "sterea", "Oblique_Stereographic", "Polar_Stereographic")))
                        add("latitude_of_origin", Num("lat_0")) : add("central_meridian", Num("lon_0"))
                        add("scale_factor", Num("k", Num("k_0", 1)))
                        add("false_easting", Num("x_0")) : add("false_northing", Num("y_0"))
                    Case "lcc", "aea"
                        kind = If(Transform.Proj4Name = "lcc", "Lambert_Conformal_Conic_2SP", "Albers_Conic_Equal_Area")
                        add("standard_parallel_1", Num("lat_1")) : add("standard_parallel_2", Num("lat_2", Num("lat_1")))
                        add("latitude_of_origin", Num("lat_0")) : add("central_meridian", Num("lon_0"))
                        add("false_easting", Num("x_0")) : add("false_northing", Num("y_0"))
                    Case "laea"
                        kind = "Lambert_Azimuthal_Equal_Area"
                        add("latitude_of_center", Num("lat_0")) : add("longitude_of_center", Num("lon_0"))
                        add("false_easting", Num("x_0")) : add("false_northing", Num("y_0"))
                    ' Only eight proj4 names are mapped to ProjNET projections here, and any other
                    ' +proj value throws when the first point is reprojected, not when the string
                    ' is parsed. DotSpatial implements many more projections, for example omerc,
                    ' cass and poly.
                    Case Else
                        Throw New NotSupportedException("proj=" & Transform.Proj4Name)
                End Select
                Dim pcs = f.CreateProjectedCoordinateSystem("P", gcs, f.CreateProjection(kind, kind, prm), PN.LinearUnit.Metre,
                    New PN.AxisInfo("East", PN.AxisOrientationEnum.East), New PN.AxisInfo("North", PN.AxisOrientationEnum.North))
                Dim fwd = New PT.CoordinateTransformationFactory().CreateFromCoordinateSystems(gcs, pcs).MathTransform
                found = {fwd, fwd.Inverse()}
                Cache(Definition) = found
                Return found
            End SyncLock
        End Function

        ''' <summary>True when the datum is known (towgs84, +datum, or a WGS84/GRS80 ellipsoid).</summary>
        Friend ReadOnly Property HasDatum As Boolean
            Get
                Return GeographicInfo.Datum.ToWgs84 IsNot Nothing
            End Get
        End Property
    End Class

    Public NotInheritable Class Reproject
        ''' <summary>Reprojects numPoints points from startIndex: xy holds x,y pairs (longitude first for
        ''' geographic systems), z one height per point. Both arrays are overwritten in place.</summary>
        Public Shared Sub ReprojectPoints(xy As Double(), z As Double(), source As ProjectionInfo, dest As ProjectionInfo, startIndex As Integer, numPoints As Integer)
            Dim srcProj = source.Projection(), dstProj = dest.Projection()
            ' When one side has no datum information, latitude and longitude pass unchanged, as in proj4.
            Dim shift = source.HasDatum AndAlso dest.HasDatum
            For i = startIndex To startIndex + numPoints - 1
                Dim p = New Double() {xy(2 * i), xy(2 * i + 1)}
                Dim h = If(z IsNot Nothing AndAlso i < z.Length, z(i), 0.0)
                If srcProj IsNot Nothing Then p = srcProj(1).Transform(New Double() {p(0) * source.ToMeter, p(1) * source.ToMeter})
                If shift Then ShiftDatum(p(0), p(1), h, source.GeographicInfo.Datum, dest.GeographicInfo.Datum)
                If dstProj IsNot Nothing Then p = dstProj(0).Transform(p) : p(0) /= dest.ToMeter : p(1) /= dest.ToMeter
                xy(2 * i) = p(0) : xy(2 * i + 1) = p(1)
                If z IsNot Nothing AndAlso i < z.Length Then z(i) = h
            Next
        End Sub

        ' The datum step is done here through geocentric coordinates (position-vector Helmert, as proj4's towgs84)
        ' instead of by ProjNET, whose geocentric inverse is off by up to about 1 cm and drops the height.
        Private Shared Sub ShiftDatum(ByRef lon As Double, ByRef lat As Double, ByRef h As Double, src As Datum, dst As Datum)
            If src.SemiMajor = dst.SemiMajor AndAlso src.SemiMinor = dst.SemiMinor AndAlso src.InverseFlattening = dst.InverseFlattening AndAlso
               src.ToWgs84.SequenceEqual(dst.ToWgs84) Then Return
            Const r = Math.PI / 180, sec = Math.PI / 180 / 3600
            Dim e2 = EccSquared(src), n = src.SemiMajor / Math.Sqrt(1 - e2 * Math.Sin(lat * r) ^ 2)
            Dim x = (n + h) * Math.Cos(lat * r) * Math.Cos(lon * r), y = (n + h) * Math.Cos(lat * r) * Math.Sin(lon * r)
            Dim zz = (n * (1 - e2) + h) * Math.Sin(lat * r)
            Dim t = src.ToWgs84.Concat(New Double(6) {}).ToArray() ' to WGS84
            Dim m = 1 + t(6) * 0.000001, rx = t(3) * sec, ry = t(4) * sec, rz = t(5) * sec
            Dim x1 = t(0) + m * (x - rz * y + ry * zz), y1 = t(1) + m * (rz * x + y - rx * zz), z1 = t(2) + m * (-ry * x + rx * y + zz)
            t = dst.ToWgs84.Concat(New Double(6) {}).ToArray() ' from WGS84 (transposed rotation)
            m = 1 + t(6) * 0.000001 : rx = t(3) * sec : ry = t(4) * sec : rz = t(5) * sec
            x1 = (x1 - t(0)) / m : y1 = (y1 - t(1)) / m : z1 = (z1 - t(2)) / m
            x = x1 + rz * y1 - ry * z1 : y = -rz * x1 + y1 + rx * z1 : zz = ry * x1 - rx * y1 + z1
            e2 = EccSquared(dst)
            Dim a = dst.SemiMajor, p = Math.Sqrt(x * x + y * y), phi = Math.Atan2(zz, p * (1 - e2))
            For k = 1 To 6
                n = a / Math.Sqrt(1 - e2 * Math.Sin(phi) ^ 2)
                h = p * Math.Cos(phi) + zz * Math.Sin(phi) - a * a / n
                phi = Math.Atan2(zz, p * (1 - e2 * n / (n + h)))
            Next
            n = a / Math.Sqrt(1 - e2 * Math.Sin(phi) ^ 2)
            h = p * Math.Cos(phi) + zz * Math.Sin(phi) - a * a / n
            lon = Math.Atan2(y, x) / r : lat = phi / r
        End Sub

        Private Shared Function EccSquared(d As Datum) As Double
            Dim f = If(d.InverseFlattening > 0, 1 / d.InverseFlattening, (d.SemiMajor - d.SemiMinor) / d.SemiMajor)
            Return f * (2 - f)
        End Function
    End Class

    Public NotInheritable Class GridShift
        ''' <summary>No grid files are read by this stand-in; datums fall back to their towgs84 parameters.</summary>
        Public Shared Sub InitializeExternalGrids(gridPath As String, recursive As Boolean)
        End Sub
    End Class

End Namespace
