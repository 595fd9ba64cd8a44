' Geotags drone images and converts coordinates between WGS84 and several local grids for this
' form. open_folder_Click checks that GPS events exist, then either reopens the geotagging dialog
' with copies of the current data or reads a chosen image folder, checks its maker tag and event
' count and passes it to dji. geotag_with_wgs writes final positions into the images through
' exiftool. Each local grid has a pair of functions: a *_to_geo function that applies a fixed 2D
' similarity transform and calls to_geographic, and a to_* function that reprojects from WGS84 and
' applies the inverse. Most of them read the shared projections field, which TTI_to_geo and to_TTI
' overwrite.
Imports System.IO
Imports DotSpatial.Projections
Imports System.Text.RegularExpressions
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Folder chosen in open_folder_Click; geotag_with_wgs joins each image name to it and passes
    ''' it to exiftool as the target directory.
    ''' </summary>
    Public img_path As String
    ''' <summary>
    ''' Shared, so every Form1 instance sees one value; save_config writes it after "Local_CS," when
    ''' Projection is Local_CS.
    ''' </summary>
    Public Shared local_projection As String
    ''' <summary>
    ''' Flat snapshot of DataGridView1 filled in open_folder_Click: seven entries per row (row
    ''' index, column 1 longitude, column 2 latitude, altitude, date, column 5 value, title), so row
    ''' r starts at index 7*r.
    ''' </summary>
    Dim orignal_rows As New ArrayList

    ''' <summary>
    ''' open_folder_Click resets Value to 0 on every click and sets Maximum to the number of image
    ''' files found.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' Reads coords_geo as triples: i is longitude, i+1 latitude, and i+2 is skipped. k counts
    ''' triples, so it is the DataGridView2 row that supplies the file name (column 0) and altitude
    ''' (column 5). For example six entries give i = 0 and 3, reading rows 0 and 1, so DataGridView2
    ''' needs a row for every triple.
    ''' </summary>
    Public Sub geotag_with_wgs()
        ' tmp.txt is a relative path, so it lands in the current working directory, which is also
        ' where the -csv argument reads it; False truncates any earlier file.
        Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter("tmp.txt", False)
        ' The header names tell exiftool's CSV import which XMP tag each column fills; SourceFile
        ' has to match each image's full path.
        sw.WriteLine("SourceFile,XMP:GPSLatitude,XMP:GPSLongitude,XMP:GPSALtitude")
        Dim k As Integer = 0
        For i As Integer = 0 To coords_geo.Count - 1 Step 3
            Name = geotg_form.DataGridView2.Item(0, k).Value
            Dim lat As String = coords_geo(i + 1)
            Dim lon As String = coords_geo(i)
            Dim alt As String = geotg_form.DataGridView2.Rows(k).Cells(5).Value
            k += 1
            sw.WriteLine(img_path + "\" + Name + "," + lat + "," + lon + "," + alt)
        Next
        sw.Close()
        PictureBox3.Visible = True
        ' Chr(34) is a double quote and Chr(92) a backslash, so the folder is quoted and followed
        ' by a backslash; exiftool imports the CSV rows into the matching files and
        ' -overwrite_original keeps no backup copies.
        Dim cmd = "bin\exiftool -csv=" + Chr(34) + "tmp.txt" + Chr(34) + " " + Chr(34) + img_path + Chr(34) + Chr(92) + " -overwrite_original"
        ' Second pass copies the XMP GPS values into the GPS group, takes the latitude and
        ' longitude reference letters from exiftool's composite tags and marks altitude as above
        ' sea level; it depends on the XMP values that cmd writes first.
        Dim cmd1 = "bin\exiftool " + Chr(34) + "-GPS:all<XMP-exif:all" + Chr(34) + " " + Chr(34) + "-GPS:GPSLongitudeRef<Composite:GPSLongitudeRef" + Chr(34) + " " + Chr(34) + "-GPS:GPSLatitudeRef<Composite:GPSLatitudeRef" + Chr(34) + " " + Chr(34) + "-gpsaltituderef=above" + Chr(34) + " " + Chr(34) + img_path + Chr(34) + Chr(92) + " -overwrite_original"
        Dim ws = CreateObject("Wscript.shell")
        ' Window style 0 hides the console and True waits for exit, so cmd1 starts only after cmd
        ' finishes and PictureBox3 stays visible for the whole run.
        ws.Run(cmd, 0, True)
        ws.Run(cmd1, 0, True)
        ws = Nothing
        PictureBox3.Visible = False
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub TabPage1_Click(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Rewrites conf.txt in the startup folder as four comma-separated lines: Projection, Geoid,
    ''' Camera and Base. Any exception, such as a combo box with no selection, closes the writer and
    ''' shows a warning instead of propagating; because the file was truncated on open, only the
    ''' lines written before the failure remain.
    ''' </summary>
    Private Sub save_config()
        Dim conf As StreamWriter = Nothing
        Dim proj_string = ""

        Try
            conf = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath + "\conf.txt", False)
            ' The text after "Projection," names the mode and then its value, e.g. Projection =
            ' "EPSG" with epsg_text "1234" gives the line Projection,EPSG,1234.
            If Projection = "WGS" Then
                proj_string = "WGSGG"
            ElseIf Projection = "Global" Then
                proj_string = "Projected," & CS_form.selected_global_proiection.Text
            ElseIf Projection = "EPSG" Then
                proj_string = "EPSG," & CS_form.epsg_text.Text
            ElseIf Projection = "Proj4" Then
                proj_string = "Proj4," & CS_form.proj4_string_txt.Text
            ElseIf Projection = "Local_CS" Then
                proj_string = "Local_CS," & local_projection
            Else
                ' Any Projection value not listed above falls here. With no local item selected,
                ' SelectedItem is Nothing and the exception ends the save with a message.
                proj_string = "Local," & CS_form.local_cslist.SelectedItem.ToString
            End If
            conf.WriteLine("Projection," + proj_string)
            conf.WriteLine("Geoid," + CS_form.datum_text.Text)
            Dim camera_type = Camera_form.cameratype.SelectedItem.ToString
            Dim rover_height = Camera_form.RoverHeight.Text
            Dim gh = Camera_form.groundheight.Text
            Dim lx = Camera_form.lever_x.Text
            Dim ly = Camera_form.lever_y.Text
            Dim base_height = Base_station_frm.BaseHeight.Text
            ' Values are saved with "." as decimal separator whatever the locale: with
            ' decimal_char "," a rover height of 1,85 is written as 1.85. The camera type text
            ' goes through the same replacement.
            If decimal_char <> "." Then
                camera_type = camera_type.Replace(decimal_char, ".")
                rover_height = rover_height.Replace(decimal_char, ".")
                gh = gh.Replace(decimal_char, ".")
                lx = lx.Replace(decimal_char, ".")
                ly = ly.Replace(decimal_char, ".")
                base_height = base_height.Replace(decimal_char, ".")
            End If
            ' Fields are joined with commas, so a reader splits on ","; the decimal replacement
            ' above keeps decimal commas out of the numeric fields.
            conf.WriteLine("Camera," + camera_type + "," + rover_height + "," + gh + "," + lx + "," + ly)
            conf.WriteLine("Base," + base_height + "," + Base_station_frm.apc_text.Text)
            conf.Close()
        Catch ex As Exception
            If conf IsNot Nothing Then conf.Close()
            MessageBox.Show("The settings could not be saved: " & ex.Message, "Warning!")
        End Try
    End Sub
    ''' <summary>
    ''' Needs processed GPS events in DataGridView1. If DataGridView2 already holds rows, it reopens
    ''' the geotagging dialog with copies of the current data instead of reading a folder; otherwise
    ''' it reads a new image folder and hands it to dji.
    ''' </summary>
    Private Sub open_folder_Click(sender As Object, e As EventArgs) Handles open_folder.Click
        ProgressBar1.Value = 0
        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("GPS data processing was not successful, check the base station data/coordinates and try again.", "Warning!")
            Exit Sub
        End If
        is_geotagged = False
        If geotg_form.DataGridView2.RowCount <> 0 Then
            ' The dialogs receive clones rather than the shared coords_geo and ts objects.
            geotg_form.geo_coords = coords_geo.Clone()
            CS_form.geo_coords = coords_geo.Clone()
            open_folder.Text = "Please Wait..."
            open_folder.Enabled = False
            geotg_form.tsg = ts.Clone()
            open_folder.BackgroundImage = My.Resources.gbtn
            ' Together with the next check, the IMU panel stays hidden only when both the selected
            ' item and the combo text contain DJI; the second check can only turn it on.
            If Camera_form.cameratype.SelectedItem.ToString.Contains("DJI") = False Then
                geotg_form.imu_panel.Visible = True
            Else
                geotg_form.imu_panel.Visible = False
            End If
            If Camera_form.cameratype.Text.Contains("DJI") = False Then
                geotg_form.imu_panel.Visible = True
            End If
            open_folder.Text = "6. Open Image Folder"
            open_folder.Enabled = True

            ' geoidCount and geoid0 are reset before every showing of the modal dialog; ShowDialog
            ' blocks until it closes.
            geoidCount = 0
            geoid0 = 0
            geotg_form.ShowDialog()
            Exit Sub
        End If
        FolderBrowserDialog1.SelectedPath = folder_path
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' A failure here is shown in full and ends the handler before any folder state is
                ' reset.
                ExifToolIO.Initiailize()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Exit Sub
            End Try
            Dim path As String = FolderBrowserDialog1.SelectedPath
            img_path = path
            ' Counters and img_dist from an earlier folder are reset before dji runs.
            isdji_missing = False
            dj = 0
            img_dist.Clear()
            count = 0
            Dim dir As New DirectoryInfo(path)
            ' JPG files take precedence and TIF files are used only when the folder has none; the
            ' extension test ignores case. Files are ordered by last write time, oldest first,
            ' which is the order dji receives them in.
            Dim files = dir.GetFiles().Where(Function(x) x.Extension.ToLower = ".jpg").OrderBy(Function(x) x.LastWriteTime).ToArray()
            If files.Count() = 0 Then
                files = dir.GetFiles().Where(Function(x) x.Extension.ToLower = ".tif").OrderBy(Function(x) x.LastWriteTime).ToArray()
                If files.Count() = 0 Then
                    MessageBox.Show("No image file found in : " + path + "  please try again")
                    Exit Sub
                End If
            End If
            ProgressBar1.Visible = True
            ProgressBar1.Maximum = files.Count
            Dim file_to_read As String = path + "\" + files(0).Name
            ' Only the first file's XMP Make tag is read, in value-only form (-s -s -s), and the
            ' maker check below then applies to the whole folder.
            ExifToolIO.Cmd("-s -s -s -xmp:Make", True)
            Dim maker = ExifToolIO.Execute(file_to_read, 0)
            maker = maker.Replace(vbNewLine, "")
            geotg_form.DataGridView2.Update()
            Dim jpg_no As Integer = geotg_form.DataGridView2.RowCount
            ' An empty Make is treated as DJI, so images without that tag are accepted.
            If maker = "" Then
                maker = "DJI"
            End If
            ' ToLower makes the test case-insensitive, e.g. "Autel Robotics" passes; camera_maker
            ' is passed on in lower case.
            If maker <> Nothing And (maker.ToLower = "dji" Or maker.ToLower = "autel robotics") Then
                Dim camera_maker As String = maker.ToLower
                jpg_no = geotg_form.DataGridView2.RowCount
                dj = 1
                orignal_rows.Clear()
                Dim img_title, img_date, img_lat, img_long, img_Alt As String
                Dim img_rtk_alt As String
                ' The snapshot is rebuilt before the count check, so it is refreshed even when the
                ' handler stops there.
                For i = 0 To DataGridView1.Rows.Count - 1
                    img_lat = DataGridView1.Item(2, i).Value
                    img_long = DataGridView1.Item(1, i).Value
                    img_Alt = DataGridView1.Item(3, i).Value
                    img_date = DataGridView1.Item(4, i).Value
                    img_rtk_alt = DataGridView1.Item(5, i).Value
                    img_title = DataGridView1.Item(6, i).Value
                    orignal_rows.Add(i)
                    orignal_rows.Add(img_long)
                    orignal_rows.Add(img_lat)
                    orignal_rows.Add(img_Alt)
                    orignal_rows.Add(img_date)
                    orignal_rows.Add(img_rtk_alt)
                    orignal_rows.Add(img_title)
                Next

                ' Each image needs exactly one GPS event; e.g. 120 photos with 118 events stop
                ' here and dji is not called.
                If DataGridView1.RowCount <> files.Count() Then
                    MessageBox.Show("Number of selected photos(" + files.Count().ToString + ") does not match with the number of GPS events(" + DataGridView1.RowCount.ToString + "), please check your image counts and folder.")
                    Exit Sub
                End If
                dji(files, path, camera_maker)
            Else
                ' Other makers reset dj and the button image; img_path keeps the newly chosen
                ' folder.
                dj = 0
                MessageBox.Show("Non-DJI photos are not supported")
                open_folder.BackgroundImage = My.Resources.btn
            End If
        End If
    End Sub
    Private Sub OpenBase_Click_1(sender As Object, e As EventArgs)
    End Sub


    Private Sub AircraftLog_TextChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub Hardware_SN_TextChanged_1(sender As Object, e As EventArgs)
    End Sub
    Private Sub advanced_options_CheckedChanged_1(sender As Object, e As EventArgs)
    End Sub
    Private Sub RoverHeight_TextChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub dd_CheckedChanged_1(sender As Object, e As EventArgs)
    End Sub
    Private Sub dms_CheckedChanged_1(sender As Object, e As EventArgs)
    End Sub


    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs)
    End Sub


    Private Sub export_cam_Click_2(sender As Object, e As EventArgs)
    End Sub
    Private Sub export_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub TabPage2_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub Scan_rover_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub Label12_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Loads a new MRK timestamp file. The event lists are cleared first so nothing from an earlier
    ''' file stays in ts when events_label shows its count. Button images and Enabled states are
    ''' reset so later steps must be redone in order: process and open_folder are disabled and only
    ''' base_btn is enabled. Cancelling disables base_btn again.
    ''' </summary>
    Private Sub Scan_SD_Click(sender As Object, e As EventArgs) Handles open_mrk.Click
        OpenFileDialog1.Filter = "MRK Timestamp File (*.MRK)|*.MRK"
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            marks_offset.Clear()
            ts.Clear()
            ts_original.Clear()
            Base_station_frm.OpenBase.BackgroundImage = My.Resources.btn
            base_btn.BackgroundImage = My.Resources.btn
            process.BackgroundImage = My.Resources.btn
            open_folder.BackgroundImage = My.Resources.btn
            cam_mod_btn.BackgroundImage = My.Resources.btn
            open_mrk.BackgroundImage = My.Resources.gbtn
            process.Enabled = False
            open_folder.Enabled = False
            base_btn.Enabled = True
            read_events(OpenFileDialog1.FileName)
            ' mrk_file is set only after read_events, which gets the path from its argument.
            mrk_file = OpenFileDialog1.FileName
            events_label.Text = ts.Count.ToString
        Else
            open_mrk.BackgroundImage = My.Resources.btn
            base_btn.Enabled = False
        End If
    End Sub
    Private Sub Label15_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Converts a local grid point in feet to WGS84 through the shared projections. Input is scaled
    ''' to metres (0.3048 per foot), then a 2D similarity transform is applied: coefficient pairs
    ''' (a, b) and (-b, a) give rotation with uniform scale, followed by a shift. z is lowered by a
    ''' fixed 35.95, which to_spartanburg adds back. Returns to_geographic's three-element array as
    ''' Object.
    ''' </summary>
    Private Function spartanburg_to_geo(x As Double, y As Double, z As Double)
        x *= 0.3048
        y *= 0.3048
        Dim new_x = 1.0000060526708199 * x + 0.00000786482841739 * y - 6.554476343464647
        Dim new_y = -0.00000786482841739 * x + 1.0000060526708199 * y + 2.8185098138660623
        Dim new_xy(1) As Double
        Dim new_z(0) As Double
        new_xy(0) = new_x
        new_xy(1) = new_y
        new_z(0) = z - 35.95
        Return to_geographic("", new_xy, new_z)
    End Function
    ''' <summary>
    ''' Same steps as spartanburg_to_geo with its own coefficients and a 43.55 vertical offset;
    ''' to_harbor is its inverse.
    ''' </summary>
    Private Function harbor_to_geo(x As Double, y As Double, z As Double)
        x *= 0.3048
        y *= 0.3048
        Dim new_x = 0.9998769834054141 * x - 0.00009761263596264 * y + 118.75140189467656
        Dim new_y = 0.00009761263596264 * x + 0.9998769834054141 * y - 37.892403022801396
        Dim new_xy(1) As Double
        Dim new_z(0) As Double
        new_xy(0) = new_x
        new_xy(1) = new_y
        new_z(0) = z - 43.55
        Return to_geographic("", new_xy, new_z)
    End Function
    ''' <summary>
    ''' Unlike spartanburg_to_geo, the transform is applied to the raw values and the result is
    ''' scaled by 0.3048 afterwards, so its shift terms are in feet; z passes through unchanged.
    ''' </summary>
    Private Function Velnolia_to_geo(x As Double, y As Double, z As Double)
        Dim new_x = 0.9997205264182454 * x - 0.00262285490451322 * y + 3060259.1789260176
        Dim new_y = 0.00262285490451322 * x + 0.9997205264182454 * y + 1195610.3971838937
        Dim new_xy(1) As Double
        Dim new_z(0) As Double
        new_xy(0) = new_x * 0.3048
        new_xy(1) = new_y * 0.3048
        new_z(0) = z

        Return to_geographic("", new_xy, new_z)
    End Function
    ''' <summary>
    ''' Also transforms first and scales after. It assigns NAD83 UTM zone 17N to the shared
    ''' projections field before to_geographic reads it, and that assignment persists for every
    ''' later call that uses projections.
    ''' </summary>
    Private Function TTI_to_geo(x As Double, y As Double, z As Double)
        Dim new_x = 0.9999487689789374 * x + 0.00040159830845792 * y - 359793.0621337845
        Dim new_y = -0.00040159830845792 * x + 0.9999487689789374 * y + 11555422.507930612
        new_x *= 0.3048
        new_y *= 0.3048
        Dim new_xy(1) As Double
        Dim new_z(0) As Double
        projections = KnownCoordinateSystems.Projected.UtmNad1983.NAD1983UTMZone17N
        new_xy(0) = new_x
        new_xy(1) = new_y
        new_z(0) = z

        Return to_geographic("", new_xy, new_z)
    End Function
    ''' <summary>
    ''' Scales and then transforms like spartanburg_to_geo, with no vertical offset.
    ''' </summary>
    Private Function valmy_to_geo(x As Double, y As Double, z As Double)
        x *= 0.3048
        y *= 0.3048
        Dim new_x = 0.9996930678203189 * x - 0.01605042645996623 * y + 913992.5197272908
        Dim new_y = 0.01605042645996623 * x + 0.9996930678203189 * y + 4659949.459629766
        Dim new_xy(1) As Double
        Dim new_z(0) As Double
        new_xy(0) = new_x
        new_xy(1) = new_y
        new_z(0) = z
        Return to_geographic("", new_xy, new_z)
    End Function
    ''' <summary>
    ''' Passes its own Proj4 transverse Mercator definition on NAD83, so the result does not depend
    ''' on projections.
    ''' </summary>
    Private Function Ontario_to_geo(x As Double, y As Double, z As Double)
        x *= 0.3048
        y *= 0.3048
        Dim new_x = 0.9766848872250251 * x - 0.2160897869125759 * y + 205866.29094063706
        Dim new_y = 0.2160897869125759 * x + 0.9766848872250251 * y + 313986.97936689574
        Dim new_xy(1) As Double
        Dim new_z(0) As Double
        new_xy(0) = new_x
        new_xy(1) = new_y
        new_z(0) = z
        Dim cs_ont = "+proj=tmerc +lat_0=40 +lon_0=-76.58333333333333 +k=0.9999375 +x_0=249999.9998983998 +y_0=0 +ellps=GRS80 +datum=NAD83 +no_defs"
        Return to_geographic(cs_ont, new_xy, new_z)
    End Function
    Private Sub Button3_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub CSList_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub Button2_Click_2(sender As Object, e As EventArgs)
    End Sub
    Private Sub TabPage5_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub calculated_cs_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    End Sub

    Private Sub MaskAngle_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Reprojects one point to WGS84 geographic. An empty prj uses the shared projections, except
    ''' that a system whose name contains AGD_1984 is replaced by a longlat definition on the
    ''' aust_SA ellipsoid with seven towgs84 parameters, which takes longitude and latitude as
    ''' input. A non-empty prj is parsed as a Proj4 string. result is {longitude, latitude, height}.
    ''' </summary>
    Public Function to_geographic(ByVal prj As String, ByVal xy As Double(), ByVal z As Double())
        Dim result(2) As Double
        Dim wgs As ProjectionInfo = KnownCoordinateSystems.Geographic.World.WGS1984
        If prj = "" Then
            If projections.ToString.Contains("AGD_1984") = True Then
                Dim cs2 = ProjectionInfo.FromProj4String("+proj=longlat +ellps=aust_SA +towgs84=-117.763,-51.51,139.061,0.292,0.443,0.277,-0.191 +no_defs")
                ' ReprojectPoints overwrites xy and z in place, starting at point 0 and converting
                ' one point, so the caller's arrays also hold the output afterwards.
                Reproject.ReprojectPoints(xy, z, cs2, wgs, 0, 1)
            Else
                Reproject.ReprojectPoints(xy, z, projections, wgs, 0, 1)
            End If

        Else
            Dim cs2 = ProjectionInfo.FromProj4String(prj)
            Reproject.ReprojectPoints(xy, z, cs2, wgs, 0, 1)
        End If
        result(0) = xy(0)
        result(1) = xy(1)
        result(2) = z(0)
        Return result
    End Function
    Private Sub Button5_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Inverse of to_geographic: from WGS84 to projections, the AGD_1984 substitute, or the Proj4
    ''' string proj_out. xy enters as longitude then latitude and, like z, is overwritten in place.
    ''' </summary>
    Public Function to_projected(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Try
            Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984

            If proj_out = "" Then
                If projections.ToString.Contains("AGD_1984") = True Then
                    Dim cs2 = ProjectionInfo.FromProj4String("+proj=longlat +ellps=aust_SA +towgs84=-117.763,-51.51,139.061,0.292,0.443,0.277,-0.191 +no_defs")
                    ' Same AGD_1984 branch as in to_geographic, in the other direction. Any
                    ' exception is passed on to the caller.
                    Reproject.ReprojectPoints(xy, z, wgs, cs2, 0, 1)

                Else
                    Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)

                End If

            Else

                Dim cs2 = ProjectionInfo.FromProj4String(proj_out)
                Reproject.ReprojectPoints(xy, z, wgs, cs2, 0, 1)
            End If

            result(0) = xy(0)
            result(1) = xy(1)
            result(2) = z(0)
            Return result
        Catch
            Throw
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Inverse of spartanburg_to_geo: reprojects WGS84 to projections, applies the inverse
    ''' similarity, adds 35.95 back to the height and divides by 0.3048 to give feet. The caller's
    ''' z(0) ends up raised as well.
    ''' </summary>
    Public Function to_spartanburg(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)
        Dim new_x = 0.9999805164743243 * xy(0) + 0.00001737189502357 * xy(1) + 4.846654359803734
        Dim new_y = -0.00001737189502357 * xy(0) + 0.9999805164743243 * xy(1) + 15.244225155699395
        z(0) = z(0) + 35.95
        result(0) = new_x / 0.3048
        result(1) = new_y / 0.3048
        result(2) = z(0)
        Return result
    End Function
    ''' <summary>
    ''' Inverse of harbor_to_geo: the 43.55 offset is added back and metres are divided by 0.3048
    ''' after the transform.
    ''' </summary>
    Public Function to_harbor(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)
        Dim new_x = 1.0001245594553707 * xy(0) + 0.00009907988292706 * xy(1) - 120.33937409324317
        Dim new_y = -0.00009907988292706 * xy(0) + 1.0001245594553707 * xy(1) + 38.55702717535414
        z(0) = z(0) + 43.55
        result(0) = new_x / 0.3048
        result(1) = new_y / 0.3048
        result(2) = z(0)
        Return result
    End Function
    ''' <summary>
    ''' Divides by 0.3048 before the transform, mirroring Velnolia_to_geo, so the shift terms and
    ''' the result are in feet.
    ''' </summary>
    Public Function to_Velnolia(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)
        xy(0) = xy(0) / 0.3048
        xy(1) = xy(1) / 0.3048
        Dim new_x = 1.00027266702264 * xy(0) + 0.00262430375023297 * xy(1) - 3064231.2555432227
        Dim new_y = -0.00262430375023297 * xy(0) + 1.00027266702264 * xy(1) - 1187905.3510797059
        result(0) = new_x
        result(1) = new_y
        result(2) = z(0)
        Return result
    End Function
    ''' <summary>
    ''' Like to_Velnolia it converts to feet before the transform, so it inverts TTI_to_geo step for
    ''' step.
    ''' </summary>
    Public Function to_TTI(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        ' The same NAD83 UTM zone 17N that TTI_to_geo sets, and the inverse of its transform.
        projections = KnownCoordinateSystems.Projected.UtmNad1983.NAD1983UTMZone17N
        Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)
        xy(0) = xy(0) / 0.3048
        xy(1) = xy(1) / 0.3048
        Dim new_x = 1.0000510723398488 * xy(0) - 0.0004016393954195386 * xy(1) + 364452.55051723163
        Dim new_y = 0.0004016393954195386 * xy(0) + 1.0000510723398488 * xy(1) - 11555868.163328083

        result(0) = new_x
        result(1) = new_y
        result(2) = z(0)
        Return result
    End Function
    ''' <summary>
    ''' Uses the same transverse Mercator definition as Ontario_to_geo, then the inverse similarity,
    ''' then feet; projections is not read.
    ''' </summary>
    Public Function to_Ontario(xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim cs_ont = ProjectionInfo.FromProj4String("+proj=tmerc +lat_0=40 +lon_0=-76.58333333333333 +k=0.9999375 +x_0=249999.9998983998 +y_0=0 +ellps=GRS80 +datum=NAD83 +no_defs")
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        Reproject.ReprojectPoints(xy, z, wgs, cs_ont, 0, 1)
        Dim new_x = 0.9761029373564736 * xy(0) + 0.2159637934228554 * xy(1) - 268756.55935970286
        Dim new_y = -0.2159637934228554 * xy(0) + 0.9761029373564736 * xy(1) - 262023.96669886657
        result(0) = new_x / 0.3048
        result(1) = new_y / 0.3048
        result(2) = z(0)
        Return result
    End Function
    ''' <summary>
    ''' Inverse of valmy_to_geo: transform in metres, then divide by 0.3048.
    ''' </summary>
    Public Function to_valmy(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)
        Dim new_x = 1.000049400165118 * xy(0) + 0.01605636952771173 * xy(1) - 988859.551319489
        Dim new_y = -0.01605636952771173 * xy(0) + 1.000049400165118 * xy(1) - 4645504.25918348
        result(0) = new_x / 0.3048
        result(1) = new_y / 0.3048
        result(2) = z(0)
        Return result
    End Function
    ''' <summary>
    ''' Converts earth-centred Cartesian coordinates to {longitude degrees, latitude degrees,
    ''' height} with a closed-form, non-iterative latitude built on the auxiliary angle th. a and
    ''' the eccentricity are the WGS84 values; b and epp, the semi-minor axis and second
    ''' eccentricity, are derived from them.
    ''' </summary>
    Public Function from_ecef(x As Double, y As Double, z As Double) As ArrayList
        Dim result As New ArrayList()
        Dim a As Integer = 6378137
        Dim e2 As Double = Math.Pow(0.081819190842622, 2)
        ' a squared is about 4.07e13, beyond the Integer range, so it is held as a Long.
        Dim a2 As Long = CLng(Math.Pow(a, 2))
        Dim b As Double = Math.Sqrt(a2 * (1.0 - e2))
        Dim bb As Double = b * b
        Dim epp As Double = Math.Sqrt((a2 - bb) / bb)
        Dim p As Double = Math.Sqrt(x * x + y * y)
        ' For x = a, y = 0, z = 0: p = a, th = 0, lon = 0 and lat = atan2(0, a(1 - e2)) = 0.
        Dim th As Double = Math.Atan2(a * z, b * p)
        Dim lon As Double = Math.Atan2(y, x)
        Dim lat As Double = Math.Atan2(z + epp * epp * b * Math.Pow(Math.Sin(th), 3.0), p - e2 * a * Math.Pow(Math.Cos(th), 3.0))
        Dim n As Double = a / Math.Sqrt(1.0 - e2 * Math.Pow(Math.Sin(lat), 2.0))
        Dim EllipsoidH As Double
        Dim NewPoint As ArrayList
        ' lon and lat are passed in radians. The height is the input's distance from the origin
        ' minus the length of the vector to_ecef returns for height 0.
        NewPoint = to_ecef(lon, lat, 0)
        EllipsoidH = Math.Sqrt((NewPoint(0) * NewPoint(0)) + (NewPoint(1) * NewPoint(1)) + (NewPoint(2) * NewPoint(2)))
        EllipsoidH = Math.Sqrt((x * x) + (y * y) + (z * z)) - EllipsoidH
        result.Add(lon * 180 / Math.PI)
        result.Add(lat * 180 / Math.PI)
        result.Add(EllipsoidH)
        Return result
    End Function
End Class
