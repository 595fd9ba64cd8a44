' Turns drone photos into a time-sorted list with attitude, and supplies the geodetic helpers used
' to line photos up against PPK positions. dji reads the capture time and roll, pitch and yaw of
' each photo with ExifTool and sorts them by time into SortGridView. It then copies them into
' geotg_form.DataGridView2 and hands over to apply_lever. get_img_distance and get_gps_distance
' project latitude and longitude pairs into a UTM zone and measure planar distances.
' match_distance compares these distances to trim and pad the shared ts list. resume_process
' restores ts, coords_geo and DataGridView1 from their saved originals.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Globalization
Imports RestSharp
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports System.Dynamic
Imports DotSpatial.Projections
Imports System.IO.Compression
Imports MathNet.Numerics.LinearAlgebra


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleared at the start of each dji run, together with delta and sline.
    ''' </summary>
    Dim inter As New ArrayList
    ''' <summary>
    ''' Scratch attitude values in degrees, overwritten for each photo in dji before being stored in
    ''' the row for that photo.
    ''' </summary>
    Public froll, fpitch, fyaw As Double
    Private delta As Double
    Private sline As Integer

    ''' <summary>
    ''' Converts geodetic coordinates to Earth-centred Cartesian X, Y, Z using the ellipsoid radius
    ''' and eccentricity below. lat and lon go straight into Math.Sin and Math.Cos, so they must be
    ''' radians. Example: lat = 0, lon = 0, alt = 0 gives N = 6378137, so X = 6378137, Y = 0 and Z =
    ''' 0.
    ''' </summary>
    Public Function to_ecef(lon As Double, lat As Double, alt As Double) As ArrayList
        Dim pos As New ArrayList
        ' N is the prime-vertical radius of curvature at lat. It grows from the equatorial radius
        ' toward the poles as sin²(lat) rises.
        Dim a_ell As Integer = 6378137 : Dim ecc As Double = 0.081819190842622 : Dim e2 As Long = (Math.Pow(a_ell, 2)) : Dim ee2 As Double = Math.Pow(ecc, 2) : Dim N As Double = a_ell / (Math.Sqrt(1 - ee2 * Math.Pow(Math.Sin(lat), 2)))
        Dim X_temp As Double = (N + alt) * Math.Cos(lat) * Math.Cos(lon) : Dim Y_temp As Double = (N + alt) * Math.Cos(lat) * Math.Sin(lon) : Dim Z_temp As Double = ((1 - ee2) * N + alt) * Math.Sin(lat)
        pos.Add(X_temp) : pos.Add(Y_temp) : pos.Add(Z_temp)
        Return pos
    End Function

    Private Sub Label17_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button4_Click_2(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button4_Click_3(sender As Object, e As EventArgs)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged_1(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button4_Click_4(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Writes the whole body before asking for the response, because ContentLength must match the
    ''' bytes written. If the server answers with a WebException, the error body is opened but
    ''' discarded, and the caller gets an empty string. Other exceptions propagate.
    ''' </summary>
    Private Function SendRequest(uri As Uri, jsonDataBytes As Byte(), contentType As String, method As String) As String
        Dim req As WebRequest = WebRequest.Create(uri)
        req.ContentType = contentType
        req.Method = method
        req.ContentLength = jsonDataBytes.Length
        Dim req_stream = req.GetRequestStream()
        req_stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
        req_stream.Close()

        Try
            Using Response = req.GetResponse().GetResponseStream()
                Dim reader = New StreamReader(Response)
                Dim responseText = reader.ReadToEnd()
                reader.Close()
                Response.Close()
                Return responseText
            End Using
        Catch webEx As WebException
            If webEx.Response IsNot Nothing AndAlso webEx.Response.ContentLength <> 0 Then
                Using errorResponse = webEx.Response.GetResponseStream()
                    Using reader = New StreamReader(errorResponse)
                        'error occured.
                    End Using
                End Using
            End If
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Same request flow as SendRequest, but it sends the auth value in an X-Authentication header.
    ''' There is no Try, so any failure, including an HTTP error status, reaches the caller as an
    ''' exception.
    ''' </summary>
    Private Function post(uri As Uri, jsonDataBytes As Byte(), contentType As String, method As String, auth As String) As String
        Dim req As WebRequest = WebRequest.Create(uri)
        req.ContentType = contentType
        req.Method = method
        req.Headers.Add("X-Authentication", auth) : req.ContentLength = jsonDataBytes.Length
        Using stream = req.GetRequestStream()
            stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            stream.Close()
        End Using

        Dim response As System.IO.Stream = req.GetResponse().GetResponseStream()
        Dim reader As New System.IO.StreamReader(response)
        Dim responseText As String = reader.ReadToEnd()
        reader.Close()
        response.Close()
        Return responseText
    End Function

    ''' <summary>
    ''' Computes the zone from longitude only; lat is ignored. Shifting by 180 and taking 6-degree
    ''' bands with Int flooring gives, for example, lng = 151.2 → 331.2 / 6 = 55.2 → zone 56, and
    ''' lng = -180 → zone 1.
    ''' </summary>
    Public Function get_utm_zone(lat As Double, lng As Double) As String
        lng = (180 + lng) : Dim UTMZone As Double = Int(lng / 6) + 1
        Return UTMZone.ToString
    End Function

    Public Function is_aus(lat As Double, lng As Double) As Boolean
        ' Strict bounding-box test, so points exactly on a boundary value return False.
        Return lng > 105 And lng < 163 And lat < -9 And lat > -44
    End Function

    Private Sub cameratype_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub exportgroundphotos_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub RichTextBox2_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Chart1_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' pos holds quoted "lat,lon,..." strings. Each entry y is paired with entry line_no, which
    ''' runs one ahead until the last pair. For four entries the pairs are (0,1), (1,2), (2,3) and
    ''' (3,3), and the final distance is 0. On success it returns the distances in metres and also
    ''' writes them, overwriting, to img.txt. A latitude outside ±90 returns a list holding a single
    ''' 0. Any exception returns the integer 0.
    ''' </summary>
    Private Function get_img_distance(pos As ArrayList)
        Dim img_dis As New ArrayList
        Dim zone As String = ""
        Dim point(1) As Double
        Dim Z(0) As Double
        Dim line As New ArrayList
        Dim line_no As Integer = 1
        line.Add(0)
        Try
            For y As Integer = 0 To pos.Count - 1
                Dim xyz0 As Object = pos(y).replace("'", "")
                xyz0 = xyz0.split(",")
                Dim xyz1 As Object = pos(line_no).replace("'", "").split(",")
                If xyz0(0) <> "" Then
                    ' Both coordinates are rewritten with the local decimal separator so that
                    ' Double.TryParse, which uses the current culture, reads them correctly.
                    If decimal_char <> "." Then xyz0(0) = xyz0(0).replace(".", decimal_char) : xyz0(1) = xyz0(1).replace(".", decimal_char) : xyz1(0) = xyz1(0).replace(".", decimal_char) : xyz1(1) = xyz1(1).replace(".", decimal_char)
                    Dim lat0 As Double : Dim lon0 As Double : Dim lat1 As Double : Dim lon1 As Double
                    Double.TryParse(xyz0(0), lat0) : Double.TryParse(xyz0(1), lon0) : Double.TryParse(xyz1(0), lat1) : Double.TryParse(xyz1(1), lon1)
                    If lat0 <= 90 And lat0 >= -90 Then
                        If lat0 < 0 Then zone = " +south " Else zone = " "
                        ' Both points are projected in the UTM zone of the first point, so each
                        ' distance comes from a single consistent planar grid.
                        Dim utmz As String = get_utm_zone(lat0, lon0) : Dim From As String = "+proj=utm +zone=" + utmz + zone + "+ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
                        point(0) = lon0 : point(1) = lat0 : Z(0) = 100 : point = to_projected(From, point, Z) : lon0 = point(0) : lat0 = point(1)
                        point(0) = lon1 : point(1) = lat1 : point = to_projected(From, point, Z) : lon1 = point(0) : lat1 = point(1)
                        Dim distance As Double = Math.Sqrt((lon1 - lon0) * (lon1 - lon0) + (lat1 - lat0) * (lat1 - lat0))
                        img_dis.Add(distance)
                    Else
                        Return line
                    End If
                End If
                If y < (pos.Count - 2) Then line_no = line_no + 1
            Next

            Dim file As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter("img.txt", False)
            For Each number In img_dis : file.WriteLine(number) : Next
            file.Close()
            Return img_dis
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' coords_geo is a flat list of triples, read here as lon, lat and a third value, so epoch i
    ''' starts at element i*3. For example, i = 2 reads elements 6 and 7. Returns the UTM planar
    ''' distance between epochs i and j, or 0 if projection or indexing throws.
    ''' </summary>
    Private Function get_gps_distance(i As Integer, j As Integer)
        Dim gps_dis As New ArrayList
        i = i * 3 : j = j * 3
        Dim lat0 As Double : Dim lon0 As Double : Dim lat1 As Double : Dim lon1 As Double
        Dim zone As String = "" : Dim point(1) As Double : Dim Z(0) As Double
        lon0 = coords_geo(i) : lat0 = coords_geo(i + 1) : lon1 = coords_geo(j) : lat1 = coords_geo(j + 1)
        Try
            If lat0 < 0 Then zone = " +south " Else zone = " "
            Dim utmz As String = get_utm_zone(lat0, lon0) : Dim From As String = "+proj=utm +zone=" + utmz + zone + "+ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
            point(0) = lon0 : point(1) = lat0 : Z(0) = 100 : Dim proj0 As Double() = to_projected(From, point, Z) : lon0 = proj0(0) : lat0 = proj0(1)
            point(0) = lon1 : point(1) = lat1 : Dim proj1 As Double() = to_projected(From, point, Z) : lon1 = proj1(0) : lat1 = proj1(1)
            Dim distance As Double = Math.Sqrt((lon1 - lon0) * (lon1 - lon0) + (lat1 - lat0) * (lat1 - lat0))
            Return distance
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Aligns GPS epochs in ts with photos by comparing consecutive photo spacings in img_dis with
    ''' epoch-to-epoch GPS distances. A match needs the two to differ by less than half the photo
    ''' spacing; with img_d = 20 m, any dis between 10 m and 30 m matches.
    ''' </summary>
    Private Sub match_distance(img_dis As ArrayList, cnt As Integer)
        Dim true_line As New ArrayList : Dim a As Integer = 0 : Dim i As Integer : Dim index As Integer = -1 : Dim loop_start As Integer = -1 : Dim found As Boolean = False : Dim shift As Integer = 0 : Dim extra_lines As New ArrayList
        ' Searches the first six epoch pairs for one that fits the first photo spacing. That pair
        ' becomes the starting epoch.
        For i = 0 To 5
            Dim dis As Double = get_gps_distance(i, i + 1) : Dim img_d As Double = img_dis(0)
            If Math.Abs(dis - img_d) < img_d * 0.5 Then loop_start = i : Exit For Else index = index + 1
        Next
        ' No epoch pair fits the first photo spacing: nothing to match, ts stays as it is.
        If loop_start = -1 Then Exit Sub
        Dim shifter As Integer = 0 : index = 0 : a = 0 : shift = 0
        ' For each epoch, it tries up to six following epochs. A fit records the pair. A GPS
        ' distance already longer than the photo spacing marks line2 + 1 as an extra epoch and
        ' raises shift, which offsets all later lookups. Otherwise it counts a miss in a. After a
        ' successful line, shifter takes the accumulated miss count.
        For line As Integer = loop_start To cnt - 1
            If found Then shifter = a
            For line2 As Integer = line To line + 5
                Dim dis As Double = get_gps_distance(line + shifter + shift, line2 + 1 + shifter + shift) : Dim img_d As Double = img_dis(index)
                If Math.Abs(dis - img_d) < img_d * 0.5 Then true_line.Add(line) : true_line.Add(line2 + 1) : found = True : Exit For
                If dis > img_dis(index) Then extra_lines.Add(line2 + 1) : shift = shift + 1 : found = True : Exit For Else found = False : a = a + 1
            Next
            index = index + 1
        Next
        Dim new_ts As New ArrayList
        ' Keeps the ts value of the first epoch of every matched pair, then appends ts(cnt) as the
        ' closing time.
        For x As Integer = 0 To true_line.Count - 1 Step 2 : new_ts.Add(ts(true_line(x))) : Next : new_ts.Add(ts(cnt))
        ' Each extra epoch gets a time midway between its neighbours, inserted at its own index in
        ' the new list.
        For Each line In extra_lines : Dim m As Object = (ts(line - 1) + ts(line + 1)) / 2 : new_ts.Insert(line, m) : Next
        ts.Clear() : ts = new_ts.Clone()
    End Sub

    ''' <summary>
    ''' Needs PPK_Out.pos in the working directory and the shared ts list already filled, because
    ''' ts(start) sets the clock offset. ExifTool is initialised first, and any failure there is
    ''' shown and aborts before any state is reset.
    ''' </summary>
    Private Sub dji(orderedfiles() As FileInfo, folder As String, make As String)
        Try
            ExifToolIO.Initiailize()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
        geotg_form.DataGridView2.Rows.Clear()
        xyz.Clear()
        img_path = folder
        event_found = False : event_found0 = False
        inter.Clear()
        delta = 0
        sline = 0
        Dim ln As String = Nothing
        Dim zstd As Double = 0
        ' Scans the PPK solution for the largest value in the fifth space-separated field. Lines
        ' containing "%" are header lines and are skipped. Runs of spaces are collapsed first, so
        ' the field index does not depend on column padding.
        Dim PPKout_lines() As String = IO.File.ReadAllLines("PPK_Out.pos")
        For i = 0 To PPKout_lines.Length - 1
            ln = PPKout_lines(i)
            If Not ln.Contains("%") And ln <> Nothing Then
                Do Until InStr(ln, "  ") = False
                    ln = Replace(ln, "  ", " ")
                Loop
                Dim fields As String() = ln.Split(" ")
                If decimal_char <> "." Then
                    fields(4) = fields(4).Replace(".", decimal_char)
                End If
                Dim zstd0 As Double
                Double.TryParse(fields(4), zstd0)
                If zstd < zstd0 Then zstd = zstd0
            End If
        Next
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = orderedfiles.Count
        status_lbl.Text = "Sorting Photos and Applying IMU..."
        ' This check runs only after the PPK file has been read, so a missing PPK_Out.pos throws
        ' even when the folder has no photos.
        If orderedfiles.Count = 0 Then
            MessageBox.Show("No JPG photos found in : " + folder + "  please try again")
            Exit Sub
        End If
        Dim epoch As New Date(1980, 1, 6, 0, 0, 0)
        Dim ts_list As New ArrayList
        Dim o_epoch As New Date(1980, 1, 6, 0, 0, 0) : Dim count As Integer = 0
        Dim start As Integer = 0

        ' With more than five photos, the sixth photo is the reference for the clock offset;
        ' otherwise the first photo is used.
        If orderedfiles.Count > 5 Then
            start = 5
        Else
            start = 0
        End If
        Dim first_img As String = folder + "\" + orderedfiles(start).Name
        ' Seconds since 1980-01-06 plus leap_sec, divided by 604800 seconds per week, give a
        ' fractional week; e.g. 1,000,018 s is week 1, second 395218. clock_offset is that
        ' second-of-week minus ts(start), the clock offset for the reference photo. Assigning to
        ' Integer rounds hr to the nearest hour, so mnt can be negative.
        ExifToolIO.Cmd("-T -ExifIFD:DateTimeOriginal", True) : Dim first_time As Double = CInt(CInt((CDate(Format(DateTime.ParseExact(ExifToolIO.Execute(first_img, 0).Replace(vbCrLf, ""), "yyyy:M:d HH:mm:ss", DateTimeFormatInfo.InvariantInfo), "yyyy/MM/dd HH:mm:ss")) - epoch).TotalSeconds) + leap_sec) / 604800 : Dim ppkw As Integer = Int(first_time) : Dim clock_offset As Double = ((first_time - ppkw) * 604800 - ts(start)) : Dim hr As Integer = clock_offset / 3600 : Dim mnt As Double = (clock_offset / 3600 - hr) : mnt = Math.Round(mnt * 60, 1) : Dim smnt As Double = mnt
        ' Snaps the leftover minutes to a whole or half hour; for example, 12.4 becomes 0 with g =
        ' 12.4, and 25 becomes 30 with g = 5. Negative leftovers also snap to 0.
        If mnt < 19 Then mnt = 0 Else mnt = 30
        Dim g As Double = Math.Abs(mnt - smnt) : Dim today As Date = Date.Now() : Dim utc_offset As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset(today)
        Dim total As Integer = orderedfiles.Count : ProgressBar1.Value = 0
        ' Columns C1 to C5 hold file name, capture seconds, yaw, pitch and roll. Timestamps are
        ' typed Double so the grid sort below is numeric rather than textual.
        Dim dt As New DataTable : dt.Columns.Add("C1", GetType(System.String)) : dt.Columns.Add("C2", GetType(System.Double)) : dt.Columns.Add("C3", GetType(System.Double)) : dt.Columns.Add("C4", GetType(System.Double)) : dt.Columns.Add("C5", GetType(System.Double))
        geotg_form.SortGridView.DataSource = Nothing
        For Each fr As Object In orderedfiles
            Dim fullpath As String = folder + "\" + fr.Name : ExifToolIO.Cmd("-T -ExifIFD:DateTimeOriginal", True) : Dim time As String = ExifToolIO.Execute(fullpath, 0)
            Dim roll_tag As String : Dim pitch_tag As String : Dim yaw_tag As String
            ' Autel photos store attitude under Roll/Pitch/Yaw XMP tags, others under
            ' Flight*Degree tags. The values are
            ' read with a dot as decimal separator; a missing tag gives 0.
            If make = "autel robotics" Then roll_tag = "Roll" : pitch_tag = "Pitch" : yaw_tag = "Yaw" Else roll_tag = "FlightRollDegree" : pitch_tag = "FlightPitchDegree" : yaw_tag = "FlightYawDegree"
            ExifToolIO.Cmd("-s -s -s -xmp:" + roll_tag, True) : Dim froll0 As String = ExifToolIO.Execute(fullpath, 0) : Double.TryParse(froll0.Replace(vbCrLf, ""), NumberStyles.Float, CultureInfo.InvariantCulture, froll)
            ExifToolIO.Cmd("-s -s -s -xmp:" + pitch_tag, True) : Dim fpitch0 As String = ExifToolIO.Execute(fullpath, 0) : Double.TryParse(fpitch0.Replace(vbCrLf, ""), NumberStyles.Float, CultureInfo.InvariantCulture, fpitch)
            ExifToolIO.Cmd("-s -s -s -xmp:" + yaw_tag, True) : Dim fyaw0 As String = ExifToolIO.Execute(fullpath, 0) : Double.TryParse(fyaw0.Replace(vbCrLf, ""), NumberStyles.Float, CultureInfo.InvariantCulture, fyaw)
            ' ts0 counts seconds since 1980-01-06 from the photo clock as is, without leap_sec or
            ' the offset computed above.
            Dim ts0 As Double = (CDate(Format(DateTime.ParseExact(time.Replace(vbCrLf, ""), "yyyy:M:d HH:mm:ss", DateTimeFormatInfo.InvariantInfo), "yyyy.MM.dd HH:mm:ss")) - o_epoch).TotalSeconds : dt.Rows.Add(New Object() {fr.Name, ts0, fyaw, fpitch, froll}) : ProgressBar1.Value += 1 : count += 1
        Next
        geotg_form.SortGridView.DataSource = dt
        ' Sorting by capture time must happen before the copy loop, so that DataGridView2 rows,
        ' and everything apply_lever reads from them, follow shooting order rather than file
        ' order.
        geotg_form.SortGridView.Sort(geotg_form.SortGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        For i = 0 To orderedfiles.Count - 1
            geotg_form.DataGridView2.Rows.Add(New String() {geotg_form.SortGridView(0, i).Value, geotg_form.SortGridView(1, i).Value})
            ' Grid columns 8, 9 and 10 receive yaw, pitch and roll, matching the column order of
            ' dt.
            geotg_form.DataGridView2(8, i).Value = geotg_form.SortGridView(2, i).Value
            geotg_form.DataGridView2(9, i).Value = geotg_form.SortGridView(3, i).Value
            geotg_form.DataGridView2(10, i).Value = geotg_form.SortGridView(4, i).Value
        Next
        ' ExifTool is closed before apply_lever runs, which then works only from the filled grid.
        ExifToolIO.Close(True) : apply_lever()
    End Sub

    ''' <summary>
    ''' Undoes earlier edits by restoring ts and coords_geo from their saved originals. It then
    ''' rebuilds the table and chart from orignal_rows and clears the photo grid.
    ''' </summary>
    Private Sub resume_process()
        ts.Clear() : ts = ts_original.Clone() : coords_geo.Clear() : coords_geo = coords_geo_original.Clone()
        count = 0 : Dim count0 As Integer = 0
        ' orignal_rows stores seven values per row. The first is replaced by the new running index
        ' count0, and the other six are copied as they are.
        For i = 0 To orignal_rows.Count - 1 Step 7
            DataGridView1.Rows.Insert(count0, New String() {count0, orignal_rows(i + 1), orignal_rows(i + 2), orignal_rows(i + 3), orignal_rows(i + 4), orignal_rows(i + 5), orignal_rows(i + 6)})
            DataGridView1.Rows.Item(count0).DefaultCellStyle.BackColor = Color.FromArgb(254, 250, 240)
            ' Both coordinates are scaled by the same factor 111200 before plotting, so x and y
            ' keep their relative proportions on the chart.
            Dim y As Double = Double.Parse(orignal_rows(i + 1)) * 111200 : Dim x As Double = Double.Parse(orignal_rows(i + 2)) * 111200
            Me.Chart1.Series(0).Points.AddXY(x, y) : count0 = count0 + 1
        Next
        Chart1.Update()
        DataGridView1.Update()
        geotg_form.DataGridView2.Rows.Clear()
        open_folder.BackgroundImage = My.Resources.btn
    End Sub
End Class
