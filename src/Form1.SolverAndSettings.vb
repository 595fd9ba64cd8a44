Imports System.IO
Imports DotSpatial.Projections

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Delegate Sub InvokeWithString(ByVal text As String)

    Enum ProgressBarColor
        Green = 1
        Red = 2
        Yellow = 3
    End Enum

    ''' <summary>Starts the solver with its progress lines going to Async_Data_Received.</summary>
    Private Sub runcmd(exe As String, args As String)
        Plot_Process = New Diagnostics.Process
        Plot_Process.StartInfo = New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .CreateNoWindow = True,
            .RedirectStandardError = True, .RedirectStandardOutput = True, .WorkingDirectory = Application.StartupPath}
        Plot_Process.EnableRaisingEvents = True
        AddHandler Plot_Process.ErrorDataReceived, AddressOf Async_Data_Received
        AddHandler Plot_Process.OutputDataReceived, AddressOf Async_Data_Received
        Plot_Process.Start()
        Plot_Process.BeginErrorReadLine()
        Plot_Process.BeginOutputReadLine()
    End Sub

    Private Sub Plot_Process_Exited(sender As Object, e As EventArgs) Handles Plot_Process.Exited
        Me.BeginInvoke(New MethodInvoker(AddressOf plot_done))
    End Sub

    ''' <summary>
    ''' The solver's end on the UI thread: the busy sign goes, the steps that use the results
    ''' (editing, the flight path, the image folder) open, and plot_events fills the grid and chart.
    ''' A float re-run that plot_events starts closes them again until its own end.
    ''' </summary>
    Private Sub plot_done()
        PictureBox1.Hide()
        status_lbl.Text = ""
        Insert.Visible = True
        Undo_point.Visible = True
        view_graph.Visible = True
        open_folder.Enabled = True
        plot_events()
        total_events_lbl.Text = DataGridView1.RowCount.ToString
    End Sub

    ''' <summary>
    ''' Step 1: the drone's observation log (RINEX). Its header gives the mission's start and stop
    ''' on the GPS time scale (as rnx2rtkp -ts/-te and the base file's header) and the drone's
    ''' approximate position.
    ''' </summary>
    Private Sub OpenLog_Click(sender As Object, e As EventArgs) Handles OpenLog.Click
        OpenFileDialog1.Filter = "Drone RINEX Log File (*.obs)|*.obs"
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            AircraftLog.Text = OpenFileDialog1.FileName
            ppklog_label.Text = OpenFileDialog1.FileName
            folder_path = Path.GetDirectoryName(OpenFileDialog1.FileName)
            cors_dir = folder_path & "\"
            For Each line In File.ReadLines(AircraftLog.Text).TakeWhile(Function(l) Not l.Contains("END OF HEADER"))
                Dim v = Mid(line, 1, 60).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                If line.Contains("TIME OF FIRST OBS") Then t_start = New DateTime(v(0), v(1), v(2), v(3), v(4), 0).AddSeconds(v(5))
                If line.Contains("TIME OF LAST OBS") Then t_end = New DateTime(v(0), v(1), v(2), v(3), v(4), 0).AddSeconds(v(5))
                If line.Contains("APPROX POSITION XYZ") Then
                    ' from_ecef gives longitude, latitude, height; rover_ecef is read as latitude,
                    ' longitude, ellipsoidal height.
                    Dim llh = from_ecef(v(0), v(1), v(2))
                    rover_cords(0) = llh(0)
                    rover_cords(1) = llh(1)
                    rover_ecef(0) = llh(1)
                    rover_ecef(1) = llh(0)
                    rover_ecef(2) = llh(2)
                End If
            Next
            time_label_gps.Text = t_start.ToLocalTime().ToString("yyyy.M.d HH:mm") & " to " & t_end.ToLocalTime().ToString("yyyy.M.d HH:mm")
            ' Sync_Output moves the bar by the seconds since t_start.
            ppp_ProgressBar.Maximum = (t_end - t_start).TotalSeconds
            OpenLog.BackgroundImage = My.Resources.gbtn
            open_mrk.BackgroundImage = My.Resources.btn
            base_btn.BackgroundImage = My.Resources.btn
            process.BackgroundImage = My.Resources.btn
            open_folder.BackgroundImage = My.Resources.btn
            base_btn.Enabled = False
            process.Enabled = False
            open_folder.Enabled = False
        Else
            OpenLog.BackgroundImage = My.Resources.btn
        End If
    End Sub

    Private Sub view_graph_Click(sender As Object, e As EventArgs) Handles view_graph.Click
        Chart1.BringToFront()
    End Sub

    Private Sub ActivateLabel_Click(sender As Object, e As EventArgs) Handles ActivateLabel.Click
        Form2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Moves the event's position (longitude, latitude, height in coords_geo at index * 3) by the
    ''' MRK offsets, given in millimetres east, north and up.
    ''' </summary>
    Private Sub apply_imu_marks(east As Double, north As Double, up As Double, index As Integer)
        Dim lat As Double = coords_geo(index * 3 + 1)
        coords_geo(index * 3) = coords_geo(index * 3) + east / 1000 / (6378137 * Math.Cos(lat * Math.PI / 180)) * 180 / Math.PI
        coords_geo(index * 3 + 1) = lat + north / 1000 / 6378137 * 180 / Math.PI
        coords_geo(index * 3 + 2) = coords_geo(index * 3 + 2) + up / 1000
    End Sub

    ''' <summary>Only reached with Form1.credit set: the cloud processing service's own page.</summary>
    Private Sub process_makeitaccurate()
        System.Diagnostics.Process.Start("https://app.makeitaccurate.com/app")
    End Sub

    ''' <summary>Refreshes the labels that show the chosen coordinate system, geoid and camera.</summary>
    Public Sub update_labels()
        CS_form.datum_text.Text = geoid_name
        model_label.Text = Camera_form.cameratype.Text
        Dim cs As String = CS_form.selected_global_proiection.Text
        If Projection = "WGS" Then cs = "WGS84"
        If Projection = "EPSG" Then cs = "EPSG:" & CS_form.epsg_text.Text
        If Projection = "Proj4" Then cs = CS_form.proj4_string_txt.Text
        If Not {"WGS", "Global", "GDA2020", "JGD", "EPSG", "Proj4"}.Contains(Projection) Then cs = local_projection
        With Base_station_frm
            .coords_label.Text = cs
            .coord_label_base_station.Text = "(Coordinates are in " & cs & ")"
            .Height_label.Text = geoid_name
            .dd.Enabled = Not Custom_CS
            .DMS.Enabled = Not Custom_CS
            If Custom_CS Then .dd.Checked = True
            .Label11.Text = If(Custom_CS, "Northing", "Latitude")
            .Label10.Text = If(Custom_CS, "Easting", "Longitude")
        End With
    End Sub

    ''' <summary>
    ''' Reads a .psf written by Save Settings (Projection, Geoid, Camera and Base lines, numbers with
    ''' ".") and sets the same values back: the coordinate system through the CS dialog's apply, the
    ''' geoid through define_geoid, the camera dialog and the base coordinates.
    ''' </summary>
    Public Sub load_settings()
        OpenFileDialog1.Filter = "Setting File|*.psf"
        OpenFileDialog1.Title = "Load Settings"
        Dim picked = OpenFileDialog1.ShowDialog()
        ' The drone log and MRK steps share the dialog and set no title of their own.
        OpenFileDialog1.Title = ""
        If picked <> DialogResult.OK Then Exit Sub
        Dim num = Function(v As String) If(decimal_char <> ".", v.Replace(".", decimal_char), v)
        Try
            For Each line In File.ReadAllLines(OpenFileDialog1.FileName)
                Dim f = line.Split(",")
                Dim value = String.Join(",", f.Skip(2))
                Dim local = f(1) = "Local" Or f(1) = "Local_CS"
                If f(0) = "Projection" Then
                    CS_form.projected_radio.Checked = f(1) <> "WGSGG"
                    CS_form.wgs84_radio.Checked = f(1) = "WGSGG"
                    CS_form.epsg_text.Text = If(f(1) = "EPSG", value, "")
                    CS_form.proj4_string_txt.Text = If(f(1) = "Proj4", value, "")
                    If f(1) = "Projected" Or f(1) = "JGD" Then CS_form.selected_global_proiection.Text = value
                    If local And Not CS_form.local_cslist.Items.Contains(value) Then CS_form.local_cslist.Items.Add(value)
                    CS_form.local_cslist.SelectedItem = If(local, value, Nothing)
                ElseIf f(0) = "Geoid" Then
                    geoid_name = f(1)
                    define_geoid()
                    CS_form.datum_text.Text = geoid_name
                ElseIf f(0) = "Camera" Then
                    Camera_form.cameratype.SelectedItem = f(1)
                    Camera_form.RoverHeight.Text = num(f(2))
                    Camera_form.groundheight.Text = num(f(3))
                    Camera_form.lever_x.Text = num(f(4))
                    Camera_form.lever_y.Text = num(f(5))
                ElseIf f(0) = "Base" Then
                    Base_station_frm.N_cs.Text = num(f(1))
                    Base_station_frm.E_cs.Text = num(f(2))
                    Base_station_frm.H_cs.Text = num(f(3))
                    Base_station_frm.BaseHeight.Text = num(f(4))
                    Base_station_frm.apc_text.Text = num(f(5))
                End If
            Next
            CS_form.apply_cs()
        Catch ex As Exception
            MessageBox.Show("The settings file could not be read: " & ex.Message, "Warning!")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the fit of the chosen local system (Local_CS) from Local_CS\NAME.lcs, NAME being
    ''' local_projection, one "key,values" line each: Proj (proj4 string of the grid it is fitted
    ''' to, lcs_proj), Units (m or ft), Shift (xshift,yshift), G_L and L_G (six affine parameters
    ''' a,b,c,d,e,f: x' = a*dx + b*dy + c, y' = d*dx + e*dy + f; grid to local and back) and Z_G_L
    ''' and Z_L_G (three height plane parameters a,b,c), numbers with ".". XML systems need no fit.
    ''' </summary>
    Private Sub check_local()
        If Projection <> "Local_CS" Then Exit Sub
        For Each line In File.ReadAllLines(Application.StartupPath & "\Local_CS\" & local_projection & ".lcs")
            Dim f = line.Split(New Char() {","c}, 2)
            If f(0) = "Proj" Then lcs_proj = f(1)
            If f(0) = "Units" Then is_feet = f(1).Trim = "ft"
            If f(0) = "Proj" Or f(0) = "Units" Then Continue For
            Dim v = f(1).Split(",").Select(Function(x) Double.Parse(x, Globalization.CultureInfo.InvariantCulture)).ToArray()
            Dim m = MathNet.Numerics.LinearAlgebra.Matrix(Of Double).Build.DenseOfColumnMajor(v.Length, 1, v)
            If f(0) = "Shift" Then xshift = v(0) : yshift = v(1)
            If f(0) = "G_L" Then X_G_L = m
            If f(0) = "Z_G_L" Then Z_G_L = m
            If f(0) = "L_G" Then X_L_G = m
            If f(0) = "Z_L_G" Then Z_L_G = m
        Next
    End Sub

    ''' <summary>The proj4 definition of the chosen custom.xml system (custom_xml holds name, proj pairs).</summary>
    Private Function get_xml() As String
        Return custom_xml(custom_xml.IndexOf(local_projection) + 1)
    End Function

    Private Function Tezak_to_geo(x As Double, y As Double, z As Double)
        Dim new_xy() As Double = {x * 0.3048, y * 0.3048}
        Dim new_z() As Double = {z}
        Return to_geographic("", new_xy, new_z)
    End Function

    Public Function to_Tezak(proj_out As String, xy() As Double, z() As Double)
        Dim result(2) As Double
        Dim wgs = KnownCoordinateSystems.Geographic.World.WGS1984
        Reproject.ReprojectPoints(xy, z, wgs, projections, 0, 1)
        result(0) = xy(0) / 0.3048
        result(1) = xy(1) / 0.3048
        result(2) = z(0)
        Return result
    End Function
End Class
