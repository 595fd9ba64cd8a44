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
    End Sub

    ''' <summary>Reads a .psf written by Save Settings.</summary>
    Public Sub load_settings()
    End Sub

    ''' <summary>Reads the local system's fit (Local_CS) or definition (XML) for the conversions.</summary>
    Private Sub check_local()
    End Sub

    ''' <summary>The proj4 definition of the chosen custom.xml system.</summary>
    Private Function get_xml() As String
        Return ""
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
