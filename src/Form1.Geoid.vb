' Turns geographic positions into geoid heights and also holds several Form1 event handlers and
' coordinate helpers. interpolate_geoid finds up to six grid nodes around a point. The grid is
' stored column by column and split across .dat files of 200000 lines each. It keeps the nodes
' near the point and returns either the height of a node closer than 300 scaled units or a
' distance-weighted mean of the three nearest, with ComputeMinDistance, IsUnknownValue and
' GetSignificantDecimalPlaces as helpers. japan_geoid instead writes the point to i.dat, runs
' gs.bat, reads o.csv and reuses the result in geoid_0 between runs. The other members save
' settings to a .psf file, apply a fitted local-to-global transform, compute hyperbolic functions
' and convert an RTCM log with convbin after stamping its file times.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports DotSpatial.Projections


Imports RestSharp
Imports Newtonsoft

Imports MathNet.Numerics.LinearAlgebra


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameter vectors for the local-to-global fit, used as matrix operands in to_global: X_L_G
    ''' must have six rows (two affine rows of three terms) and Z_L_G three rows (a height plane).
    ''' </summary>
    Dim X_L_G, Z_L_G

    ''' <summary>
    ''' Lines of the most recently loaded geoid chunk file; fn1 holds that file's name so lookups in
    ''' the same chunk skip the disk read.
    ''' </summary>
    Public Shared geoid_lines As String()

    Public Function interpolate_geoid(lat As Double, lng As Double)
        ' Either coordinate being exactly zero is treated as no position and returns 0 without
        ' reading any file.
        If lat = 0 Or lng = 0 Then
            Return 0
        End If

        Dim index As Integer
        Dim index_up As Integer
        Dim index_down As Integer
        Dim filestep As Integer
        Dim Hts As New List(Of Integer)
        Dim Intervalue As Decimal
        Dim partialLines As New ArrayList
        Dim g As GeoidInfo = Geoids.FindGeoid(geoid_name)

        Dim significantDecimalPlaces = GetSignificantDecimalPlaces(g.Res, True)
        ' Total node count: (number of longitude columns across the grid + 1) * g.Rows; candidate
        ' indexes at or beyond it are dropped.
        Dim rows = System.Math.Floor(Math.Abs(g.WestMostLongitude - g.EastMostLongitude) / g.Res) * g.Rows + g.Rows
        Dim lng_grid = Math.Abs(g.WestMostLongitude - lng) / g.Res
        ' Nodes are stored column by column, so the nearest column times g.Rows is that column's
        ' first node, and index_up and index_down are the columns west and east of it. With Res
        ' 0.5 and the point 3.4 degrees east of the west edge, lng_grid is 6.8, the column is 7
        ' and index is 7 * Rows.
        index = Math.Round(lng_grid) * g.Rows
        index_up = index - g.Rows
        index_down = index + g.Rows
        ' Row within a column, counted from the north edge and rounded up; the checks below also
        ' take the row above it (Intervalue - 1), giving up to six candidates in a 3 by 2 block.
        Intervalue = Math.Ceiling(Math.Abs(g.NorthMostLatitude - lat) / g.Res)

        If index + Intervalue >= 0 AndAlso Convert.ToDouble(index + Intervalue) < rows Then
            Hts.Add(index + Intervalue)
        End If
        If index_up + Intervalue >= 0 AndAlso Convert.ToDouble(index_up + Intervalue) < rows Then
            Hts.Add(index_up + Intervalue)
        End If
        If index_down + Intervalue >= 0 AndAlso Convert.ToDouble(index_down + Intervalue) < rows Then
            Hts.Add(index_down + Intervalue)
        End If

        If index + Intervalue - 1 >= 0 AndAlso Convert.ToDouble(index + Intervalue - 1) < rows Then
            Hts.Add(index + Intervalue - 1)
        End If
        If index_up + Intervalue - 1 >= 0 AndAlso Convert.ToDouble(index_up + Intervalue - 1) < rows Then
            Hts.Add(index_up + Intervalue - 1)
        End If
        If index_down + Intervalue - 1 >= 0 AndAlso Convert.ToDouble(index_down + Intervalue - 1) < rows Then
            Hts.Add(index_down + Intervalue - 1)
        End If

        ' Deltas are truncated to as many decimals as g.Res has, so differences finer than the
        ' grid's own precision do not count against the 2 * Res limit.
        Dim multiplier As Double = Math.Pow(10, significantDecimalPlaces)

        For Each point In Hts
            filestep = Microsoft.VisualBasic.Conversion.Int(point / 200000) + 1
            Dim geoidFile As String = "Geoids\" & geoid_name & "\" & geoid_name & "_" & filestep.ToString & ".dat"
            ' The file is read only when its name differs from the cached fn1; geoid_lines is
            ' shared, so it always holds the last chunk read.
            If Not fn1.Contains(geoidFile) Then
                geoid_lines = File.ReadAllLines(geoidFile)
            End If
            fn1 = geoidFile

            Dim partialIndex As Double = point - (filestep - 1) * 200000
            Dim Points = geoid_lines(partialIndex).Split(",")

            ' Lines are lng,lat,height in invariant format; a node is kept only when it lies
            ' within two grid steps on both axes and its height is not the grid's no-data value.
            Dim lng_delta As Decimal = Math.Truncate(Math.Abs(lng - Double.Parse(Points(0), Globalization.CultureInfo.InvariantCulture)) * multiplier) / multiplier
            Dim lat_delta As Decimal = Math.Truncate(Math.Abs(lat - Double.Parse(Points(1), Globalization.CultureInfo.InvariantCulture)) * multiplier) / multiplier
            If Convert.ToDouble(lng_delta) <= g.Res * 2 AndAlso Convert.ToDouble(lat_delta) <= g.Res * 2 AndAlso Not IsUnknownValue(g, geoid_lines(partialIndex).Split(",")(2)) Then
                partialLines.Add(geoid_lines(partialIndex))
            End If
        Next point
        Dim pt(1) As Double
        Dim pt2(1) As Double
        ' Both axes are scaled by 111196, roughly metres per degree, the same scale
        ' ComputeMinDistance applies to each node, so the 300 threshold below is in these units.
        pt2(0) = lng * 111196
        pt2(1) = lat * 111196
        For ll = 0 To partialLines.Count - 1
            ' Fields are re-joined with d and the point switched to decimal_char because
            ' ComputeMinDistance and the height read below split on d and convert the strings with
            ' the current culture.
            partialLines(ll) = partialLines(ll).replace(",", "d")
            If decimal_char <> "." Then partialLines(ll) = partialLines(ll).Replace(".", decimal_char)
        Next
        ' Fewer than three usable nodes cannot feed the three-point mean, so the grid's no-data
        ' value is returned, or -10000 when it has none.
        If partialLines.Count < 3 Then
            Return IIf(g.NoDataValue IsNot Nothing, g.NoDataValue, -10000)
        End If
        Dim minDist(3) As Double
        Dim minHts(3) As Decimal
        ' Up to three passes: a node nearer than 300 units is returned as is; otherwise it is
        ' removed so the next pass finds the next nearest.
        For i = 0 To 2
            Dim it = ComputeMinDistance(partialLines, pt2)
            minDist(i) = it.MinDistance
            minHts(i) = partialLines(it.HtsIndex).split("d")(2)
            If it.MinDistance < 300 Then
                Return minHts(i)
            Else
                partialLines.RemoveAt(it.HtsIndex)
            End If
        Next
        ' Reaching this line means all three nearest points are 300 or more away, so no divisor is
        ' zero. Each pass removes the nearest point, so d0 <= d1 <= d2 and the weights d0/d1 and
        ' d0/d2 fall between 0 and 1: distances 400, 500 and 1200 give weights 1, 0.8 and 0.33.
        minDist(1) = 1 / (minDist(1) / minDist(0))
        minDist(2) = 1 / (minDist(2) / minDist(0))
        ' This is a distance-weighted mean with the nearest point weighted 1; heights 40.1, 40.3
        ' and 40.9 with weights 1, 0.8 and 0.33 give about 40.3.
        Intervalue = (minHts(0) * 1 + minHts(1) * minDist(1) + minHts(2) * minDist(2)) / (1 + minDist(1) + minDist(2))
        ' geoidCount and geoid0 change only on the weighted path, not when a close node is
        ' returned early.
        geoidCount += 1
        geoid0 = Intervalue
        Return Intervalue
    End Function
    ''' <summary>
    ''' Counts the digits after the decimal separator of number as written in the current culture;
    ''' 0.0250 trims to 0.025 and gives 3.
    ''' </summary>
    Private Function GetSignificantDecimalPlaces(ByVal number As Decimal, Optional ByVal trimTrailingZeros As Boolean = True) As Integer
        Dim numericString As String = Convert.ToString(number)
        If trimTrailingZeros Then numericString = numericString.TrimEnd("0"c)
        Return numericString.Length - 1 - numericString.IndexOf(Application.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    End Function

    ''' <summary>
    ''' Linear scan for the node nearest target; on ties the earlier index wins because only a
    ''' strictly smaller distance replaces dmin, and an empty list gives distance 0 at index 0.
    ''' </summary>
    Private Function ComputeMinDistance(hts As ArrayList, target As Double()) As MinDistanceResult
        ' Get Min Distance from target, the point in the same scaled units
        Dim candidate(1) As Double
        Dim dmin = 0.0
        Dim minIndex As Integer = 0
        For p = 0 To hts.Count - 1
            candidate(0) = hts(p).split("d")(0)
            candidate(1) = hts(p).split("d")(1) * 111196
            ' Longitudes stored in 0..360 are moved into -180..180 before scaling, so a node at
            ' 350 becomes -10 and lines up with a target given as -10.
            If candidate(0) > 180 Then candidate(0) = candidate(0) - 360
            candidate(0) *= 111196
            Dim dist As Double = Dist_NoSquare(candidate, target)
            If p = 0 Then dmin = Dist_NoSquare(candidate, target)
            If dmin > dist Then
                dmin = dist
                minIndex = p
            End If
        Next
        Return New MinDistanceResult() With {.MinDistance = dmin, .HtsIndex = minIndex}
    End Function

    ''' <summary>
    ''' A grid without a no-data value, or a field that is not a number in invariant format, is
    ''' never reported as unknown.
    ''' </summary>
    Private Function IsUnknownValue(geoidInfo As GeoidInfo, value As String) As Boolean
        If geoidInfo.NoDataValue Is Nothing Then Return False

        Dim res = 0.0
        If Double.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, res) Then
            Return res = geoidInfo.NoDataValue
        Else
            Return False
        End If
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cam_mod_btn.Click
        ' Swaps the button image to gbtn before opening the camera dialog modally.
        cam_mod_btn.BackgroundImage = My.Resources.gbtn
        Camera_form.ShowDialog()
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click, Label9.Click, PictureBox6.Click
        Help.ShowDialog()
    End Sub

    ''' <summary>
    ''' Writes four comma-separated lines (Projection, Geoid, Camera, Base) to the chosen .psf file;
    ''' cancelling the dialog writes nothing.
    ''' </summary>
    Private Sub Button4_Click_1(sender As Object, e As EventArgs) Handles Button4.Click
        Dim proj As String = ""
        SaveFileDialog2.Filter = "Setting File|*.psf"
        SaveFileDialog2.Title = "Save Settings"
        Dim filewriter As StreamWriter = Nothing
        Try
            If SaveFileDialog2.ShowDialog() = DialogResult.OK Then
                filewriter = My.Computer.FileSystem.OpenTextFileWriter(SaveFileDialog2.FileName, False)
                If Projection = "WGS" Then proj = "WGSGG"
                If Projection = "Global" Then proj = "Projected," & CS_form.selected_global_proiection.Text
                If Projection = "JGD" Then proj = "JGD," & CS_form.selected_global_proiection.Text
                If Projection = "EPSG" Then proj = "EPSG," & CS_form.epsg_text.Text
                If Projection = "Proj4" Then proj = "Proj4," & CS_form.proj4_string_txt.Text
                If Projection = "Local_CS" Then proj = "Local_CS," & local_projection
                If Projection = "GDA2020" Then proj = "Projected," & CS_form.selected_global_proiection.Text
                ' Any projection name outside the seven handled above is saved as Local with the
                ' selected local system; Global and GDA2020 share the Projected tag.
                If Projection <> "WGS" AndAlso Projection <> "Global" AndAlso Projection <> "JGD" AndAlso Projection <> "EPSG" AndAlso Projection <> "Proj4" AndAlso Projection <> "Local_CS" AndAlso Projection <> "GDA2020" Then
                    proj = "Local," & CS_form.local_cslist.SelectedItem.ToString
                End If
                filewriter.WriteLine("Projection," & proj)

                filewriter.WriteLine("Geoid," & geoid_name)

                Dim cameraType = Camera_form.cameratype.SelectedItem.ToString
                Dim rovHeight = Camera_form.RoverHeight.Text
                Dim groundHeight = Camera_form.groundheight.Text
                Dim lever_x = Camera_form.lever_x.Text
                Dim lever_y = Camera_form.lever_y.Text
                Dim baseHeight = Base_station_frm.BaseHeight.Text
                Dim E_cs = Base_station_frm.E_cs.Text
                Dim N_cs = Base_station_frm.N_cs.Text
                Dim h_cs = Base_station_frm.H_cs.Text

                Dim referrencePointOffset = Base_station_frm.apc_text.Text

                ' Numeric fields get decimal_char turned back into '.', so the saved file has the
                ' same form under any culture.
                If decimal_char <> "." Then
                    cameraType = cameraType.Replace(decimal_char, ".")
                    rovHeight = rovHeight.Replace(decimal_char, ".")
                    groundHeight = groundHeight.Replace(decimal_char, ".")
                    lever_x = lever_x.Replace(decimal_char, ".")
                    lever_y = lever_y.Replace(decimal_char, ".")
                    baseHeight = baseHeight.Replace(decimal_char, ".")
                    N_cs = N_cs.Replace(decimal_char, ".")
                    E_cs = E_cs.Replace(decimal_char, ".")
                    h_cs = h_cs.Replace(decimal_char, ".")
                    referrencePointOffset = referrencePointOffset.Replace(decimal_char, ".")
                End If

                filewriter.WriteLine("Camera," & cameraType & "," & rovHeight & "," & groundHeight & "," & lever_x & "," & lever_y)
                ' Base fields go out as northing, easting, height, base height, then reference
                ' point offset; a reader must take them in this order.
                filewriter.WriteLine("Base," & N_cs & "," & E_cs & "," & h_cs & "," & baseHeight & "," & referrencePointOffset)

                filewriter.Close()
            End If
        Catch ex As Exception
            ' On failure the writer is closed and the error is shown rather than rethrown.
            If filewriter IsNot Nothing Then filewriter.Close()
            MessageBox.Show("The settings could not be saved: " & ex.Message, "Warning!")
        End Try

    End Sub

    Private Sub Button3_Click_1(sender As Object, e As EventArgs) Handles Button3.Click
        load_settings()
    End Sub

    Private Sub base_btn_Click(sender As Object, e As EventArgs) Handles base_btn.Click
        Base_station_frm.ShowDialog()
    End Sub

    Public Shared base_cs As Boolean
    ''' <summary>
    ''' Sets the shared base_cs flag before opening CS_form; nothing here clears it afterwards.
    ''' </summary>
    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click
        base_cs = True
        CS_form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shifts xy by xshift and yshift and multiplies it through the affine parameters in X_L_G and
    ''' the height plane in Z_L_G. The result is shifted back, converted from feet when is_feet is
    ''' set and projected with to_geographic. With X_L_G = (1,0,0,0,1,0) and Z_L_G all zero, xy is
    ''' unchanged and the height is z(0) rounded to three decimals. xy is overwritten in place, so
    ''' the caller's array ends up with the transformed projected values.
    ''' </summary>
    Private Function to_global(xy() As Double, z() As Double)
        Dim aux = MathNet.Numerics.LinearAlgebra.Matrix(Of Double).Build.DenseOfArray({{xy(0) - xshift, xy(1) - yshift, 1, 0, 0, 0},
                                                                                       {0, 0, 0, xy(0) - xshift, xy(1) - yshift, 1}}) * X_L_G
        Dim aux2 = MathNet.Numerics.LinearAlgebra.Matrix(Of Double).Build.DenseOfArray({{xy(0) - xshift, xy(1) - yshift, 1}}) * Z_L_G
        xy(0) = aux.Item(0, 0) + xshift
        xy(1) = aux.Item(1, 0) + yshift
        If is_feet Then
            xy(0) *= 0.3048
            xy(1) *= 0.3048
        End If
        Dim hh = aux2.item(0, 0) + z(0)
        If is_feet Then hh *= 0.3048
        hh = Math.Round(hh, 3, MidpointRounding.AwayFromZero)
        ' to_geographic receives z unchanged, so its height is replaced by the corrected hh.
        Dim p As Double() = to_geographic(lcs_proj, xy, z)
        p(2) = hh
        Return p
    End Function
    Private WithEvents JProcess As Process
    ''' <summary>
    ''' The external tool runs only when geo_cnt is a multiple of 20; other calls reuse geoid_0 from
    ''' the last run. type "geoid" subtracts that value from z, and any other type adds it.
    ''' </summary>
    Public Function japan_geoid(dat As String, lt As Double, lg As Double, z As Double, type As String)
        Dim asc_file As String = My.Application.Info.DirectoryPath & "\geoids\" & dat & ".asc"
        Dim pt As String = Application.StartupPath & "\geoids"
        Dim geoid_value = 0.0

        Dim csv_line As String
        Dim lngMinString, latMinString As String
        Dim rerun = False

        If geo_cnt Mod 20 = 0 Then
            rerun = True
        Else
            rerun = False
        End If

        If rerun Then
            Dim wr As New StreamWriter(pt & "\i.dat", False, System.Text.Encoding.Default)

            ' Longitude is written as degrees, two-digit minutes and zero-padded seconds with four
            ' decimals: 139.5 gives 139, 30 and 00.0000, so 1393000.0000.
            Dim dLng As Double = (lg - Int(lg)) * 60.0
            Dim iTempLngMin As Double = Int(dLng)

            If iTempLngMin < 10 Then
                lngMinString = Convert.ToString(iTempLngMin)
                lngMinString = "0" + lngMinString
            Else
                lngMinString = Convert.ToString(iTempLngMin)
            End If

            Dim dLngSec As Double = (dLng - iTempLngMin) * 60.0
            dLngSec = FormatNumber(dLngSec, 4)

            Dim strLngSec As String

            If dLngSec < 10 Then
                strLngSec = dLngSec.ToString("0.0000", Globalization.CultureInfo.InvariantCulture)
                strLngSec = "0" + strLngSec
            Else
                strLngSec = dLngSec.ToString("0.0000", Globalization.CultureInfo.InvariantCulture)
            End If

            Dim s_dLng As String = Convert.ToString(Int(lg)) + lngMinString + strLngSec

            lngMinString = ""
            latMinString = ""

            ' Latitude uses the same layout; here lngMinString holds the minutes and latMinString
            ' the seconds.
            Dim dLati As Double = (lt - Int(lt)) * 60.0
            Dim iTempLatiMin As Integer = Int(dLati)

            If iTempLatiMin < 10 Then
                lngMinString = Convert.ToString(iTempLatiMin)
                lngMinString = "0" + lngMinString
            Else
                lngMinString = Convert.ToString(iTempLatiMin)
            End If

            Dim dLatiSec As Double = (dLati - iTempLatiMin) * 60.0
            dLatiSec = FormatNumber(dLatiSec, 4)

            If dLatiSec < 10 Then
                latMinString = dLatiSec.ToString("0.0000", Globalization.CultureInfo.InvariantCulture)
                latMinString = "0" + latMinString
            Else
                latMinString = dLatiSec.ToString("0.0000", Globalization.CultureInfo.InvariantCulture)
            End If

            Dim s_Lati As String = Convert.ToString(Int(lt)) + lngMinString + latMinString
            ' One record, latitude before longitude, written to i.dat in the geoids folder, which
            ' is gs.bat's working directory.
            wr.WriteLine(" 0             test-0    " & s_Lati & "   " & s_dLng)
            wr.Close()

            Dim processStartInfo As New System.Diagnostics.ProcessStartInfo

            processStartInfo.WorkingDirectory = pt
            processStartInfo.FileName = "gs.bat"
            processStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            JProcess = Diagnostics.Process.Start(processStartInfo)
            If Not JProcess.HasExited And JProcess IsNot Nothing Then
                JProcess.WaitForExit()
            End If
            If Not JProcess.HasExited Then JProcess.Kill()
            Dim lines2 = File.ReadAllLines(pt & "\o.csv")
            For m = 0 To lines2.Length - 1
                csv_line = lines2(m)
                If csv_line <> "" Then
                    ' Runs of spaces are collapsed so Split gives one field per column; field 5 is
                    ' taken as the geoid value and the last non-empty line wins.
                    While InStr(csv_line, "  ") <> 0
                        csv_line = Replace(csv_line, "  ", " ")
                    End While
                    Dim fields = csv_line.Split(" ")


                    ' TryParse uses the current culture, so the '.' is swapped for decimal_char
                    ' first; a field that still fails to parse yields 0.
                    If decimal_char <> "." Then
                        fields(5) = fields(5).Replace(".", decimal_char)
                    End If

                    Dim res As Double
                    Double.TryParse(fields(5), res)
                    geoid_value = res
                    geoid_0 = res
                End If
            Next

        End If

        If type = "geoid" Then
            geoid_value = z - geoid_0
        Else
            geoid_value = z + geoid_0
        End If

        geo_cnt += 1

        Return geoid_value
    End Function
    Public Function sinh(ByVal x As Double)
        ' Hyperbolic sine from its exponential definition.
        Return 0.5 * (Math.Exp(x) - Math.Exp(-x))
    End Function

    Public Function cosh(ByVal x As Double)
        ' Hyperbolic cosine from its exponential definition.
        Return 0.5 * (Math.Exp(x) + Math.Exp(-x))
    End Function

    Public Function arctanh(ByVal x As Double)
        ' Inverse hyperbolic tangent; x = 1 or -1 gives an infinity and |x| > 1 gives NaN.
        Return 0.5 * Math.Log((1 + x) / (1 - x))
    End Function

    ''' <summary>
    ''' Builds series terms on the GRS80 ellipsoid (semi-major axis 6378137, inverse flattening
    ''' 298.257222101) with scale factor 0.9999; n is the third flattening, 1/(2·rf − 1).
    ''' </summary>
    Public Sub to_jgd()
        Dim a As Integer = 6378137
        Dim rf As Double = 298.257222101
        Dim m0 As Double = 0.9999
        Dim n As Double = 0.5 / (rf - 0.5)
        Dim n15 As Double = 1.5 * n
        Dim anh As Double = 0.5 * a / (1 + n)
        Dim nsq As Double = n * n
        Dim e2n As Double = 2 * Math.Sqrt(n) / (1 + n)
        Dim ra As Double = nsq / 4
        Dim rb As Double = nsq * nsq / 64
        Dim jt As Integer = 5
        Dim jt2 As Integer = 2 * jt
        Dim ep As Double = 1.0
        ' e holds 1.5n/k − n for k = 1 to 10, and ep the product of the first five terms.
        Dim e(jt2) As Double
        For k = 1 To jt
            e(k) = n15 / k - n
            ep *= e(k)
            e(k + jt) = n15 / (k + jt) - n
        Next
        ' Both tables are indexed 1 to 19, with element 0 as a placeholder.
        Dim phi0() As Double = {0, 33, 33, 36, 33, 36, 36, 36, 36, 36, 40, 44, 44, 44, 26, 26, 26, 26, 20, 26}
        Dim lmbd0() As Double = {0, 7770, 7860, 7930, 8010, 8060, 8160, 8230, 8310, 8390, 8450, 8415, 8535, 8655, 8520, 7650, 7440, 7860, 8160, 9240}
    End Sub


    ''' <summary>
    ''' Stamps the raw RTCM file with a time taken from the marker file, then runs convbin to write
    ''' .nav and .obs files beside it. Returns False if any step throws, including when the marker
    ''' file is empty, and True otherwise, even when no line qualifies.
    ''' </summary>
    Public Function rtcmConvert(raw As String, mrk As String)
        Try
            Dim ar As New ArrayList
            Using sr As New StreamReader(mrk, System.Text.Encoding.Default)
                While sr.Peek() <> -1
                    Dim line As String = sr.ReadLine()
                    line = Trim(line)
                    If line <> "" Then
                        ar.Add(line)
                    End If
                End While
            End Using

            Dim gpst As Double
            Dim weeks As Double
            Dim fields
            Dim theDate As DateTime
            fields = ar(0).split(ControlChars.Tab)
            For m = 0 To ar.Count - 1
                fields = ar(m).split(ControlChars.Tab)
                If fields.Length > 3 Then
                    Try
                        ' Field 1 holds seconds and field 2 a bracketed week count; the time is
                        ' the GPS epoch plus weeks * 7 days plus gpst − 30 seconds, and failed
                        ' parses leave 0.
                        Double.TryParse(fields(1), gpst)
                        fields(2) = fields(2).Replace("[", "")
                        fields(2) = fields(2).Replace("]", "")
                        Double.TryParse(fields(2), weeks)
                        Dim origin = New DateTime(1980, 1, 6, 0, 0, 0)
                        Dim weeksPassed = origin.AddDays(weeks * 7)
                        theDate = weeksPassed.AddSeconds(gpst - 30)
                        File.SetCreationTimeUtc(raw, theDate)
                        File.SetLastWriteTime(raw, theDate)

                    Catch ex As Exception
                        Return False
                    End Try

                    Dim ext = "nav"
                    Dim fileName_rtcm = System.IO.Path.GetFileNameWithoutExtension(raw)
                    Dim fileName_navPath = Path.GetDirectoryName(raw) & "\" & fileName_rtcm & "." & ext
                    Dim doy = Convert.ToString(theDate.DayOfYear)
                    If doy.Length = 1 Then doy = "00" + doy
                    If doy.Length = 2 Then doy = "0" + doy

                    ' convbin is asked for RTCM 3 input and RINEX 3.03 output; Run with window
                    ' style 0 and wait True hides the console and blocks until it finishes.
                    Dim expression = """" & Application.StartupPath & "\bin\convbin.exe"" -r rtcm3 -v 3.03 -od -os -oi -ot -ol """ & raw & """ -n """ & fileName_navPath & """ -o """ & Path.GetDirectoryName(raw) & "\" & fileName_rtcm & ".obs" & """"
                    Dim Wshell = CreateObject("Wscript.shell")
                    Wshell.Run(expression, 0, True)

                    ' Only the first line with more than three tab-separated fields is used.
                    Exit For
                End If
            Next

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
