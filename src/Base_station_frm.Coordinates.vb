' Sets up the base station coordinates on the form, either typed in, loaded from saved settings,
' or read from the RINEX header's POSITION XYZ line and converted from ECEF to longitude, latitude
' and height. A header marked GDA2020 is projected onto an MGA zone, and Form1 is switched to that
' projected system. The handlers share the gda20 field and Form1's Custom_CS, Projection, UTM_zone
' and decimal_char. The header handler hands off to rnx_header_wgs when no custom system is set
' and a RINEX file list exists. The mode radios and the OK button decide whether Form1.process is
' enabled.
Imports System.IO
Imports System.Data.OleDb
Imports System.Math
Imports Newtonsoft.Json
Imports RestSharp
Imports MathNet.Numerics.LinearAlgebra
Imports System.Web.Script.Serialization
Imports DotSpatial.Projections
Imports Hashids
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web
Partial Public Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True when any header line read so far contains "GDA2020". rnx_header_wgs clears it
    ''' first; rnx_hdr_projected keeps it only while Form1.Projection is already "GDA2020".
    ''' </summary>
    Public gda20 As Boolean
    Friend WithEvents getcors_btn As Button
    Friend WithEvents allday_api As TextBox
    Friend WithEvents base_station_cs_change_button As Button

    ''' <summary>
    ''' The x axis is seconds after bt_start. For example, with a base from 10:00:00 to 11:00:00 and
    ''' a flight from 10:15:00 to 10:45:00, series 0 runs from 900 to 2700 at y 1170 and series 1
    ''' from 0 to 3600 at y 1000. The two y values only keep the bars apart.
    ''' </summary>
    Private Sub draw_graph(bt_start As DateTime, bt_end As DateTime)
        Form1.graph_box.Visible = True
        Form1.Chart2.Series(0).Points.Clear()
        Form1.Chart2.Series(1).Points.Clear()
        Dim bs As DateTime = bt_start
        Dim be As DateTime = bt_end
        ' bs equals bt_start, so the base bar always starts at x 0.
        Dim start_bs As Double = (bs - bt_start).TotalSeconds
        Dim end_bs As Double = (be - bt_start).TotalSeconds

        Dim start_dji As Double = (Form1.t_start - bt_start).TotalSeconds
        Dim end_dji As Double = (Form1.t_end - bt_start).TotalSeconds

        Form1.Chart2.Series(0).Points.AddXY(start_dji, 1170)
        Form1.Chart2.Series(0).Points.AddXY(end_dji, 1170)
        Form1.Chart2.Series(1).Points.AddXY(start_bs, 1000)
        Form1.Chart2.Series(1).Points.AddXY(end_bs, 1000)
        Form1.Chart2.Update()
    End Sub

    ''' <summary>
    ''' Entering coordinates, reading the header and loading settings are exclusive options.
    ''' Unchecking the other two here fires their own handlers.
    ''' </summary>
    Private Sub enter_base_coords_chk_CheckedChanged(sender As Object, e As EventArgs) Handles enter_base_coords_chk.CheckedChanged
        If enter_base_coords_chk.Checked = True Then
            rnx_hdr_projected.Checked = False
            load_st_box.Checked = False
        End If
        coord_label_base_station.Visible = enter_base_coords_chk.Checked
        base_station_cs_change_button.Visible = enter_base_coords_chk.Checked
        ' With a custom projected system, only decimal entry is allowed, so both format buttons
        ' are disabled.
        If Form1.Custom_CS = False Then
            dd.Enabled = enter_base_coords_chk.Checked
            DMS.Enabled = enter_base_coords_chk.Checked
            dd.Checked = True
        Else
            dd.Enabled = False
            DMS.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Reads the header of the RINEX file at path rnx and fills N_cs, E_cs and H_cs. An empty path
    ''' clears them. Any exception, such as a missing file or a short POSITION XYZ line, shows the
    ''' warning and leaves the fields unchanged.
    ''' </summary>
    Sub rnx_header_wgs(rnx As String)
        CS_form.datum_text.Text = "Ellipsoid"
        gda20 = False
        Try
            If String.IsNullOrEmpty(rnx) = False Then
                Dim b_reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(rnx)
                Dim b_x, b_y, b_z As Double
                ' Scanning stops at the first POSITION XYZ line. GDA2020 is only detected if it
                ' appears before that line.
                While b_reader.Peek <> -1

                    Dim b_text As String = b_reader.ReadLine()

                    If b_text.Contains("GDA2020") Then
                        gda20 = True
                    End If
                    If b_text.Contains("POSITION XYZ") = True Then
                        ' Runs of spaces are collapsed to one so Split gives one item per value.
                        ' The line's leading padding leaves item 0 empty, so X, Y and Z are items
                        ' 1 to 3.
                        Do While InStr(b_text, "  ") <> 0
                            b_text = Replace(b_text, "  ", " ")
                        Loop
                        Dim b_items As String() = b_text.Split(" ")
                        ' TryParse uses the current culture. The header's "." is swapped for the
                        ' local decimal character, or the parse fails and leaves the value at 0.
                        If Form1.decimal_char <> "." Then
                            b_items(1) = b_items(1).Replace(".", Form1.decimal_char)
                            b_items(2) = b_items(2).Replace(".", Form1.decimal_char)
                            b_items(3) = b_items(3).Replace(".", Form1.decimal_char)
                        End If
                        Double.TryParse(b_items(1), b_x)
                        Double.TryParse(b_items(2), b_y)
                        Double.TryParse(b_items(3), b_z)
                        b_reader.Close() ' Close file.
                        Exit While
                    End If
                End While
                b_reader.Close()
                dd.Checked = True
                Dim base_cs_wgs As ArrayList

                ' from_ecef returns longitude at index 0, latitude at index 1 and height at index
                ' 2. The height is rounded to millimetres.
                base_cs_wgs = Form1.from_ecef(b_x, b_y, b_z)
                base_cs_wgs(2) = Math.Round(base_cs_wgs(2), 3, MidpointRounding.AwayFromZero)
                If gda20 = False Then
                    ' Without a GDA2020 mark, a position inside Australia opens the prompt with
                    ' its latitude and longitude so the user can choose the system.
                    If Form1.is_aus(base_cs_wgs(1), base_cs_wgs(0)) = True Then
                        BaseStationCoordinateSystemPrompt.Latitude = base_cs_wgs(1)
                        BaseStationCoordinateSystemPrompt.Longitude = base_cs_wgs(0)
                        BaseStationCoordinateSystemPrompt.ShowDialog()
                    End If

                End If

                If gda20 = True Then
                    Dim ptCoordinates(2) As Double
                    Dim zcoord(0) As Double
                    ptCoordinates(1) = base_cs_wgs(1)
                    ptCoordinates(0) = base_cs_wgs(0)
                    zcoord(0) = (base_cs_wgs(2).ToString)
                    Dim utm_z As String = Form1.get_utm_zone(ptCoordinates(1), ptCoordinates(0))
                    ' South-hemisphere UTM on GRS80 with zero datum shift, giving the MGA zone
                    ' from get_utm_zone.
                    Dim utm_v As String = "+proj=utm +zone=" + utm_z + " +south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
                    Dim b_projec As Object = Form1.to_projected(utm_v, ptCoordinates, zcoord)
                    ' After projection, index 0 holds easting, index 1 northing and index 2
                    ' height, replacing the geographic values.
                    base_cs_wgs(0) = (b_projec(0))
                    base_cs_wgs(1) = (b_projec(1))
                    base_cs_wgs(2) = (b_projec(2))
                    base_cs_wgs(2) = Math.Round(base_cs_wgs(2), 3, MidpointRounding.AwayFromZero)
                    coords_label.Text = "GDA2020 MGA Zone " + utm_z
                    coord_label_base_station.Text = "(Coordinates are in " + coords_label.Text + ")"
                    CS_form.projected_radio.Checked = True
                    CS_form.selected_global_proiection.Text = (coords_label.Text)
                    ' Form1 now records a custom projected GDA2020 system. Later calls to
                    ' rnx_hdr_projected therefore keep gda20 and use 3 decimals.
                    Form1.Custom_CS = True
                    Form1.Projection = "GDA2020"
                    Form1.UTM_zone = utm_z
                    Label11.Text = "Northing"
                    Label10.Text = "Easting"
                End If
                N_cs.Text = base_cs_wgs(1).ToString()
                E_cs.Text = base_cs_wgs(0).ToString()
                H_cs.Text = base_cs_wgs(2).ToString()
            Else
                N_cs.Text = ""
                E_cs.Text = ""
                H_cs.Text = ""
            End If

        Catch
            MessageBox.Show("Can not read coordinates from Rinex Header.", "Warning!")
        End Try

    End Sub

    Private Sub rnx_hdr_projected_CheckedChanged(sender As Object, e As EventArgs) Handles rnx_hdr_projected.CheckedChanged
        Dim b_x, b_y, b_z As Double


        Dim ptCoordinates(1) As Double

        Dim zcoord(0) As Double
        Form1.geo_cnt = 0

        ' Clears gda20 unless GDA2020 is already the chosen projection, so a flag left from an
        ' earlier file does not carry over.
        gda20 = If(Form1.Projection = "GDA2020", gda20, False)
        Dim b_items As String()


        If rnx_hdr_projected.Checked = True Then
            enter_base_coords_chk.Checked = False
            load_st_box.Checked = False

            ' Eight decimals for degrees, three (millimetres) for projected metres. For example,
            ' 151.2093456789 shows as 151.20934568, and 512345.678912 shows as 512345.679.
            Dim dec_place = 8
            If Form1.Custom_CS = True Then
                dec_place = 3
            End If
            ' Without a custom system, the height datum is forced to the ellipsoid. If a RINEX
            ' file list exists, the work is handed to rnx_header_wgs, which skips update_labels
            ' and the BaseLog check below.
            If Form1.Custom_CS = False Then
                If CS_form.datum_text.Text <> "Ellipsoid" Then
                    CS_form.datum_text.Text = "Ellipsoid"
                    Height_label.Text = "Ellipsoid"
                    Form1.geoid_name = "Ellipsoid"
                    Form1.dat_name = "Ellipsoid"
                End If
                If Form1.base_rinex_files IsNot Nothing Then
                    Dim rnx As String = Replace(Form1.base_rinex, """", "")
                    ' A path ending in "*" stands for several files, so the first listed file is
                    ' read instead.
                    If rnx.EndsWith("*") = True Then
                        If Form1.base_rinex_files.Length > 0 Then
                            rnx = Form1.base_rinex_files(0)
                        End If
                    End If
                    rnx_header_wgs(rnx)
                    Exit Sub
                End If
            End If
            Form1.update_labels()
            Try

                ' Coordinates are only read once a base log is chosen. Otherwise the three fields
                ' are cleared.
                If rnx_hdr_projected.Checked = True And BaseLog.Text <> "" Then

                    enter_base_coords_chk.Checked = False
                    load_st_box.Checked = False

                    ' This path uses base_rinex directly, with quotes stripped. Unlike the branch
                    ' above, it does not handle the "*" form.
                    Dim base_rnx As String = Replace(Form1.base_rinex, """", "")
                    Dim b_reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(base_rnx)
                    While b_reader.Peek <> -1

                        Dim b_text As String = b_reader.ReadLine()
                        If b_text.Contains("GDA2020") Then
                            gda20 = True
                        End If
                        If b_text.Contains("POSITION XYZ") = True Then
                            Do While InStr(b_text, "  ") <> 0
                                b_text = Replace(b_text, "  ", " ")
                            Loop
                            b_items = b_text.Split(" ")

                            If Form1.decimal_char <> "." Then
                                b_items(1) = b_items(1).Replace(".", Form1.decimal_char)
                                b_items(2) = b_items(2).Replace(".", Form1.decimal_char)
                                b_items(3) = b_items(3).Replace(".", Form1.decimal_char)
                            End If

                            Double.TryParse(b_items(1), b_x)
                            Double.TryParse(b_items(2), b_y)
                            Double.TryParse(b_items(3), b_z)
                            b_reader.Close() ' Close file.
                            Exit While
                        End If
                    End While
                    b_reader.Close()
                    dd.Checked = True


                    Dim base_cs_wgs As ArrayList
                    base_cs_wgs = Form1.from_ecef(b_x, b_y, b_z)
                    base_cs_wgs(2) = Math.Round(base_cs_wgs(2), 3, MidpointRounding.AwayFromZero)
                    ' Latitude and longitude keep 8 decimals before projection; dec_place is for
                    ' the values shown.
                    base_cs_wgs(0) = Math.Round(base_cs_wgs(0), 8, MidpointRounding.AwayFromZero)
                    base_cs_wgs(1) = Math.Round(base_cs_wgs(1), 8, MidpointRounding.AwayFromZero)
                    ptCoordinates(0) = base_cs_wgs(0)
                    ptCoordinates(1) = base_cs_wgs(1)
                    zcoord(0) = base_cs_wgs(2)
                    If gda20 = False Then
                        ' An Australian position without a GDA2020 mark opens the system prompt
                        ' before any conversion.
                        If Form1.is_aus(ptCoordinates(1), ptCoordinates(0)) = True Then
                            BaseStationCoordinateSystemPrompt.ShowDialog()
                        End If
                    End If

                    ' For GDA2020 only the plane coordinates are replaced; the height stays the
                    ' ellipsoidal height from the header.
                    If gda20 = True Then

                        Dim utm_z As String = Form1.get_utm_zone(ptCoordinates(1), ptCoordinates(0))
                        Dim utm_v As String = "+proj=utm +zone=" + utm_z + " +south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
                        Dim b_projec As Object = Form1.to_projected(utm_v, ptCoordinates, zcoord)
                        ptCoordinates(0) = (b_projec(0))
                        ptCoordinates(1) = (b_projec(1))
                        coords_label.Text = "GDA2020 MGA Zone " + utm_z
                        coord_label_base_station.Text = "(Coordinates are in " + coords_label.Text + ")"
                        Form1.Custom_CS = True
                        Form1.Projection = "GDA2020"
                        Form1.UTM_zone = utm_z
                        CS_form.projected_radio.Checked = True

                        CS_form.selected_global_proiection.Text = (coords_label.Text)
                    ElseIf Form1.Custom_CS = True Then
                        ' Any other projected system: the program's own conversion from WGS84,
                        ' the height too (geoid, feet), as coords_to_wgs takes it back.
                        ptCoordinates = Form1.coords_to_projected(ptCoordinates(0), ptCoordinates(1), zcoord(0))
                        zcoord(0) = ptCoordinates(2)
                    End If

                    ' A plain WGS projection resets the custom and feet flags after conversion, so
                    ' the values below stay geographic.
                    If Form1.Projection = "WGS" Then
                        Form1.Custom_CS = False
                        Form1.is_feet = False
                    End If

                    ' east holds index 0 (longitude or easting) and goes to E_cs, and north
                    ' holds latitude or northing.
                    Dim east As Double = ptCoordinates(0)
                    Dim north As Double = ptCoordinates(1)
                    Dim alt As Double = zcoord(0)
                    east = Math.Round(east, dec_place, MidpointRounding.AwayFromZero)
                    north = Math.Round(north, dec_place, MidpointRounding.AwayFromZero)
                    alt = Math.Round(alt, 3, MidpointRounding.AwayFromZero)
                    ' Shows the geographic position from the header next to the height as it
                    ' appears in H_cs.
                    calculated_cs.Text = "Long:" + base_cs_wgs(0).ToString + " Lat:" + base_cs_wgs(1).ToString + " H:" + alt.ToString
                    E_cs.Text = east.ToString
                    N_cs.Text = north.ToString
                    H_cs.Text = alt.ToString
                Else
                    E_cs.Text = ""
                    N_cs.Text = ""
                    H_cs.Text = ""
                    N_cs.Text = ""
                    E_cs.Text = ""
                    H_cs.Text = ""
                End If
            Catch
                MessageBox.Show("Can not read coordinates from Rinex Header.", "Warning!")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Checking this unchecks the other two options and fills the fields from Form1's saved
    ''' settings.
    ''' </summary>
    Private Sub load_st_box_CheckedChanged(sender As Object, e As EventArgs) Handles load_st_box.CheckedChanged
        If load_st_box.Checked = True Then
            enter_base_coords_chk.Checked = False
            rnx_hdr_projected.Checked = False
            Form1.load_settings()
        End If
    End Sub
    ''' <summary>
    ''' Converts the entered E, N and H back to WGS84 and shows the result. An E or N of 0, which is
    ''' also what a failed parse yields, is rejected. An empty height is caught by the inner check.
    ''' </summary>
    Private Sub Label15_Click(sender As Object, e As EventArgs) Handles Label15.Click
        Dim b_x, b_y, b_z As Double
        Double.TryParse(E_cs.Text, b_x)
        Double.TryParse(N_cs.Text, b_y)
        Double.TryParse(H_cs.Text, b_z)

        Dim ptCoordinates(1) As Double


        If b_x <> 0 And b_y <> 0 Then
            If E_cs.Text = "" Or N_cs.Text = "" Or H_cs.Text = "" Then
                MessageBox.Show("Invalid base station coordinates.", "Warning")
                Exit Sub
            End If
            ptCoordinates = Form1.coords_to_wgs(b_x, b_y, b_z)
            ' coords_to_wgs signals a failed conversion with -1 at index 0.
            If ptCoordinates(0) = -1 Then
                MessageBox.Show("Please check your base station coordinates and make sure they contain digits only.")
                Exit Sub
            End If
            ' The height is shown to centimetres, so 45.678 becomes 45.68.
            ptCoordinates(2) = Math.Round(ptCoordinates(2), 2, MidpointRounding.AwayFromZero)
            calculated_cs.Text = "Long: " + ptCoordinates(0).ToString + "   Lat: " + ptCoordinates(1).ToString + "   H: " + ptCoordinates(2).ToString + " Ellipsoid"
        Else
            MessageBox.Show("Please check your base station coordinates and make sure they contain digits only.")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The three mode radios share a style: the selected one is orange with light text, and the
    ''' others are transparent with grey text.
    ''' </summary>
    Private Sub rinex_radio_CheckedChanged(sender As Object, e As EventArgs) Handles rinex_radio.CheckedChanged
        base_panel.Enabled = rinex_radio.Checked
        dd.Checked = True
        If rinex_radio.Checked = True Then
            TabControl1.Visible = False
            rinex_radio.BackColor = Color.FromArgb(255, 108, 0)
            single_radio.BackColor = Color.Transparent
            network_radio.BackColor = Color.Transparent
            rinex_radio.ForeColor = Color.WhiteSmoke
            single_radio.ForeColor = Color.Gray
            network_radio.ForeColor = Color.Gray
        Else
            rinex_radio.BackColor = Color.Transparent
            rinex_radio.ForeColor = Color.Gray
        End If
    End Sub

    ''' <summary>
    ''' Single mode needs no base, so the base panel is disabled. Processing only needs the aircraft
    ''' log and a hidden PictureBox1.
    ''' </summary>
    Private Sub single_radio_CheckedChanged(sender As Object, e As EventArgs) Handles single_radio.CheckedChanged
        base_panel.Visible = True
        base_panel.Enabled = Not single_radio.Checked
        TabControl1.Visible = False
        If Form1.AircraftLog.Text <> "" And single_radio.Checked = True And Form1.PictureBox1.Visible = False Then
            Form1.process.Enabled = True
        Else
            Form1.process.Enabled = False
        End If
        ' Outside single mode, a loaded base log decides the button again, overriding the result
        ' of the first test.
        If Form1.AircraftLog.Text <> "" And single_radio.Checked = False Then

            If BaseLog.Text <> "" Then
                Form1.process.Enabled = True
            Else
                Form1.process.Enabled = False
            End If
        End If
        If single_radio.Checked = True Then
            net_box.Visible = False
            single_radio.BackColor = Color.FromArgb(255, 108, 0)
            rinex_radio.BackColor = Color.Transparent
            network_radio.BackColor = Color.Transparent
            single_radio.ForeColor = Color.WhiteSmoke
            network_radio.ForeColor = Color.Gray
            rinex_radio.ForeColor = Color.Gray
        Else
            single_radio.BackColor = Color.Transparent
            single_radio.ForeColor = Color.Gray
        End If
    End Sub

    ''' <summary>
    ''' Decimal entry uses E_cs and N_cs. Any other state shows the six boxes used for the DMS form
    ''' instead.
    ''' </summary>
    Private Sub dd_CheckedChanged(sender As Object, e As EventArgs) Handles dd.CheckedChanged
        If dd.Checked = True Then
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
            TextBox5.Visible = False
            TextBox6.Visible = False
            E_cs.Visible = True
            N_cs.Visible = True

        Else
            TextBox1.Visible = True
            TextBox2.Visible = True
            TextBox3.Visible = True
            TextBox4.Visible = True
            TextBox5.Visible = True
            TextBox6.Visible = True
            E_cs.Visible = False
            N_cs.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Only the six DMS boxes are toggled here. E_cs and N_cs visibility follows dd_CheckedChanged.
    ''' </summary>
    Private Sub DMS_CheckedChanged(sender As Object, e As EventArgs) Handles DMS.CheckedChanged
        If DMS.Checked = True Then
            TextBox1.Visible = True
            TextBox2.Visible = True
            TextBox3.Visible = True
            TextBox4.Visible = True
            TextBox5.Visible = True
            TextBox6.Visible = True
        Else
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
            TextBox5.Visible = False
            TextBox6.Visible = False
        End If
    End Sub

    Private Sub Base_station_frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The first line of api.lst, if the file exists, fills allday_api.
        If My.Computer.FileSystem.FileExists(Application.StartupPath + "\api.lst") Then
            Dim strArrayApi As String() = IO.File.ReadAllLines(Application.StartupPath + "\api.lst")
            allday_api.Text = strArrayApi(0)

        End If
        dd.Checked = True

        CorsGridView.Columns(1).Visible = False
        CorsGridView.Columns(2).Visible = False
        CorsGridView.Columns(3).Visible = False
        ' The get button is enabled only for a drone position with positive latitude and negative
        ' longitude.
        If Form1.djI_lat > 0 And Form1.dji_long < 0 Then
            getcors_btn.Enabled = True
        Else
            getcors_btn.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Later tests override earlier ones. Processing is enabled by decimal or DMS coordinates with
    ''' height and a base log, always disabled while PictureBox1 is visible, and enabled again in
    ''' single mode when it is hidden.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Ok_btn.Click
        If single_radio.Checked = False And E_cs.Text <> "" And N_cs.Text <> "" And H_cs.Text <> "" And BaseLog.Text <> "" Then
            Form1.process.Enabled = True
        Else
            Form1.process.Enabled = False
            Form1.base_btn.BackgroundImage = My.Resources.btn

        End If
        If single_radio.Checked = False And TextBox1.Text <> "" And TextBox6.Text <> "" And H_cs.Text <> "" And BaseLog.Text <> "" Then
            Form1.process.Enabled = True
        End If
        If Form1.PictureBox1.Visible = True Then
            Form1.process.Enabled = False
            Form1.base_btn.BackgroundImage = My.Resources.btn
        End If

        If single_radio.Checked = True And Form1.PictureBox1.Visible = False Then
            Form1.process.Enabled = True
        End If
        Me.Close()
    End Sub


    ''' <summary>
    ''' Both buttons set Form1.base_cs before opening CS_form modally, so the flag is set while the
    ''' dialog is used.
    ''' </summary>
    Private Sub set_prjs_btn_Click(sender As Object, e As EventArgs) Handles set_prjs_btn.Click, base_station_cs_change_button.Click
        Form1.base_cs = True

        CS_form.ShowDialog()
    End Sub

    Private Sub base_info_Click(sender As Object, e As EventArgs) Handles base_info.Click
        MessageBox.Show("The rinex file should include minimum one second interval L1/L2 GPS/Glonass data. Optionally VRS or CORS rinex files can be automatically downloaded from the nearest station to your project area. For multiple rinex files copy them to a seperate folder without any other rinex files then hold the CTRL key to select multiple files.", "Info")
    End Sub

    ''' <summary>
    ''' Network mode shows the download tabs and resets Form1 to WGS84 geographic coordinates with
    ''' ellipsoid heights, in decimal degrees, before refreshing the labels.
    ''' </summary>
    Private Sub network_radio_CheckedChanged(sender As Object, e As EventArgs) Handles network_radio.CheckedChanged
        If network_radio.Checked = True Then
            TabControl1.Visible = True
            network_radio.BackColor = Color.FromArgb(255, 108, 0)
            single_radio.BackColor = Color.Transparent
            rinex_radio.BackColor = Color.Transparent
            network_radio.ForeColor = Color.WhiteSmoke
            single_radio.ForeColor = Color.Gray
            rinex_radio.ForeColor = Color.Gray
            CS_form.wgs84_radio.Checked = True
            CS_form.datum_text.Text = "Ellipsoid"
            Form1.geoid_name = "Ellipsoid"
            Form1.Projection = "WGS"
            dd.Checked = True
            Form1.update_labels()
        Else
            network_radio.BackColor = Color.Transparent
            network_radio.ForeColor = Color.Gray
        End If
    End Sub

End Class
