' Converts single points between the coordinate system named by the shared Projection string and
' geographic longitude/latitude, and prepares a raw receiver log for RINEX conversion.
' coords_to_wgs and coords_to_projected each attach any grid-shift file to the shared projections
' object, pick a transform by Projection, then adjust the height by the geoid named in geoid_name,
' convert feet and round. Local_CS relies on to_local, whose affine terms and shift values must be
' loaded before it is used. rtcmConvert reads mrk_file and folder_path, stamps the raw .bin file
' with the mark time, and then either runs convbin or downloads navigation data. Failures return
' {-1,-1,-1} or end silently.
Option Infer Off
Imports System.Data.OleDb
Imports GeodesicLib
Imports System.IO.Ports
Imports System.Text
Imports System.Net.NetworkInformation
Imports System.Math
Imports MathNet.Numerics.Statistics
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Xml.Serialization
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports System.Web
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports DotSpatial
Imports DotSpatial.Projections
Imports ESRI.ArcGIS.Geometry
Imports System.Globalization.NumberStyles
Imports System.Device.Location
Imports System.Web.UI.WebControls
Imports NM = MathNet.Numerics.LinearAlgebra.Matrix(Of Double)
Imports SM = Microsoft.SqlServer.Management.Smo

Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.SqlServer
Imports System.Collections.Generic
Imports System.Xml
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Text.Encoding
Imports Newtonsoft.Json.Serialization
Imports RestSharp
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StatusBar
Imports System.Web.Script.Serialization
Imports Hashids.net
Imports System.Security.Claims
Imports System.Xml.XPath
Imports System.Web.UI.WebControls.Expressions
Imports System.Web.UI
Imports System.IO.Compression
Imports ESRI.ArcGIS.Controls


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row index into geotg_form.jgdlst for the JGD branch of coords_to_projected. That branch
    ''' advances it by one per call and this file never resets it, so points must be converted in
    ''' list order.
    ''' </summary>
    Public Shared cnt As Integer
    Public folder_path As String
    ''' <summary>
    ''' Selects the conversion branch by exact text, except GDA2020, which matches any name
    ''' containing it.
    ''' </summary>
    Public Shared Projection As String = "WGS"
    ''' <summary>
    ''' Inserted into the UTM proj4 strings of GDA2020, BW66, BW66s and Higgins, all of which also
    ''' carry +south.
    ''' </summary>
    Public Shared UTM_zone As Integer
    ''' <summary>
    ''' Tab-separated marks file read by rtcmConvert. Its second field is GPS seconds and its third
    ''' is a bracketed GPS week.
    ''' </summary>
    Private mrk_file As String
    ''' <summary>
    ''' rtcmConvert compares this day of year with that of the first mark to decide whether a second
    ''' navigation file is downloaded.
    ''' </summary>
    Public t_end As Date
    ''' <summary>
    ''' Late-bound matrices used by to_local. X_G_L is multiplied as a six-row column of affine
    ''' terms, and Z_G_L as a three-row column for a height plane.
    ''' </summary>
    Private X_G_L, Z_G_L As Object
    ''' <summary>
    ''' Origin that to_local subtracts before applying X_G_L and Z_G_L and adds back afterwards, so
    ''' those terms act on offsets from this point.
    ''' </summary>
    Private xshift, yshift As Double
    ''' <summary>
    ''' The proj4 definition that to_local projects with before its affine step.
    ''' </summary>
    Private lcs_proj As String
    ''' <summary>
    ''' Cleared by the WGS and longlat paths and set by the JGD path of coords_to_projected.
    ''' </summary>
    Public Shared Custom_CS As Boolean
    ''' <summary>
    ''' Shared across calls and both directions. The grid assignments below change this object in
    ''' place, so a grid attached once stays attached for later calls.
    ''' </summary>
    Public Shared projections As ProjectionInfo
    ''' <summary>
    ''' When set, projected values are in feet, and both methods convert with 0.3048 metres per
    ''' foot.
    ''' </summary>
    Public Shared is_feet As Boolean
    Public Shared OSTN02 As Boolean
    Public Shared OSTN15 As Boolean

    Private Sub dms_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub advanced_options_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub advanced_Enter(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' Turns projected or local e/n/h into longitude, latitude and a height, returned as a
    ''' Double(2) typed as Object. h is in metres unless is_feet is set. Any exception inside yields
    ''' {-1,-1,-1}, so callers must test for that triple.
    ''' </summary>
    Function coords_to_wgs(ByVal e As Double, ByVal n As Double, ByVal h As Double)
        'unit is in meters
        Dim geoid_height As Double
        Dim res As String = ""
        Dim xy(1) As Double
        Dim z(0) As Double
        Dim Out() As Double
        xy(0) = e
        xy(1) = n
        z(0) = h
        ReDim Out(2)
        Try

            ' check_local runs first for both systems that depend on locally loaded parameters.
            If Projection = "Local_CS" Or Projection = "XML" Then
                check_local()
            End If
            If projections IsNot Nothing Then
                If projections.Name IsNot Nothing Then


                    ' These checks test projections.Name, except OSGB_1936, which tests the
                    ' geographic datum name. More than one can match the same name, and a later
                    ' match replaces the grid set by an earlier one.
                    If projections.Name.Contains("DHDN") Then
                        'DHDN
                        Dim nad_grids As String() = {"@germany"}
                        projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                        projections.GeographicInfo.Datum.NadGrids = nad_grids
                    End If
                    If projections.Name.Contains("AGD_1966") Then
                        'agd_1966
                        Dim nad_grids As String() = {"@A66_NAT"}
                        projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                        projections.GeographicInfo.Datum.NadGrids = nad_grids
                    End If
                    If projections.Name.Contains("AGD_1984") Then
                        'agd_1984
                        Dim nad_grids As String() = {"@A84_NAT"}
                    End If
                    If projections.Name.Contains("NZGD_1949") Then
                        'NZGD_1949
                        Dim nad_grids As String() = {"@NZGD2KGR"}
                        projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                        projections.GeographicInfo.Datum.NadGrids = nad_grids
                    End If
                    If projections.GeographicInfo.Name.Contains("OSGB_1936") Then
                        Dim nad_grids As String() = {"@ENGLAND"}
                        If OSTN02 Then
                            nad_grids(0) = "@OSTN02"
                        End If
                        If OSTN15 Then
                            nad_grids(0) = "@OSTN15_2"
                        End If
                        projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                        projections.GeographicInfo.Datum.NadGrids = nad_grids
                    End If
                End If
            End If

            ' BL72 replaces the shared projections object with a fixed Lambert definition plus the
            ' @Lb72 grid. The replacement stays in the shared field after this call.
            If Projection = "BL72" Then
                projections = ProjectionInfo.FromProj4String("+proj=lcc +lat_1=49.83333333333334 +lat_2=51.16666666666666 +lat_0=90 +lon_0=4.356939722222222 +x_0=150000.01256 +y_0=5400088.4378 +ellps=intl +towgs84=-106.869,52.2978,-103.724,0.3366,-0.457,1.8422,-1.2747 +units=m +no_defs")
                Dim nad_grids As String() = {"@Lb72"}
                projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                projections.GeographicInfo.Datum.NadGrids = nad_grids
                res = ""
                ' Like EPSG, Proj4 and Global, this passes an empty definition string to
                ' to_geographic, while the named systems below pass a full proj4 string.
                Out = to_geographic(res, xy, z)

            End If
            ' Uses Contains rather than equality, so any Projection text holding GDA2020 takes
            ' this UTM path. h is then replaced by the height the transform returns.
            If Projection.Contains("GDA2020") Then

                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=GRS80 +towgs84=-0.06155,0.01087,0.04019,-0.0394924,-0.0327221,-0.0328979,9.994e-3 +units=m +no_defs"

                Out = to_geographic(res, xy, z)
                h = Out(2)

            End If
            ' Converts an input height in feet to metres, e.g. 100 ft becomes 30.48 m. This runs
            ' after the GDA2020 branch, so a height returned there is scaled as well.
            If is_feet = True Then
                h = h * 0.3048
            End If

            ' WGS input is already geographic and is copied unchanged. Out(2) is filled by the
            ' geoid step below.
            If Projection = "WGS" Then
                Out(0) = xy(0)
                Out(1) = xy(1)
            End If
            If Projection = "EPSG" Then

                res = ""
                Out = to_geographic(res, xy, z)

            End If
            If Projection = "Proj4" Then

                res = ""
                Out = to_geographic(res, xy, z)

            End If
            If Projection = "Global" Then

                res = ""
                Out = to_geographic(res, xy, z)

            End If
            ' to_global returns its own height, which replaces h before the geoid step.
            If Projection = "Local_CS" Then
                Out = to_global(xy, z)
                h = Out(2)
            End If
            If Projection = "XML" Then

                res = get_xml()
                Out = to_geographic(res, xy, z)

            End If

            ' BW66s and BW66 share the same UTM setup, differ only in their seven towgs84 values,
            ' and exclude each other through ElseIf.
            If Projection = "BW66s" Then
                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=aust_SA +towgs84=-122.14,-62.098,133.948,0.48055,0.452782,-0.10243,2.180868 +units=m +no_defs"

                Out = to_geographic(res, xy, z)

            ElseIf Projection = "BW66" Then
                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=aust_SA +towgs84=-79.735,-41.514,75.491,1.110166,2.485573,1.070099,2.182305 +units=m +no_defs"

                Out = to_geographic(res, xy, z)


            End If
            If Projection = "Pcg94" Then

                res = "+proj=tmerc +lat_0=0 +lon_0=115.8166666666667 +k=0.9999990600000001 +x_0=50000 +y_0=3800000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs "
                Out = to_geographic(res, xy, z)


            End If
            ' +to_meter=0.3048006096012192 is the US survey foot, so the Barron and WCCS
            ' definitions take foot coordinates on their own, apart from is_feet.
            If Projection = "Barron" Then

                res = "+proj=tmerc +lat_0=45.13333333333333 +lon_0=-91.85 +k=1.0000486665 +x_0=93150 +y_0=0.003048006096012192 +ellps=GRS80 +datum=NAD83 +to_meter=0.3048006096012192 +no_defs"
                Out = to_geographic(res, xy, z)

            End If

            If Projection = "WCCS" Then

                res = "+proj=tmerc +lat_0=45.1333333333333333 +lon_0=-91.85 +k=0.999996 +x_0=93150 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +to_meter=0.3048006096012192 +no_defs "
                Out = to_geographic(res, xy, z)
            End If

            If Projection = "Higgins" Then

                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=aust_SA +towgs84=-116,-50.47,141.69,0.23,0.39,0.344,0.0983 +units=m +no_defs"

                Out = to_geographic(res, xy, z)

            End If
            ' These six systems use dedicated helpers that take the scalar values instead of the
            ' arrays.
            If Projection = "Spartanburg" Then
                Out = spartanburg_to_geo(xy(0), xy(1), z(0))
            End If
            If Projection = "Harbor" Then
                Out = harbor_to_geo(xy(0), xy(1), z(0))
            End If
            If Projection = "Tezak" Then
                Out = Tezak_to_geo(xy(0), xy(1), z(0))
            End If
            If Projection = "TTI" Then
                Out = TTI_to_geo(xy(0), xy(1), z(0))
            End If
            If Projection = "Valmy" Then
                Out = valmy_to_geo(xy(0), xy(1), z(0))
            End If
            If Projection = "Ontario" Then
                Out = Ontario_to_geo(xy(0), xy(1), z(0))
            End If
            ' A name containing Ellipsoid leaves h as it is. Otherwise the undulation interpolated
            ' at latitude Out(1) and longitude Out(0) is added, giving h + N.
            If geoid_name.Contains("Ellipsoid") Then
                geoid_height = h
            ElseIf geoid_name.Contains("GSIGEO2011") Then

            Else
                geoid_height = h + interpolate_geoid(Out(1), Out(0))
            End If
            Out(2) = geoid_height
            ' AwayFromZero moves a midpoint away from zero: 0.125 m becomes 0.13 rather than the
            ' 0.12 that banker's rounding gives. Seven decimals of a degree are about 1 cm of
            ' latitude.
            Out(2) = Math.Round(Out(2), 2, MidpointRounding.AwayFromZero)
            Out(0) = Math.Round(Out(0), 7, MidpointRounding.AwayFromZero)
            Out(1) = Math.Round(Out(1), 7, MidpointRounding.AwayFromZero)
        Catch
            Out = {-1, -1, -1}
            Return Out
        End Try
        Return Out
    End Function
    ''' <summary>
    ''' Reverse of coords_to_wgs: longitude/latitude and a height go in; projected e/n and the
    ''' height minus the geoid undulation come out, in feet when is_feet is set. Unlike
    ''' coords_to_wgs, e and n are not rounded here, and the height keeps three decimals.
    ''' </summary>
    Function coords_to_projected(ByVal e As Double, ByVal n As Double, ByVal h As Double)
        'unit is in meters
        Dim geoid_height As Double
        Dim res As String = ""
        Dim xy(1) As Double
        Dim z(0) As Double
        Dim Out() As Double
        xy(0) = e
        xy(1) = n
        z(0) = h
        ReDim Out(2)
        Dim is_nodata As Boolean = False
        ' Grid setup and the GDA2020 block run before the Try, so exceptions there reach the
        ' caller instead of returning -1.
        ' BL72 sets the shared projections object itself, so it runs also when none was set before.
        If Projection = "BL72" Then
            projections = ProjectionInfo.FromProj4String("+proj=lcc +lat_1=49.83333333333334 +lat_2=51.16666666666666 +lat_0=90 +lon_0=4.356939722222222 +x_0=150000.01256 +y_0=5400088.4378 +ellps=intl +towgs84=-106.869,52.2978,-103.724,0.3366,-0.457,1.8422,-1.2747 +units=m +no_defs")
            Dim nad_grids As String() = {"@Lb72"}
            projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
            projections.GeographicInfo.Datum.NadGrids = nad_grids
            res = ""
            Out = to_projected(res, xy, z)

        End If
        If projections IsNot Nothing Then
            If projections.Name IsNot Nothing Then


                If projections.Name.Contains("DHDN") Then
                    'DHDN
                    Dim nad_grids As String() = {"@germany"}
                    projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                    projections.GeographicInfo.Datum.NadGrids = nad_grids
                End If
                If projections.Name.Contains("AGD_1966") Then
                    'agd_1966
                    Dim nad_grids As String() = {"@A66_NAT"}
                    projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                    projections.GeographicInfo.Datum.NadGrids = nad_grids
                End If
                If projections.Name.Contains("AGD_1984") Then
                    'agd_1984
                    Dim nad_grids As String() = {"@A84_NAT"}
                End If
                If projections.Name.Contains("NZGD_1949") Then
                    'NZGD_1949
                    Dim nad_grids As String() = {"@NZGD2KGR"}
                    projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                    projections.GeographicInfo.Datum.NadGrids = nad_grids
                End If

                If projections.GeographicInfo.Name.Contains("OSGB_1936") Then
                    Dim nad_grids As String() = {"@ENGLAND"}
                    If OSTN02 Then
                        nad_grids(0) = "@OSTN02"
                    End If
                    If OSTN15 Then
                        nad_grids(0) = "@OSTN15_2"
                    End If
                    projections.GeographicInfo.Datum.DatumType = DatumType.GridShift
                    projections.GeographicInfo.Datum.NadGrids = nad_grids
                End If
            End If
            ' A projections object whose transform is longlat is already geographic, so the input
            ' is copied straight to Out. A Projection branch inside the Try can still overwrite
            ' it.
            If projections.Transform IsNot Nothing Then
                If projections.Transform.Proj4Name = "longlat" Then
                    Out(0) = xy(0)
                    Out(1) = xy(1)
                    Custom_CS = False
                End If
            End If
        End If

        ' As in coords_to_wgs, any Projection containing GDA2020 takes this path, and h becomes
        ' the transformed height before the geoid reduction below.
        If Projection.Contains("GDA2020") Then


            'utm zones
            res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=GRS80 +towgs84=-0.06155,0.01087,0.04019,-0.0394924,-0.0327221,-0.0328979,9.994e-3 +units=m +no_defs"

            Out = to_projected(res, xy, z)
            h = Out(2)
        End If

        Try
            If Projection = "Local_CS" Or Projection = "XML" Then
                check_local()
            End If

            If Projection = "WGS" Then
                Out(0) = xy(0)
                Out(1) = xy(1)
                Custom_CS = False
            End If

            ' JGD ignores the input point and takes the next precomputed pair from
            ' geotg_form.jgdlst, with index 0 as easting and 1 as northing.
            If Projection = "JGD" Then
                Out(1) = geotg_form.jgdlst(cnt)(1)
                Out(0) = geotg_form.jgdlst(cnt)(0)
                Custom_CS = True
                cnt += 1
            End If
            If Projection = "EPSG" Then

                res = ""
                Out = to_projected(res, xy, z)

            End If
            If Projection = "Proj4" Then

                res = ""
                Out = to_projected(res, xy, z)

            End If
            If Projection = "Global" Then

                res = ""
                Out = to_projected(res, xy, z)

            End If
            If Projection = "BW66s" Then
                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=aust_SA +towgs84=-122.14,-62.098,133.948,0.48055,0.452782,-0.10243,2.180868 +units=m +no_defs"

                Out = to_projected(res, xy, z)

            ElseIf Projection = "BW66" Then
                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=aust_SA +towgs84=-79.735,-41.514,75.491,1.110166,2.485573,1.070099,2.182305 +units=m +no_defs"

                Out = to_projected(res, xy, z)


            End If
            If Projection = "Pcg94" Then

                res = "+proj=tmerc +lat_0=0 +lon_0=115.8166666666667 +k=0.9999990600000001 +x_0=50000 +y_0=3800000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
                Out = to_projected(res, xy, z)


            End If
            If Projection = "Barron" Then

                res = "+proj=tmerc +lat_0=45.13333333333333 +lon_0=-91.85 +k=1.0000486665 +x_0=93150 +y_0=0.003048006096012192 +ellps=GRS80 +datum=NAD83 +to_meter=0.3048006096012192 +no_defs"
                Out = to_projected(res, xy, z)
            End If

            If Projection = "WCCS" Then

                res = "+proj=tmerc +lat_0=45.1333333333333333 +lon_0=-91.85 +k=0.999996 +x_0=93150 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +to_meter=0.3048006096012192 +no_defs "
                Out = to_projected(res, xy, z)
            End If

            If Projection = "Higgins" Then

                'utm zones
                res = "+proj=utm +zone=" + UTM_zone.ToString + " +south +ellps=aust_SA +towgs84=-116,-50.47,141.69,0.23,0.39,0.344,0.0983 +units=m +no_defs"

                Out = to_projected(res, xy, z)
            End If
            ' to_local returns a height in metres, with its plane correction already added, and
            ' that height replaces h for the geoid step.
            If Projection = "Local_CS" Then
                Out = to_local(xy, z)
                h = Out(2)
            End If
            If Projection = "XML" Then
                res = get_xml()
                Out = to_projected(res, xy, z)
            End If
            ' These helpers receive an empty definition string along with the arrays, except
            ' to_Ontario, which takes only the arrays.
            If Projection = "Spartanburg" Then
                Out = to_spartanburg("", xy, z)
            End If
            If Projection = "Harbor" Then
                Out = to_harbor("", xy, z)
            End If
            If Projection = "Tezak" Then
                Out = to_Tezak("", xy, z)
            End If
            If Projection = "TTI" Then
                Out = to_TTI("", xy, z)
            End If
            If Projection = "Valmy" Then
                Out = to_valmy("", xy, z)
            End If
            If Projection = "Ontario" Then
                Out = to_Ontario(xy, z)
            End If
            ' This is an exact match, unlike the Contains test in coords_to_wgs, so a name that
            ' only contains Ellipsoid goes through the geoid lookup.
            If geoid_name = "Ellipsoid" Then
                geoid_height = h
            ElseIf geoid_name.Contains("GSIGEO2011") Then

            Else
                ' The undulation is looked up at the input latitude n and longitude e, not at the
                ' projected output.
                Dim undulation As Object = interpolate_geoid(n, e)
                Dim geo As GeoidInfo = Geoids.FindGeoid(geoid_name)
                ' When the grid returns its no-data value, that value itself becomes the height,
                ' and the feet step below skips it so it stays unchanged. Otherwise h = 50 with N
                ' = 30 gives 20.
                is_nodata = geo.NoDataValue.HasValue AndAlso undulation = geo.NoDataValue
                If is_nodata Then
                    geoid_height = undulation
                Else
                    geoid_height = h - undulation
                End If
            End If
            ' Converts metres to feet, e.g. 30.48 m / 0.3048 = 100 ft.
            If is_feet AndAlso Not is_nodata Then
                geoid_height = geoid_height / 0.3048
            End If
            Out(2) = geoid_height
            ' Rounds to three decimals with midpoints away from zero, e.g. 0.0625 becomes 0.063.
            Out(2) = Math.Round(Out(2), 3, MidpointRounding.AwayFromZero)

        Catch
            Out = {-1, -1, -1}
            Return Out
        End Try
        Return Out

    End Function




    ''' <summary>
    ''' Projects geographic xy with lcs_proj, then applies a six-term affine fit and a height plane
    ''' around (xshift, yshift). Arrays are reference types, so the writes to xy below change the
    ''' caller's array.
    ''' </summary>
    Private Function to_local(ByVal xy() As Double, ByVal z() As Double)
        Dim out(2) As Double
        ' get_utm_zone receives latitude xy(1) and then longitude xy(0) before lcs_proj is used.
        get_utm_zone(xy(1), xy(0))
        out = to_projected(lcs_proj, xy, z)
        ' In feet mode the projected values are divided into feet before the affine step, e.g.
        ' 304.8 becomes 1000.
        If is_feet Then

            out(1) = out(1) / 0.3048


            out(0) = out(0) / 0.3048


        End If

        xy(0) = out(0)
        xy(1) = out(1)
        ' The rows [dx, dy, 1, 0, 0, 0] and [0, 0, 0, dx, dy, 1] times the six-term column give x'
        ' = a·dx + b·dy + c and y' = d·dx + e·dy + f. For example, terms (1, 0, 10, 0, 1, -5),
        ' shift (1000, 2000) and point (1002, 2003) give dx = 2 and dy = 3, so the output is
        ' (1012, 1998).
        Dim o = (NM.Build.DenseOfArray(New Double(,) {{xy(0) - xshift, xy(1) - yshift, 1, 0, 0, 0}, {0, 0, 0, xy(0) - xshift, xy(1) - yshift, 1}}) * X_G_L)

        out(0) = o.Item(0, 0) + xshift
        out(1) = o.Item(1, 0) + yshift

        ' The height correction is the plane g·dx + h·dy + i at the same offsets. In feet mode it
        ' is scaled to metres before being added to z(0), so out(2) stays in metres.
        Dim nt = (NM.Build.DenseOfArray(New Double(,) {{xy(0) - xshift, xy(1) - yshift, 1}}) * Z_G_L).Item(0, 0)
        If is_feet Then

            nt *= 0.3048
        End If
        nt = nt + z(0)
        nt = Math.Round(nt, 3, MidpointRounding.AwayFromZero)
        out(2) = nt


        Return out


    End Function

    ''' <summary>
    ''' Patches the observation header, dates the PPKRAW .bin from the first usable mark, and then
    ''' either runs convbin or fetches navigation data. Every exception is swallowed, so the caller
    ''' gets no sign of failure.
    ''' </summary>
    Private Sub rtcmConvert(file As String, downloadNav As Boolean)
        Try
            ' temporary fix for the TD1 issue
            If file.ToLower().Contains(".obs") Then
                Dim name_without_ext As String = IO.Path.GetFileNameWithoutExtension(file)
                Dim txt As String() = IO.File.ReadAllLines(file)
                'TD1 fix, RTCV version 2 is TD1, convbin assumes it is TD2
                For i As Integer = 0 To Math.Min(50, txt.Length - 1)
                    ' Scans only the first 51 lines, or fewer in a short file. On a matching
                    ' header line, the first "D1" plus the character after it is replaced by
                    ' "D1A", and the file is rewritten in place.
                    If txt(i).Contains("OBS TYPES") And txt(i).Contains("D1") Then
                        Dim t As Integer = txt(i).IndexOf("D1")
                        ' If "D1" sits in the last two characters of the line, Remove throws and
                        ' the sub ends through the outer Catch.
                        txt(i) = txt(i).Remove(t, 3).Insert(t, "D1A")
                    End If
                Next
                IO.File.WriteAllLines(file, txt)
            End If
            Dim lines_ As New ArrayList()
            ' Blank and whitespace-only lines are dropped, so an empty marks file makes the
            ' lines_(0) split below throw. That first split is replaced inside the loop anyway.
            Using reader As New StreamReader(mrk_file, System.Text.Encoding.Default)
                Do While reader.Peek <> -1
                    Dim mark_line As String = reader.ReadLine
                    mark_line = Trim(mark_line)
                    If mark_line <> "" Then
                        lines_.Add(mark_line)
                    End If
                Loop
            End Using
            Dim line As Object
            line = lines_(0).split(ControlChars.Tab)
            Dim raw_file As String = ""
            Dim gpssec, gpsweek As Double
            Dim createDate As DateTime

            ' Every path inside a row with more than three fields returns, so only the first such
            ' row is ever acted on. Shorter rows are skipped.
            For l As Integer = 0 To lines_.Count - 1

                line = lines_(l).split(ControlChars.Tab)
                If line.Length > 3 Then

                    'create date value from seconds
                    Try
                        ' A failed TryParse leaves the previous value (0 at first) instead of
                        ' stopping. createDate = 1980-01-06 + week × 7 days + seconds − 30, so
                        ' week 0 with 90 s gives 1980-01-06 00:01:00.
                        Double.TryParse(line(1), gpssec)
                        line(2) = line(2).Replace("[", "")
                        line(2) = line(2).Replace("]", "")
                        Double.TryParse(line(2), gpsweek)
                        createDate = New DateTime(1980, 1, 6, 0, 0, 0).AddDays(gpsweek * 7).AddSeconds(gpssec - 30)

                        'set the creation datetime
                        Dim di As New IO.DirectoryInfo(folder_path)
                        Dim aryFi As IO.FileInfo() = di.GetFiles("*.bin")
                        Dim list As String() = aryFi.Select(Function(f) (f.FullName)).ToArray()
                        ' Only the first .bin whose name contains PPKRAW, in any letter case, is
                        ' stamped. If none matches, raw_file stays empty and the download branch
                        ' is taken.
                        For Each fl As String In list
                            If fl.ToUpper().Contains("PPKRAW") Then
                                raw_file = fl
                                ' Both stamps read createDate as UTC.
                                IO.File.SetCreationTimeUtc(raw_file, createDate)
                                IO.File.SetLastWriteTimeUtc(raw_file, createDate)

                                Exit For
                            End If
                        Next


                    Catch ex As Exception
                        ' Any error while parsing or stamping ends the sub without converting.
                        Return
                    End Try


                    Dim extension As String = IO.Path.GetExtension(file)
                    If extension.Contains("19") Or extension.Contains("20") Or extension.Contains("21") Or extension.Contains("22") Then
                        extension = extension.Chars(1) + extension.Chars(2) + "n"
                    Else
                        extension = "nav"
                    End If
                    ' Quoted so that a folder path with spaces stays one argument on the command
                    ' line.
                    Dim nav As String = """" + folder_path + "\nav.nav" + """"

                    Dim dayofyear As String = createDate.DayOfYear.ToString

                    ' Pads the day of year to three digits: 5 becomes "005" and 45 becomes "045".
                    ' After the first step a one-digit value is already three characters long, so
                    ' the second test does not fire.
                    If dayofyear.Length = 1 Then
                        dayofyear = "00" + dayofyear
                    End If
                    If dayofyear.Length = 2 Then
                        dayofyear = "0" + dayofyear
                    End If

                    ' Applies the same three-digit padding to the day of year of t_end.
                    Dim end_dayofyear As String = t_end.DayOfYear.ToString

                    If end_dayofyear.Length = 1 Then
                        end_dayofyear = "00" + end_dayofyear
                    End If
                    If end_dayofyear.Length = 2 Then
                        end_dayofyear = "0" + end_dayofyear
                    End If
                    ' Lets the form process pending messages before the blocking external call.
                    Application.DoEvents()
                    'always use nav.nav as long as it is on the date it should be.
                    If raw_file <> "" And downloadNav = False Then

                        ' Run with window style 0 hides the console, and True waits for convbin to
                        ' exit. It reads the RTCM3 raw file and writes RINEX 3.03 observations to
                        ' obs_rtcm.obs, with nav.nav as the navigation output. Setting downloadNav
                        ' skips this path even when a raw file exists.
                        CreateObject("Wscript.shell").Run("""" + Application.StartupPath + "\bin\convbin.exe"" -r rtcm3 -v 3.03 -od -os -oi -ot -ol """ + raw_file + """ -n " + nav + " -o """ + folder_path + "\obs_rtcm.obs""", 0, True)
                        Return

                    Else
                        'download a new nav file if none was found
                        If Not My.Computer.FileSystem.FileExists(folder_path + "\nav.nav") Then
                            ' the nav file can be from the next day, so the end day is downloaded as well when it differs

                            If end_dayofyear <> dayofyear Then
                                'download the data using the t_start which contains the accurate start time of the photogrammetry mission including seconds.
                                downloadEphemeris(t_start.Year, end_dayofyear, "nav1")

                            End If
                            ' Only the first mark row is used: a failed download is not retried
                            ' for the later rows.
                            If downloadEphemeris(createDate.Year.ToString, dayofyear, "nav") Then
                                ' The result of downloadEphemeris only decides which Return is
                                ' reached, and both end the sub.
                                Return
                            End If
                        End If
                        ' Reached when nav.nav already exists or the download reports failure. No
                        ' conversion runs on this path.
                        Return
                    End If

                End If
            Next


        Catch ex As Exception
        End Try

    End Sub

End Class
