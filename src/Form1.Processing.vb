' Runs the GNSS post-processing step of the form. A button click clears the previous run's
' results, re-extracts US CORS base files, converts the rover log, and reads the base station
' position from the settings forms, converting it if needed. It then starts rnx2rtkp with an
' argument line built from those values and from the nav_rinex and base_rinex fields.
' downloadEphemeris fetches a broadcast ephemeris file for a given year and day into folder_path,
' with EphemerisData.Download as the fallback, and leaves it unpacked as name.nav. A grid cell
' click flashes the matching chart point.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Threading
Imports System.IO
Imports DotSpatial.Projections
Imports MathNet.Numerics.LinearAlgebra
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Linq

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the process button runs process_makeitaccurate and skips the whole GNSS pipeline
    ''' below.
    ''' </summary>
    Public Shared credit As Boolean

    ''' <summary>
    ''' Holds one or more quoted navigation file paths separated by spaces, pasted directly into the
    ''' solver command line. It is set to nav.nav plus nav1.nav when folder_path\nav.nav exists;
    ''' otherwise it defaults to the rover log's .nav and .gnav files.
    ''' </summary>
    Public nav_rinex As String
    ''' <summary>
    ''' When set, every run deletes the unpacked files under cors_dir &amp; "_CORS_US", re-extracts
    ''' each .gz there and moves the results into its CORS subfolder.
    ''' </summary>
    Public us_cors As Boolean
    ''' <summary>
    ''' Base observation argument inserted verbatim after the navigation files. It is cleared in
    ''' single-receiver mode, and a value containing "*" takes its own branch when the command is
    ''' built.
    ''' </summary>
    Public base_rinex As String

    ''' <summary>
    ''' Set on each run from the camera type: True for DJI cameras, which also sets ShutterDelay to
    ''' 1 instead of 12.
    ''' </summary>
    Public dj As Boolean
    Public isdji_missing As Boolean

    ''' <summary>
    ''' Solver configuration file passed with -k: def.conf for a user click, ag.conf when the
    ''' handler is called with a Nothing sender.
    ''' </summary>
    Dim con As String

    Dim img_dist As New ArrayList 'list dist between images

    ''' <summary>
    ''' If this process is still running when a new run starts, it is killed.
    ''' </summary>
    Private WithEvents Plot_Process As Diagnostics.Process

    ''' <summary>
    ''' geo_cnt and geoid_0, like geoidCount and geoid0 below, are reset to zero at the start of
    ''' every run.
    ''' </summary>
    Public geo_cnt As Integer
    Public geoid_0 As Double

    Dim geoidCount As Integer
    Dim geoid0 As Double

    ''' <summary>
    ''' Cleared at each run start, together with is_geotagged, which is set back to False.
    ''' </summary>
    Public Shared photo_ori As New ArrayList
    Public Shared is_geotagged As Boolean
    ''' <summary>
    ''' Shown after "Height Reference:" in the geotag form.
    ''' </summary>
    Public Shared dat_name As String = "Ellipsoid"

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents AircraftLog As System.Windows.Forms.TextBox
    Friend WithEvents status_lbl As System.Windows.Forms.Label
    Friend WithEvents time_label_gps As System.Windows.Forms.Label
    Friend WithEvents WebBrowser1 As WebEngine.WebBrowser

    ''' <summary>
    ''' Returns True only when folder_path ends up holding name.nav, and False on any other outcome,
    ''' including any exception. It uses the form's WebBrowser1 to list the day's directory,
    ''' wget.exe to download and 7z.exe to unpack, all taken from the startup folder.
    ''' </summary>
    Public Function downloadEphemeris(yr As String, day As String, name As String) As Object

        Dim url As String = "https://igs.bkg.bund.de/root_ftp/IGS/BRDC/" & yr & "/" & day
        Dim wClient As WebClient = New WebClient()
        Dim Linkslist As New ArrayList
        Dim wget As New ProcessStartInfo
        wget.WorkingDirectory = Application.StartupPath
        wget.FileName = Application.StartupPath & "\wget.exe"
        wget.WindowStyle = ProcessWindowStyle.Hidden
        Dim downloadSuccess As Boolean

        Try

            ' The busy loop pumps UI messages so the browser can finish loading. It has no timeout
            ' and only ends when ReadyState reaches Complete.
            WebBrowser1.Navigate(url)
            While WebBrowser1.ReadyState <> WebBrowserReadyState.Complete
                Application.DoEvents()
            End While

            For Each link As WebEngine.HtmlElement In WebBrowser1.Document.Links
                Linkslist.Add(link.GetAttribute("href"))
            Next
            Dim bestfilename As String = ""
            ' The first matching link is always kept, and later matches replace it only when their
            ' flag is M. For example, links BRDC…_MN.rnx then BRDM…_MN.rnx select the M file,
            ' while BRDM then BRDC keep the M file.
            Dim re As Regex = New Regex("BRD(?<flag>[MC])0.*_S_.*_MN.rnx", RegexOptions.Compiled)
            For Each x In Linkslist
                Dim m As Match = re.Match(x)
                If m.Success Then
                    If String.IsNullOrEmpty(bestfilename) Or m.Groups("flag").Value.ToUpper = "M" Then
                        bestfilename = x
                    End If
                End If
            Next

            If Not String.IsNullOrEmpty(bestfilename) Then

                ' The old archive is removed first so that the existence check after the download
                ' reflects this attempt.
                If My.Computer.FileSystem.FileExists((folder_path & "\" & name & ".nav.gz")) Then
                    Kill((folder_path & "\" & name & ".nav.gz"))
                End If
                ' Quotes are stripped from the link and it is rewrapped in quotes; wget writes the
                ' download straight to name.nav.gz in folder_path.
                wget.Arguments = """" & bestfilename.Replace("""", "") & """ --output-document=""" & folder_path & "\" & name & ".nav.gz"""
                Dim p = Diagnostics.Process.Start(wget)
                p.WaitForExit()
            Else
                ' The returned flag is not used for the result; only whether name.nav.gz exists
                ' afterwards decides what happens next.
                downloadSuccess = EphemerisData.Download(Application.StartupPath, Me.folder_path, yr, day, name)
            End If


            If IO.File.Exists(String.Format("{0}\{1}.nav.gz", Me.folder_path, name)) Then
                If My.Computer.FileSystem.FileExists((folder_path & "\nav.nav")) Then
                    Kill((folder_path & "\nav.nav"))
                End If
                Dim psi = New ProcessStartInfo()
                psi.WorkingDirectory = Application.StartupPath
                psi.FileName = Application.StartupPath & "\7z.exe"
                psi.UseShellExecute = False
                psi.WindowStyle = ProcessWindowStyle.Hidden
                ' "e" extracts without folder structure, -aoa overwrites existing files, and -o
                ' sets folder_path as the output folder.
                psi.Arguments = "e """ & folder_path & "\" & name & ".nav.gz"" -aoa -o""" & folder_path & """"
                Diagnostics.Process.Start(psi).WaitForExit()
                ' The archive is deleted after extraction; a failed delete is ignored so it does
                ' not turn a good extraction into False.
                If My.Computer.FileSystem.FileExists(folder_path & "\" & name & ".nav.gz") Then
                    Try
                        Kill(folder_path & "\" & name & ".nav.gz")
                    Catch ex As Exception
                    End Try
                End If
                If My.Computer.FileSystem.FileExists(folder_path & "\" & name & ".nav") Then
                    Return True
                End If

                ' If the archive did not unpack to name.nav, the first BRD*.rnx file in
                ' folder_path is renamed to name.nav.
                For Each f As String In Directory.GetFiles(Me.folder_path, "*.rnx")
                    If New IO.FileInfo(f).Name.StartsWith("BRD") Then
                        Rename(f, String.Format("{0}\{1}.nav", Me.folder_path, name))
                        Return True
                    End If
                Next

                ' As a last resort, a file is copied whose extension is "." plus the last two
                ' characters of yr plus "n". A four-digit yr keeps its final two digits, so the
                ' extension has the form ".NNn".
                For Each f As String In Directory.GetFiles(Me.folder_path, "*.*n")
                    Dim fi = New IO.FileInfo(f)
                    If fi.Extension = String.Format(".{0}n", yr.Substring(2)) Then
                        FileCopy(f, String.Format("{0}\{1}.nav", Me.folder_path, name))
                        Return True
                    End If
                Next

            End If
            Return False
        Catch
            Return False

        End Try


    End Function

    ''' <summary>
    ''' A user click passes a real sender. Calling with Nothing selects the alternate path:
    ''' rtcmConvert with True, the obs_rtcm.obs log, ag.conf and process.Tag = 1.
    ''' </summary>
    Private Sub Process_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles process.Click
        geoidCount = 0
        geoid0 = 0
        Me.count = 0


        Dim since = DateTime.UtcNow

        If credit = True Then
            process_makeitaccurate()

            Exit Sub

        End If

        'Update cors stations
        Try

            ' Leftover non-.gz files are deleted first, so the folder holds only archives before
            ' each one is extracted in place.
            If us_cors Then

                If Directory.Exists(cors_dir + "_CORS_US") Then
                    Dim dir2 As New DirectoryInfo(cors_dir + "_CORS_US")
                    For Each f In dir2.GetFiles("*.*").Select(Function(fi) fi.FullName).ToArray()
                        If Not f.Contains(".gz") Then
                            Kill(f)
                        End If
                    Next
                    Dim gz = dir2.GetFiles("*.gz").Select(Function(fi) fi.FullName).ToArray()

                    Dim Psi = New ProcessStartInfo()
                    Psi.FileName = Application.StartupPath & "\bin\7z.exe"
                    Psi.WindowStyle = ProcessWindowStyle.Hidden
                    For Each filename In gz
                        Psi.Arguments = "e """ & filename & """ -o""" & cors_dir + "_CORS_US"""
                        Diagnostics.Process.Start(Psi).WaitForExit()
                    Next
                End If

                ' The CORS subfolder is emptied before the freshly extracted files are moved in,
                ' so only this run's base files are there.
                If Not Directory.Exists(cors_dir + "_CORS_US\CORS") Then
                    Directory.CreateDirectory(cors_dir + "_CORS_US\CORS")
                End If

                Dim dir3 As New DirectoryInfo(cors_dir + "_CORS_US\CORS")

                Dim list = dir3.GetFiles("*.*").Select(Function(fi) fi.FullName).ToArray()

                For Each filePath In list
                    Kill(filePath)
                Next

                Dim dir As New DirectoryInfo(cors_dir + "_CORS_US")
                For Each f In dir.GetFiles("*.*").Select(Function(fi) fi.FullName).ToArray()
                    If Not f.Contains(".gz") Then
                        Dim fileName As String = Path.GetFileName(f)
                        My.Computer.FileSystem.MoveFile(f, cors_dir + "_CORS_US\CORS\" + fileName)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("The CORS base files could not be unpacked: " & ex.Message, "Warning!")
        End Try
        'End cors update
        status.Visible = True
        status.Text = "Getting Broadcast Ephemeris Data"
        Application.DoEvents()
        Thread.Sleep(200)

        If sender IsNot Nothing Then
            rtcmConvert(AircraftLog.Text, False)
            If DataGridView1.Rows.Count > 1 Then
                ' Cancel exits before any state is cleared, so the previous results stay on
                ' screen.
                Dim result As Integer = MessageBox.Show("Do you want to re-process the data?", "Info", MessageBoxButtons.OKCancel)
                If result = DialogResult.Cancel Then
                    Exit Sub
                ElseIf result = DialogResult.OK Then
                    open_folder.BackgroundImage = My.Resources.btn
                End If
            End If
        Else
            rtcmConvert(AircraftLog.Text, True)
            ' The converted RTCM observation file, when produced, replaces the rover log path for
            ' the rest of this run.
            If My.Computer.FileSystem.FileExists(Me.folder_path & "\obs_rtcm.obs") Then
                AircraftLog.Text = Me.folder_path & "\obs_rtcm.obs"
            End If

        End If
        status.Text = ""
        Dim nav As String = ""
        Dim solver_args As String = ""

        ' From here on, all per-run results, counters, grids, chart points and coordinate lists
        ' are cleared so that nothing from the previous run carries over.
        VerityCloud.geotagged = False
        Me.count = 0
        ppp_ProgressBar.Value = 0
        geo_cnt = 0
        geoid_0 = 0
        Form1.photo_ori.Clear()
        geotg_form.geo_coords.Clear()
        is_geotagged = False

        ppp_ProgressBar.Refresh()
        total_events_lbl.Text = ""
        Dim add_t As String = " "
        view_graph.Visible = False
        If Plot_Process IsNot Nothing Then
            If Not Plot_Process.HasExited Then
                Plot_Process.Kill()
            End If
        End If

        processing_type = "GNSS"

        cmdtext.Text = ""

        img_dist.Clear()

        geotg_form.IMU_Button.Tag = "0"
        geotg_form.IMU_Button.Enabled = True


        Chart1.Series(0).Points.Clear()
        DataGridView1.Rows.Clear()

        xyz.Clear()
        coords_geo.Clear()
        coords_geo_original.Clear()

        Dim referal_height As New Double

        referal_height = 0
        isdji_missing = False

        new_point_inx.Clear()
        deleted_point_inx.Clear()

        startnumber = 0

        geotg_form.DataGridView2.Rows.Clear()

        geotg_form.IMU_Button.Tag = "0"
        open_folder.Enabled = False


        If Form1.Projection = "WGS" Then
            Custom_CS = False
            is_feet = False

        End If

        geotg_form.geotag_label.Text = "Coordinate System: " & Base_station_frm.coords_label.Text
        geotg_form.geotag_lbl2.Text = "Height Reference: " & dat_name

        Try
            ' These outputs are deleted relative to the current working directory. Errors are
            ' ignored so that a locked file does not stop the run.
            If My.Computer.FileSystem.FileExists("PPK_Out.pos") Then
                Kill("PPK_Out.pos")
            End If
            If My.Computer.FileSystem.FileExists("log.ppk") Then
                Kill("log.ppk")
            End If
            If My.Computer.FileSystem.FileExists("log2.ppk") Then
                Kill("log2.ppk")
            End If

            If My.Computer.FileSystem.FileExists("events.txt") Then
                Kill("events.txt")
            End If

            If My.Computer.FileSystem.FileExists("events2.txt") Then
                Kill("events2.txt")
            End If
        Catch ex As Exception

        End Try
        Application.DoEvents()
        Me.Update()

        If Camera_form.cameratype.SelectedItem.ToString.Contains("DJI") Then
            dj = True
            ShutterDelay.Text = "1"
        Else
            dj = False
            ShutterDelay.Text = "12"
        End If


        ' Both offsets must be nonzero; a typed "0" in either one stops the run with a prompt.
        If Camera_form.RoverHeight.Text = "0" Or Camera_form.groundheight.Text = "0" Then
            MessageBox.Show("Please specify the antenna to camera and camera to the ground height from the settings panel.")

            Exit Sub
        End If

        If AircraftLog.Text <> "" Then
            ' The rover log is copied to log.ppk in the startup folder, overwriting any previous
            ' copy.
            My.Computer.FileSystem.CopyFile(AircraftLog.Text, Application.StartupPath & "\log.ppk", True)
        End If

        Dim coordex_cs(1) As Double
        Dim h_cs(0) As Double
        Dim h_ell As New Double


        h_ell = 0
        ' Dots are swapped for the local decimal separator because the later TryParse and CDbl
        ' calls parse using the current culture.
        If decimal_char <> "." Then 'for comma separated UI
            Base_station_frm.E_cs.Text = Base_station_frm.E_cs.Text.Replace(".", decimal_char)
            Base_station_frm.N_cs.Text = Base_station_frm.N_cs.Text.Replace(".", decimal_char)
            Base_station_frm.H_cs.Text = Base_station_frm.H_cs.Text.Replace(".", decimal_char)
            Base_station_frm.BaseHeight.Text = Base_station_frm.BaseHeight.Text.Replace(".", decimal_char)
            Camera_form.lever_x.Text = Camera_form.lever_x.Text.Replace(".", decimal_char)
            Camera_form.lever_y.Text = Camera_form.lever_y.Text.Replace(".", decimal_char)
            Camera_form.RoverHeight.Text = Camera_form.RoverHeight.Text.Replace(".", decimal_char)


            Base_station_frm.TextBox2.Text = Base_station_frm.TextBox2.Text.Replace(".", decimal_char)
            Base_station_frm.TextBox3.Text = Base_station_frm.TextBox3.Text.Replace(".", decimal_char)
            Base_station_frm.TextBox4.Text = Base_station_frm.TextBox4.Text.Replace(".", decimal_char)
            Base_station_frm.TextBox5.Text = Base_station_frm.TextBox5.Text.Replace(".", decimal_char)
            Base_station_frm.apc_text.Text = Base_station_frm.apc_text.Text.Replace(".", decimal_char)
            h_ell = Double.Parse(h_ell.ToString().Replace(".", decimal_char))

        End If


        ' A value that fails to parse leaves its entry at 0 rather than stopping the run.
        Double.TryParse(Base_station_frm.E_cs.Text, coordex_cs(0))
        Double.TryParse(Base_station_frm.N_cs.Text, coordex_cs(1))

        Double.TryParse(Base_station_frm.H_cs.Text, h_cs(0))

        'coords_to_wgs
        Dim coordex(2) As Double


        ' coords_to_wgs returns longitude, latitude and height in that order. In single-receiver
        ' mode coordex stays {0, 0, 0}.
        If Not Base_station_frm.single_radio.Checked Then
            coordex = coords_to_wgs(coordex_cs(0), coordex_cs(1), h_cs(0))


        End If

        ' A first element of -1 is the out-of-bounds marker from coords_to_wgs; the CS form's
        ' apply button is re-enabled before exiting.
        If coordex(0) = -1 Then
            MessageBox.Show("Please check your base station coordinates. Out of bounds!")
            CS_form.Button7.Text = "APPLY"
            CS_form.Button7.Enabled = True
            Exit Sub

        End If

        Dim lon As Double = coordex(0)
        Dim lat As Double = coordex(1)

        Try
            ' The text is converted to a number for the comparison, so a value typed in mm such as
            ' "1500" triggers the warning. Non-numeric text throws and falls into "Wrong input
            ' parameters!".
            If Camera_form.RoverHeight.Text > 2 Or Camera_form.groundheight.Text > 2 Then
                MessageBox.Show("Please check and correct the vertical antenna offset values from the camera settings at step 4. These values should be eneterd in meters and not mm", "Warning")
                Exit Sub
            End If

            ' The base antenna height is the base height plus the APC offset plus the converted
            ' ellipsoidal height. For example, 1.5 + 0.1 + 100 gives 101.6.
            referal_height = CDbl(Base_station_frm.BaseHeight.Text) + CDbl(Base_station_frm.apc_text.Text) + coordex(2)

            ' The observation file path replaces the last four characters of the log path, so
            ' "flight.ubx" becomes "flight.obs". If that file is missing, the run ends silently.
            If Not My.Computer.FileSystem.FileExists(AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".obs") Then
                Exit Sub
            End If

        Catch
            MessageBox.Show("Wrong input parameters!")
            Exit Sub
        End Try


        If Base_station_frm.single_radio.Checked Then
            base_rinex = ""
        End If


        If My.Computer.FileSystem.FileExists(Me.folder_path & "\nav.nav") Then
            nav_rinex = """" & Me.folder_path & "\nav.nav"" """ & Me.folder_path & "\nav1.nav"""
        End If

        ' Both click branches produce the same shape, the rover .obs followed by nav_rinex, and
        ' differ only in when the .nav/.gnav default is applied.
        If sender IsNot Nothing Then
            con = "def.conf"
            If base_rinex.Contains("*") Then
                nav = """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".obs"" " & nav_rinex
                If nav_rinex = "" Then
                    nav_rinex = """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".nav"" """ & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".gnav"""

                    nav = """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".obs"" " & nav_rinex
                End If

            Else
                If nav_rinex = "" Then
                    nav_rinex = """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".nav"" """ & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".gnav"""
                End If
                nav = """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".obs"" " & nav_rinex
            End If

            ' process.Tag records which path ran: 0 for a click, 1 for a Nothing sender.
            process.Tag = 0
        Else 'fb
            con = "ag.conf"
            nav = """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".obs"" " & nav_rinex
            process.Tag = 1
        End If

        ' When a GPS time window is shown, it limits the solution with rnx2rtkp's -ts and -te
        ' start and end times.
        If time_label_gps.Text <> "" Then

                add_t = " -ts " & t_start.ToString("yyyy/M/d HH:mm:ss") & " -te " & t_end.ToString("yyyy/M/d HH:mm:ss") & " "
        Else
            add_t = " "
        End If

        ' CS to geo
        If Not Custom_CS Then
            ' Manual degree/minute/second entry is used only without a custom coordinate system
            ' and overrides the lat and lon taken from coordex.
            If Base_station_frm.DMS.Checked Then
                Dim lat_min As Double
                Dim lat_sec As Double
                Double.TryParse(Base_station_frm.TextBox2.Text, lat_min)
                Double.TryParse(Base_station_frm.TextBox3.Text, lat_sec)
                Dim lon_sec As Double
                Dim lon_min As Double
                Double.TryParse(Base_station_frm.TextBox4.Text, lon_sec)
                Double.TryParse(Base_station_frm.TextBox5.Text, lon_min)

                Dim lon_deg As Double
                Double.TryParse(Base_station_frm.TextBox6.Text, lon_deg)

                Dim lat_deg As Double
                Double.TryParse(Base_station_frm.TextBox1.Text, lat_deg)

                ' Degrees are combined with minutes and seconds, e.g. 30 min and 36 s gives 0.5 +
                ' 0.01 = 0.51. The sign of the degrees decides whether the fraction is added or
                ' subtracted, as typed, so 0 degrees is east or north and -0 west or south. For
                ' longitude, TextBox5 is used as minutes and TextBox4 as seconds.
                lat = lat_min / 60 + lat_sec / 3600

                lon = lon_min / 60 + lon_sec / 3600
                If Not Base_station_frm.TextBox1.Text.Trim.StartsWith("-") Then
                    lat = lat_deg + lat
                Else
                    lat = lat_deg - lat
                End If
                If Not Base_station_frm.TextBox6.Text.Trim.StartsWith("-") Then
                    lon = lon_deg + lon
                Else
                    lon = lon_deg - lon
                End If

            End If
        End If

        'End cs to geo

        Dim lat_s As String =
            Convert.ToString(lat)
        Dim lon_s As String =
            Convert.ToString(lon)
        Dim alt_s As String =
            Convert.ToString(referal_height)

        ' The solver expects dots, so a comma-locale "45,5" is turned back into "45.5".
        If decimal_char <> "." Then
            lat_s = lat_s.Replace(decimal_char, ".")
            lon_s = lon_s.Replace(decimal_char, ".")
            alt_s = alt_s.Replace(decimal_char, ".")

        End If

        ' The layout is: config, output file, optional time window, rover obs and nav files, base
        ' file, and -l base latitude, longitude and height. For example, "-l 45.5 10.25 101.6".
        solver_args = "-k " & con & " -o PPK_Out.pos" & add_t & nav & " " & base_rinex & " -l " & lat_s & " " & lon_s & " " & alt_s

        If Base_station_frm.single_radio.Checked Then
            ' Single-receiver mode replaces the whole line: -p 0 for single positioning, -f 2
            ' frequencies and -m 15 elevation mask. Navigation files are matched by a wildcard on
            ' the log's base name, and no config file or base position is given.
            solver_args = "-p 0 -f 2 -m 15 -o PPK_Out.pos " & """" & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".obs"" """ & AircraftLog.Text.Substring(0, AircraftLog.Text.Length - 4) & ".*"""
        End If

        'Enable process button
        If AircraftLog.Text <> "" And Base_station_frm.single_radio.Checked Then
            process.Enabled = True
        Else
            process.Enabled = False
        End If

        ppp_ProgressBar.Value = 0
        PictureBox1.Show()
        cmdtext.Visible = True
        ppp_ProgressBar.Visible = True
        ppp_ProgressBar.Value = 0


        Try
            status_lbl.Text = "Processing..."
            process.BackgroundImage = My.Resources.gbtn
            ' rnx2rtkp is started from the bin folder with the assembled arguments; any exception
            ' here shows the firewall/compatibility message.
            runcmd((Application.StartupPath() & "\bin\rnx2rtkp.exe"), solver_args)

        Catch ex As Exception
            MessageBox.Show("Can not access files, please check your firewall or windows compatibility settings and try again.", "Warning!")

        End Try

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)



    End Sub

    ''' <summary>
    ''' Flashes the chart point that matches the clicked row.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        Try
            ' The clicked row is the default, but the first selected row overrides it when any row
            ' is selected.
            Dim f As Integer = DataGridView1.Rows(e.RowIndex).Index
            If DataGridView1.SelectedRows.Count <> 0 Then
                f = DataGridView1.SelectedRows.Item(0).Index
            End If

            Dim def As Color = Chart1.Series(0).Points(f).MarkerColor
            ' Six flashes with a 150 ms sleep each block the UI thread for about 0.9 s.
            ' Chart1.Update forces each repaint because the thread is not free to paint.
            For i As Integer = 0 To 5
                Chart1.Series(0).Points(f).MarkerColor = Color.Blue
                Chart1.Update()
                Thread.Sleep(150)
                Chart1.Series(0).Points(f).MarkerColor = def
                Chart1.Update()
            Next

        Catch ex As Exception


        End Try


    End Sub

End Class
