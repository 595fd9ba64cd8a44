' Prepares the main window when it first loads. It stamps the version into the title and decides
' between licensed and trial operation from files and a registry key. When those checks fail, it
' stops start-up through dialogs, an exit or an immediate end of the process. It then styles the
' two charts and the grid, deletes work files from the working directory, and fills the geoid,
' projection, local coordinate system, camera and country lists on the helper forms. Custom
' transverse Mercator definitions are read from Local_CS\custom.xml into name/proj4 pairs in
' custom_xml, and saved network credentials are restored. Many steps sit in Try blocks with an
' empty Catch, so a failure ends only that block and loading carries on with the next.
Imports PhotoPPK.PPK, System.Data.SqlClient, System.Math, System.Text, System.Data, System.IO, MathNet.Numerics, DotSpatial.Projections, MathNet.Numerics.LinearAlgebra, System.Globalization, System.Collections, System.Net, System.IO.Ports, System.Threading, System.Web.HttpUtility, System.Reflection, System.Xml, System.Net.NetworkInformation, System.ComponentModel, System.Security.AccessControl
Imports System.Numerics
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the start-up steps in a fixed order: version, table columns, stored base-station login,
    ''' culture, deactivation checks, licence or trial state, then the UI and list setup. The
    ''' licence and trial checks run ahead of the UI setup and may close the form, exit the
    ''' application or end the process.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The version comes from the executing assembly file's product version. The title gets
            ' major.minor.build, so 3.2.15 shows " - Version 3.2.15", while cversion keeps only
            ' "3.2".
            Dim _versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location)
            Dim _myNewVersion As String = $"{_versionInfo.ProductMajorPart}.{_versionInfo.ProductMinorPart}.{_versionInfo.ProductBuildPart}"
            Me.Text = Text + " - Version " & _myNewVersion
            cversion = String.Format("{0}.{1}", _versionInfo.ProductMajorPart, _versionInfo.ProductMinorPart)
        Catch ex As Exception
            cversion = 9.99
        End Try
        Try
            ' The columns are added with fixed names on every Load. Adding an existing name again
            ' would throw, and the empty Catch below would swallow it together with the mrem.dat
            ' step.
            extractedForwardCameraCoordinates.Columns.Add("ID", GetType(Integer))
            extractedForwardCameraCoordinates.Columns.Add("Latitude", GetType(Double))
            extractedForwardCameraCoordinates.Columns.Add("Longitude", GetType(Double))
            extractedForwardCameraCoordinates.Columns.Add("Ellipsoid Height(m)", GetType(Double))
            extractedForwardCameraCoordinates.Columns.Add("Trigger Interval", GetType(Double))
            extractedForwardCameraCoordinates.Columns.Add("Accuracy(m)", GetType(Double))
            extractedForwardCameraCoordinates.Columns.Add("Local Trigger Time", GetType(String))
            extractedForwardCameraCoordinates.Columns.Add("Standard Deviation", GetType(Double))
            ' Raises the per-host cap on concurrent connections for requests made through
            ' ServicePointManager, which otherwise limits parallel requests to the same server.
            ServicePointManager.DefaultConnectionLimit = 1000
            If My.Computer.FileSystem.FileExists(Application.StartupPath & "\mrem.dat") Then
                Base_station_frm.CheckBox1.Checked = True
                Dim mrem = System.IO.File.ReadAllLines(Application.StartupPath & "\mrem.dat")
                Base_station_frm.cID.Text = mrem(0)
                Base_station_frm.Secret.Text = mrem(1)
            End If
        Catch ex As Exception

        End Try
        ' Forcing en-US makes number formatting and Double.Parse use "." as the decimal mark,
        ' which matches decimal_char set next and the "."-based numbers in the files read below.
        Application.CurrentCulture = New CultureInfo("EN-US")
        decimal_char = "."
        Try
            ' Xp0s.pfx is looked up relative to the current working directory, not
            ' Application.StartupPath. Its presence, like the RLC registry key below, leads to the
            ' deactivation dialog filled from the archived licence, after which the process ends.
            If My.Computer.FileSystem.FileExists("Xp0s.pfx") Then
                Dim licence = GetArchivedLicenceDetails()
                Dim form = New DeactivationForm
                ' The first argument is "RTN" plus a date-based key. When the archived serial has
                ' a non-zero length, "-" and the serial are appended. The activation code is
                ' passed separately.
                form.SetDeactivationDetails("RTN" + Helpers.GenerateDateBasedKey(Date.Now, 520000, 630000) + IIf(licence.Serial.Length, "-" + licence.Serial, ""), licence.ActivationCode)
                form.ShowDialog()
                ' Application.Exit only requests shutdown; the End statement after it ends the
                ' process at once, so no more of Load runs.
                Application.Exit()
                End
            End If
            ' Opening the key as writable under HKEY_CURRENT_USER returns Nothing when the key
            ' does not exist, so only an existing RLC key takes the same deactivation path.
            If My.Computer.Registry.CurrentUser.OpenSubKey("RLC", True) IsNot Nothing Then
                Dim licence = GetArchivedLicenceDetails()
                Dim form = New DeactivationForm
                form.SetDeactivationDetails("RTN" + Helpers.GenerateDateBasedKey(Date.Now, 520000, 630000) + IIf(licence.Serial.Length, "-" + licence.Serial, ""), licence.ActivationCode)
                form.ShowDialog()
                Application.Exit()
                End
            End If

        Catch ex As Exception
        End Try
        ' The trial state depends only on whether k.dat exists beside the executable; its content
        ' is checked further down, and only for licensed copies.
        trial = Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\k.dat")
        partnersDemo = False
        max_days = 7
        ' In trial or demo mode cversion is forced to "9.99" and the title gets a suffix naming
        ' the mode.
        If trial = True Or partnersDemo = True Then
            cversion = "9.99"
            If trial Then
                Me.Text = Text + " Trial "
            Else
                Me.Text = Text + "_DEMO"
            End If
        End If
        ' max_usage caps the launch entries counted in tr.dat below. It and max_images are set
        ' whatever the licence state.
        max_usage = 350
        max_images = 1200

        If Not trial Then
            ' Only the first line of k.dat is read, and the key is the text before its first
            ' comma, so "12345,abc" gives "12345".
            Dim lines = System.IO.File.ReadAllLines(Application.StartupPath & "\k.dat")
            Dim val As BigInteger = 0
            Dim temp As String = lines(0).Split(",")(0)
            ' The second comma field is optional: a line without a comma throws here and the empty
            ' Catch absorbs it.
            Try
                Dim temp1 As String = lines(0).Split(",")(1)
            Catch ex As Exception
            End Try
            Dim is_valid = BigInteger.TryParse(temp, val)
            Dim sm = New SecurityManager
            Dim serial = sm.GetSerial()
            Dim kstate = sm.CheckKey(val.ToString)
            ' When CheckKey rejects the key, Form2 is shown modally and its ac field decides the
            ' outcome; with ac False the main form closes.
            If kstate = False Then

                'license check code
                If True Then 'if check fails ******** CHANGE FROM TRUE TO FALSE TO REMOVE KEY
                    Form2.ShowDialog()
                    If Form2.ac = False Then
                        Me.Close()
                    End If
                End If
            End If
        End If

        Try
            ' Rewrites the "." in the text form of tolerance and cversion to decimal_char and
            ' parses it back, so both hold values that follow the current separator.
            If decimal_char <> "." Then
                Dim stringval As String = tolerance.ToString
                stringval = stringval.Replace(".", decimal_char)
                tolerance = Double.Parse(stringval)

                stringval = cversion.ToString
                stringval = stringval.Replace(".", decimal_char)
                cversion = Double.Parse(stringval)
            End If
        Catch ex As Exception

        End Try
        ' fn1 to fn6 start each session as empty strings.
        fn1 = ""
        fn2 = ""
        fn3 = ""
        fn4 = ""
        fn5 = ""
        fn6 = ""
        ' This Try spans all the remaining setup. An exception anywhere in it, such as Chart2
        ' having fewer than two series or cnts.lst missing, jumps to the message box at the end
        ' and skips every step after the failing one.
        Try
            ' Chart2 is stripped of axis lines, labels, grids and tick marks, so only its two
            ' thick series lines show.
            Chart2.ChartAreas(0).AxisX.LineWidth = 0
            Chart2.ChartAreas(0).AxisY.LineWidth = 0
            Chart2.ChartAreas(0).AxisX.LabelStyle.Enabled = False
            Chart2.ChartAreas(0).AxisY.LabelStyle.Enabled = False
            Chart2.ChartAreas(0).AxisX.MajorGrid.Enabled = False
            Chart2.ChartAreas(0).AxisY.MajorGrid.Enabled = False
            Chart2.ChartAreas(0).AxisX.MinorGrid.Enabled = False
            Chart2.ChartAreas(0).AxisY.MinorGrid.Enabled = False
            Chart2.ChartAreas(0).AxisX.MajorTickMark.Enabled = False
            Chart2.ChartAreas(0).AxisY.MajorTickMark.Enabled = False
            Chart2.Series(0).BorderWidth = 6
            Chart2.Series(1).BorderWidth = 6
            Try
                ' Each launch appends the seconds elapsed since a fixed reference instant to
                ' tr.dat, one number per line. The file therefore grows by one line per start, and
                ' its line count is the launch count.
                Dim refDateTimeBcd = New DateTime(1980, 1, 6, 0, 0, 0)
                Dim rts = Date.Now - refDateTimeBcd
                Dim gtime = rts.TotalSeconds
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\tr.dat", gtime.ToString + Environment.NewLine, True)
                Dim lines = System.IO.File.ReadAllLines(Application.StartupPath & "\tr.dat")
                If trial = True Or partnersDemo = True Then


                    ' With more than max_usage lines, that is from the 351st recorded launch, the
                    ' trial is reported as expired.
                    If lines.Count > max_usage Then

                        MessageBox.Show("Your trial license has expired, please contact us to get a new license.", "Warning")
                        Application.Exit()

                    End If


                    ' Walks the entries from the newest back to the second, comparing each with
                    ' the one before it. An entry more than one day (86400 s) earlier than its
                    ' predecessor means the clock went back. For example, 1,000,000 followed by
                    ' 900,000 gives -100,000, below -86,400, so "Invalid License." is shown; a
                    ' step back of one hour (-3600) passes.
                    For i = lines.Count - 1 To 1 Step -1
                        Dim tt = Double.Parse(lines(i))
                        Dim ls = Double.Parse(lines(i - 1))
                        If tt - ls < -86400 Then
                            MessageBox.Show("Invalid License.", "Warning")
                            Application.Exit()
                        End If
                    Next


                End If

                ' Trial copies get two further checks through TimeChecker: a file date check that
                ' must pass, then a day count compared with max_days.
                If trial Then
                    Dim correctFileDatesAndReadOnly = TimeChecker.EssentialFileDateCheck()
                    If correctFileDatesAndReadOnly = False Then
                        MessageBox.Show("The system time is incorrect or has been tampered with. Please ensure your date and time settings are correct prior to starting the app.", "Warning")
                        Application.Exit()
                        Return
                    Else
                        Try
                            Dim daysExpired = TimeChecker.CheckTimeTamper()
                            ' Reaching max_days (7) opens TrialExpired. OK there resets the count
                            ' to 0, so the title shows the full 7 days; any other result exits.
                            If daysExpired >= max_days Then
                                If TrialExpired.ShowDialog = Windows.Forms.DialogResult.OK Then
                                    daysExpired = 0
                                Else
                                    Application.Exit()
                                    Return
                                End If
                            End If
                            ' daysLeft is clamped at zero and pluralised: 6 days used gives "(1
                            ' day remaining)" and 3 gives "(4 days remaining)".
                            Dim daysLeft = max_days - daysExpired
                            If daysLeft < 0 Then
                                daysLeft = 0
                            End If
                            Me.Text = Text + String.Format("({0} day{1} remaining)", daysLeft, IIf(daysLeft <> 1, "s", ""))
                        Catch ex As Exception
                            ' An exception from CheckTimeTamper offers a trial extension. OK here
                            ' and then OK in ExtendTrial sets this form's DialogResult and closes
                            ' it; a Cancel in either dialog exits the application.
                            If MessageBox.Show("The system time is incorrect or has been tampered with. Please ensure your date and time settings are correct prior to starting the app. If you have corrected the system time and are still seeing this message click OK to request a trial extension to reset the software; otherwise click Cancel", "Warning", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                                If ExtendTrial.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    DialogResult = Windows.Forms.DialogResult.OK
                                    Me.Close()
                                    Return
                                Else
                                    Application.Exit()
                                    Return
                                End If
                            Else
                                Application.Exit()
                                Return
                            End If
                        End Try
                    End If
                Else
                    ' Licensed copies hide the activation prompt.
                    ActivateLabel.Visible = False
                End If
            Catch ex As Exception

            End Try

            blnBaseLoaded = False
            ' These work files are deleted by relative path, that is from the current working
            ' directory, so files from an earlier session are not picked up by this one.
            If My.Computer.FileSystem.FileExists("marks.xml") Then
                Kill("marks.xml")
            End If

            DataGridView1.EnableHeadersVisualStyles = False
            DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.OldLace
            DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(64, 64, 64)
            ' Each column is set to NotSortable through late binding, so header clicks never
            ' reorder rows and row order stays as the code fills it.
            For Each column As Object In DataGridView1.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            ' Mask angle choices run from 5 to 30 in steps of 5; no item is selected here.
            MaskAngle.Items.Add("5")
            MaskAngle.Items.Add("10")
            MaskAngle.Items.Add("15")
            MaskAngle.Items.Add("20")
            MaskAngle.Items.Add("25")
            MaskAngle.Items.Add("30")

            ' User selection combined with zoomable scale views lets the mouse drag a range on
            ' Chart1 to zoom, with auto scroll following the cursor.
            Chart1.ChartAreas(0).CursorX.IsUserSelectionEnabled = True
            Chart1.ChartAreas(0).CursorY.IsUserSelectionEnabled = True

            Chart1.ChartAreas(0).AxisX.ScaleView.Zoomable = True
            Chart1.ChartAreas(0).AxisY.ScaleView.Zoomable = True

            Chart1.ChartAreas(0).CursorX.AutoScroll = True
            Chart1.ChartAreas(0).CursorY.AutoScroll = True


            Chart1.ChartAreas(0).AxisX.LineWidth = 0


            Chart1.ChartAreas(0).AxisY.LineWidth = 0
            Chart1.ChartAreas(0).AxisX.LabelStyle.Enabled = False
            Chart1.ChartAreas(0).AxisY.LabelStyle.Enabled = False
            Chart1.ChartAreas(0).AxisX.MajorGrid.Enabled = False
            Chart1.ChartAreas(0).AxisY.MajorGrid.Enabled = False
            ' Unlike Chart2, Chart1 keeps dotted minor grid lines on both axes as a light
            ' reference mesh.
            Chart1.ChartAreas(0).AxisX.MinorGrid.Enabled = True
            Chart1.ChartAreas(0).AxisY.MinorGrid.Enabled = True
            Chart1.ChartAreas(0).AxisX.MajorTickMark.Enabled = False
            Chart1.ChartAreas(0).AxisY.MajorTickMark.Enabled = False
            Chart1.ChartAreas(0).AxisX.MinorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot
            Chart1.ChartAreas(0).AxisY.MinorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot
            Chart1.ChartAreas(0).AxisX.MinorGrid.LineColor = Color.LightGray
            Chart1.ChartAreas(0).AxisY.MinorGrid.LineColor = Color.LightGray
            Chart1.Series(0).MarkerColor = Color.Red
            Chart1.Series(0).MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
            ' This later assignment overrides the LightGray set above, so the X minor grid is
            ' drawn Gray while the Y minor grid stays LightGray.
            Chart1.ChartAreas(0).AxisX.MinorGrid.LineColor = Color.Gray

            If My.Computer.FileSystem.FileExists("events.txt") Then
                Kill("events.txt")
            End If

            If My.Computer.FileSystem.FileExists("log2.ppk") Then
                Kill("log2.ppk")
            End If
            If My.Computer.FileSystem.FileExists("log.ppk") Then
                Kill("log.ppk")
            End If
            If My.Computer.FileSystem.FileExists("PPK_OUT.pos") Then
                Kill("PPK_OUT.pos")
            End If
            check_update()
            'load datum list
            datum_form.geoid_list.Nodes.Add("No Geoid Model - Use Ellipsoid")
            ' Top-level geoid groups are appended in order and their children are attached through
            ' Nodes(n), so n must equal each group's position. Inserting a group in the middle
            ' would attach later models to the wrong parent. Node 0 is a leaf with no children.
            datum_form.geoid_list.Nodes.Add("Global Geoid Models")
            datum_form.geoid_list.Nodes(1).Nodes.Add("EGM96")
            datum_form.geoid_list.Nodes(1).Nodes.Add("EGM2008")
            datum_form.geoid_list.Nodes.Add("Australian Geoid Models")
            datum_form.geoid_list.Nodes(2).Nodes.Add("AusGeoid09")
            datum_form.geoid_list.Nodes(2).Nodes.Add("AusGeoid98")
            datum_form.geoid_list.Nodes(2).Nodes.Add("AusGeoid2020")
            datum_form.geoid_list.Nodes.Add("Canadian Geoid Models")
            datum_form.geoid_list.Nodes(3).Nodes.Add("HTv2-1997")
            datum_form.geoid_list.Nodes(3).Nodes.Add("HTv2-2002")
            datum_form.geoid_list.Nodes(3).Nodes.Add("HTv2-2010")
            datum_form.geoid_list.Nodes.Add("Japanese Geoid Models")
            datum_form.geoid_list.Nodes(4).Nodes.Add("GSIGEO2011")
            datum_form.geoid_list.Nodes.Add("New Zealand Geoid Models")
            datum_form.geoid_list.Nodes(5).Nodes.Add("NZ2009")
            datum_form.geoid_list.Nodes(5).Nodes.Add("NZ2016")
            datum_form.geoid_list.Nodes(5).Nodes.Add("NZAuk16")

            datum_form.geoid_list.Nodes.Add("North American Geoid Models")
            datum_form.geoid_list.Nodes(6).Nodes.Add("Geoid99")
            datum_form.geoid_list.Nodes(6).Nodes.Add("Geoid03")
            datum_form.geoid_list.Nodes(6).Nodes.Add("Geoid09")
            datum_form.geoid_list.Nodes(6).Nodes.Add("Geoid12a")
            datum_form.geoid_list.Nodes(6).Nodes.Add("Geoid12b")
            datum_form.geoid_list.Nodes(6).Nodes.Add("Geoid18")
            datum_form.geoid_list.Nodes.Add("Norway Geoid Models")
            datum_form.geoid_list.Nodes(7).Nodes.Add("NN2000")
            datum_form.geoid_list.Nodes.Add("Swedish Geoid Models")
            datum_form.geoid_list.Nodes(8).Nodes.Add("RH2000")
            datum_form.geoid_list.Nodes.Add("UK Geoid Models")
            datum_form.geoid_list.Nodes(9).Nodes.Add("OSGM15")

            ' Projection groups follow the same rule: Nodes(0) to Nodes(17) assume each group is
            ' appended just before its children, so every index must match the group's insertion
            ' order.
            Projections_form.projected_list.Nodes.Add("Africa")
            For Each name As String In KnownCoordinateSystems.Projected.Africa.Names
                Projections_form.projected_list.Nodes(0).Nodes.Add(name)
            Next
            Projections_form.projected_list.Nodes.Add("Asia")
            For Each name As String In KnownCoordinateSystems.Projected.Asia.Names
                Projections_form.projected_list.Nodes(1).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("Europe")
            For Each name As String In KnownCoordinateSystems.Projected.Europe.Names
                Projections_form.projected_list.Nodes(2).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("Australia")
            ' Australia first gets 11 generated names, "GDA2020 MGA Zone 48" to "GDA2020 MGA Zone
            ' 58", ahead of the library's Australian grid names.
            For aus_code = 48 To 58
                Projections_form.projected_list.Nodes(3).Nodes.Add("GDA2020 MGA Zone " + aus_code.ToString)
            Next
            For Each name As String In KnownCoordinateSystems.Projected.NationalGridsAustralia.Names
                Projections_form.projected_list.Nodes(3).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("Canada")
            For Each name As String In KnownCoordinateSystems.Projected.NationalGridsCanada.Names
                Projections_form.projected_list.Nodes(4).Nodes.Add(name)
            Next
            Projections_form.projected_list.Nodes.Add("India")
            For Each name As String In KnownCoordinateSystems.Projected.NationalGridsIndia.Names
                Projections_form.projected_list.Nodes(5).Nodes.Add(name)
            Next
            Projections_form.projected_list.Nodes.Add("JGD_2011 Japan")
            ' Japan's 19 zones are generated as JapanZone_1 to JapanZone_19 rather than read from
            ' the library.
            For z As Integer = 1 To 19
                Projections_form.projected_list.Nodes(6).Nodes.Add("JapanZone_" + z.ToString)
            Next

            Projections_form.projected_list.Nodes.Add("National Coordinate Systems Worldwide")
            For Each name As String In KnownCoordinateSystems.Projected.NationalGrids.Names
                Projections_form.projected_list.Nodes(7).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("NewZealand")
            For Each name As String In KnownCoordinateSystems.Projected.NationalGridsNewZealand.Names
                Projections_form.projected_list.Nodes(8).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("Norway")
            For Each name As String In KnownCoordinateSystems.Projected.NationalGridsNorway.Names
                Projections_form.projected_list.Nodes(9).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("Sweden")
            For Each name As String In KnownCoordinateSystems.Projected.NationalGridsSweden.Names
                Projections_form.projected_list.Nodes(10).Nodes.Add(name)
            Next

            Projections_form.projected_list.Nodes.Add("NorthAmerica")
            ' North America merges six library name lists and adds them sorted by the default
            ' string order. A name that appears in more than one list is added once per list.
            Dim names = KnownCoordinateSystems.Projected.NorthAmerica.Names.ToList()
            names.AddRange(KnownCoordinateSystems.Projected.Wisconsin.Names)
            names.AddRange(KnownCoordinateSystems.Projected.Nad1983IntlFeet.Names)
            names.AddRange(KnownCoordinateSystems.Projected.StatePlaneNad1983Feet.Names)
            names.AddRange(KnownCoordinateSystems.Projected.StatePlaneNad1983.Names)
            names.AddRange(KnownCoordinateSystems.Projected.StatePlaneNad1927.Names)
            For Each name As String In names.OrderBy(Function(n) n)
                Projections_form.projected_list.Nodes(11).Nodes.Add(name)
            Next


            Projections_form.projected_list.Nodes.Add("Polar")
            For Each name As String In KnownCoordinateSystems.Projected.Polar.Names
                Projections_form.projected_list.Nodes(12).Nodes.Add(name)
            Next


            Projections_form.projected_list.Nodes.Add("SouthAmerica")
            For Each name As String In KnownCoordinateSystems.Projected.SouthAmerica.Names
                Projections_form.projected_list.Nodes(13).Nodes.Add(name)
            Next


            Projections_form.projected_list.Nodes.Add("UK_OSTN2/OSTN15")
            ' The UK group holds just two fixed entries.
            Projections_form.projected_list.Nodes(14).Nodes.Add("British Ordnance Survey National Grid 2002")
            Projections_form.projected_list.Nodes(14).Nodes.Add("British Ordnance Survey National Grid 2015")


            Projections_form.projected_list.Nodes.Add("UTM_NAD1983")
            For Each name As String In KnownCoordinateSystems.Projected.UtmNad1983.Names
                Projections_form.projected_list.Nodes(15).Nodes.Add(name)
            Next
            Projections_form.projected_list.Nodes.Add("UTM_WGS1984")
            For Each name As String In KnownCoordinateSystems.Projected.UtmWgs1984.Names
                Projections_form.projected_list.Nodes(16).Nodes.Add(name)
            Next
            Projections_form.projected_list.Nodes.Add("WorldSpheroid")
            For Each name As String In KnownCoordinateSystems.Projected.WorldSpheroid.Names
                Projections_form.projected_list.Nodes(17).Nodes.Add(name)
            Next



            ' local_cslist starts with 26 fixed entries, and custom.xml names are appended after
            ' them, so the first custom entry sits at index 26.
            With CS_form
                .local_cslist.Items.Add("AGD84/AMG Zone50 Higgins")
                .local_cslist.Items.Add("AGD84/AMG Zone51 Higgins")
                .local_cslist.Items.Add("AGD84/AMG Zone52 Higgins")
                .local_cslist.Items.Add("AGD84/AMG Zone53 Higgins")
                .local_cslist.Items.Add("AGD84/AMG Zone54 Higgins")
                .local_cslist.Items.Add("AGD84/AMG Zone55 Higgins")
                .local_cslist.Items.Add("AGD84/AMG Zone56 Higgins")

                .local_cslist.Items.Add("BW66 BHP_Zone49 North")
                .local_cslist.Items.Add("BW66 BHP_Zone50 North")
                .local_cslist.Items.Add("BW66 BHP_Zone51 North")
                .local_cslist.Items.Add("BW66 BHP_Zone52 North")
                .local_cslist.Items.Add("BW66 BHP_Zone53 North")
                .local_cslist.Items.Add("BW66 BHP_Zone54 North")
                .local_cslist.Items.Add("BW66 BHP_Zone55 North")
                .local_cslist.Items.Add("BW66 BHP_Zone56 North")
                .local_cslist.Items.Add("BW66 BHP_Zone49 South")
                .local_cslist.Items.Add("BW66 BHP_Zone50 South")
                .local_cslist.Items.Add("BW66 BHP_Zone51 South")
                .local_cslist.Items.Add("BW66 BHP_Zone52 South")
                .local_cslist.Items.Add("BW66 BHP_Zone53 South")
                .local_cslist.Items.Add("BW66 BHP_Zone54 South")
                .local_cslist.Items.Add("BW66 BHP_Zone55 South")
                .local_cslist.Items.Add("BW66 BHP_Zone56 South")
                .local_cslist.Items.Add("NAD 83 / Barron County Wisconsin (FTUS)Then")
                .local_cslist.Items.Add("Wisconsin County Coordinate System (WCCS Feet)")
                .local_cslist.Items.Add("Belgian Lambert 72")
            End With

            ' Selecting the first camera type here is what lets model_label read SelectedItem near
            ' the end; an empty list would throw at this line.
            Camera_form.cameratype.SelectedIndex = 0
            ' cnts.lst must exist beside the executable. Each line containing "country"
            ' contributes the text between its first and second colon, so "country:Chile:xx" adds
            ' "Chile". A matching line with no colon throws.
            Dim countries = System.IO.File.ReadAllLines(Application.StartupPath & "\cnts.lst")
            For j = 0 To countries.Count - 1
                If countries(j).Contains("country") Then
                    Base_station_frm.Country_lst.Items.Add(countries(j).Split(":")(1))
                End If
            Next
            ' A failure while reading custom.xml or rem.lst silently drops the rest of both. Pairs
            ' already pushed to custom_xml stay there, but names are only listed once the whole
            ' file has been read.
            Try
                Dim scale As String = "1"
                Dim ce As String = ""
                Dim cn As String = ""
                Dim cx As String = ""
                Dim x As String = ""
                Dim lon0 As String
                Dim cmerid As Double
                Dim cmp As Double
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\Local_CS\custom.xml") Then
                    Dim lines = System.IO.File.ReadAllLines(Application.StartupPath & "\Local_CS\custom.xml")
                    ' Each line is tested against every tag below, and values are parsed by
                    ' turning "<" and ">" into commas: "  <Type>TMERC</Type>" becomes "
                    ' ,Type,TMERC,/Type," and field 2 is "TMERC". A value is only read when it
                    ' sits on the same line as its tag.
                    For Each line In lines 'open file

                        If line.Contains("<Type>") Then
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            cx = line.Split(",")(2)
                            ' A non-TMERC type skips only the rest of this line. cx stays set, so
                            ' the block's other lines still parse, but its closing tag adds
                            ' nothing.
                            If cx <> "TMERC" Then

                                Continue For
                            End If


                        End If
                        If line.Contains("<Name>") Then
                            x = line.Replace("<Name>", "")
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            x = line.Split(",")(2)
                        End If
                        If line.Contains("Lon0") Or line.Contains("Central Meridian") Then
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            lon0 = line.Split(",")(2)
                            If decimal_char <> "." Then
                                lon0 = lon0.Replace(".", decimal_char)
                            End If
                            ' Lon0 and Lat0 are packed degrees, minutes and seconds; dividing by
                            ' 10000 splits the degrees from the rest. For example, 1473015.5 gives
                            ' 147.30155; the remainder times 10000 is 3015.5, so minutes are 30,
                            ' seconds 15.5, and the result is 147 + 30/60 + 15.5/3600.
                            cmerid = Double.Parse(lon0)
                            ' The sign is kept aside, so a west longitude such as -915100 decodes
                            ' as -(91 + 51/60).
                            Dim sgn As Double = Math.Sign(cmerid)
                            cmerid = Math.Abs(cmerid)
                            cmerid /= 10000.0
                            Dim r As Double = cmerid - Int(cmerid)
                            ' A zero remainder means whole degrees, so the value is used as is:
                            ' 1470000 gives 147.
                            If r <> 0 Then
                                r *= 10000
                                ' Rounding to two decimals removes floating error from the
                                ' multiply, so 3014.9999999 becomes 3015 before the digits are
                                ' sliced.
                                r = Math.Round(r, 2, MidpointRounding.AwayFromZero)
                                Dim r1 As Double = r - Int(r)
                                ' The whole part is written with four digits: 530 becomes "0530"
                                ' and 9 (no minutes, 9 seconds) "0009", so the two-character slices
                                ' give minutes and seconds.
                                Dim str As String = Int(r).ToString("0000")
                                Dim min_text = str.Substring(0, 2)
                                Dim sec_text = str.Substring(2, 2)
                                Dim minutes As Double = Double.Parse(min_text)
                                Dim seconds As Double = Double.Parse(sec_text)
                                seconds += r1
                                cmerid = Int(cmerid) + min_text / 60 + seconds / 3600.0
                            End If
                            cmerid *= sgn
                        End If

                        ' Scale stays as text and goes into +k unchanged. It resets to "1" after
                        ' each TMERC block, so a block without Scale gets a factor of 1.
                        If line.Contains("Scale") Then
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            scale = line.Split(",")(2)
                            If decimal_char <> "." Then
                                scale = scale.Replace(".", decimal_char)
                            End If
                        End If
                        If line.Contains("Lat0") Then
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            line = line.Split(",")(2)
                            If decimal_char <> "." Then
                                line = line.Replace(".", decimal_char)
                            End If
                            ' Lat0 goes through the same packed degree decoding as Lon0 and is
                            ' kept in cmp.
                            cmp = Double.Parse(line)
                            Dim sgn As Double = Math.Sign(cmp)
                            cmp = Math.Abs(cmp)
                            cmp /= 10000.0
                            Dim r As Double = cmp - Int(cmp)
                            If r <> 0 Then
                                r *= 10000
                                r = Math.Round(r, 2, MidpointRounding.AwayFromZero)
                                Dim r1 As Double = r - Int(r)
                                Dim str As String = Int(r).ToString("0000")
                                Dim min_text = str.Substring(0, 2)
                                Dim sec_text = str.Substring(2, 2)
                                Dim minutes As Double = Double.Parse(min_text)
                                Dim seconds As Double = Double.Parse(sec_text)
                                seconds += r1
                                cmp = Int(cmp) + min_text / 60 + seconds / 3600.0
                            End If
                            cmp *= sgn
                        End If
                        ' East0 and North0 are kept as text and become +x_0 and +y_0. Unlike
                        ' scale, they and both origins are not reset between blocks, so a block
                        ' missing one inherits the previous block's value.
                        If line.Contains("East0") Then
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            ce = line.Split(",")(2)
                        End If
                        If line.Contains("North0") Then
                            line = line.Replace("<", ",")
                            line = line.Replace("<", ",")
                            line = line.Replace(">", ",")
                            line = line.Replace(">", ",")
                            cn = line.Split(",")(2)
                        End If
                        ' The proj4 string needs "." decimals, so any decimal_char in the decoded
                        ' numbers is turned back into ".". This runs on every line, though only
                        ' the closing tag uses the result.
                        Dim lon_text As String = cmerid.ToString
                        Dim lat_text As String = cmp.ToString

                        If decimal_char <> "." Then
                            lon_text = lon_text.Replace(decimal_char, ".")
                            lat_text = lat_text.Replace(decimal_char, ".")
                        End If
                        ' On the closing tag of a TMERC block, the name and its proj4 definition
                        ' are pushed as a consecutive pair, so custom_xml alternates name and
                        ' definition. The definition is always on the GRS80 ellipsoid with a zero
                        ' datum shift and metre units.
                        If line.Contains("</Projection>") And cx = "TMERC" Then
                            Dim pro As String = "+proj=tmerc +lat_0=" + lat_text + " +lon_0=" + lon_text + " +k=" + scale + " +x_0=" + ce + " +y_0=" + cn + " +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
                            custom_xml.Add(x)
                            custom_xml.Add(pro)
                            scale = "1"
                            cx = ""
                        End If


                    Next
                    ' Stepping by 2 lists only the names, which sit at even indexes; the
                    ' definition for the name at index i is at i + 1.
                    For i = 0 To custom_xml.Count - 1 Step 2
                        CS_form.local_cslist.Items.Add(custom_xml(i))
                    Next
                End If
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\rem.lst") Then
                    Dim lines = System.IO.File.ReadAllLines(Application.StartupPath & "\rem.lst")
                    ' Only the first line of rem.lst is used, as "user,password", the password
                    ' protected for the current user and in Base64.
                    lines = lines(0).Split(",")
                    Base_station_frm.net_usr.Text = lines(0)
                    ' Unprotect with CurrentUser scope only succeeds for the Windows user who
                    ' protected the data. Otherwise it throws, the Catch swallows the exception,
                    ' and only the user name is restored.
                    Base_station_frm.net_pass.Text = System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(lines(1)), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
                End If

            Catch ex As Exception

            End Try

            ' Custom_CS is on whenever the WGS84 option is not checked. Base station entry then
            ' takes northing and easting, so the decimal-degree and DMS inputs are disabled.
            Custom_CS = Not CS_form.wgs84_radio.Checked
            Base_station_frm.dd.Enabled = Not Custom_CS
            Base_station_frm.DMS.Enabled = Not Custom_CS
            If Custom_CS = True Then
                Base_station_frm.Label11.Text = "Northing"
                Base_station_frm.Label10.Text = "Easting"
            Else
                Base_station_frm.Label11.Text = "Latitude"
                Base_station_frm.Label10.Text = "Longitude"
            End If

            model_label.Text = Camera_form.cameratype.SelectedItem.ToString
            ' Registers the grid-shift files in the grids folder beside the executable with
            ' DotSpatial.
            DotSpatial.Projections.GridShift.InitializeExternalGrids(Application.StartupPath & "\grids", True)
            ' Maximising is the last step, so a failure anywhere above leaves the window at its
            ' design size.
            Me.WindowState = FormWindowState.Maximized


        Catch ex As Exception
            ' Unlike the inner blocks, a failure in the main setup is reported with the full
            ' exception text, including the stack trace.
            MessageBox.Show(ex.ToString)

        End Try
        Try
            For Each argument As String In My.Application.CommandLineArgs
            Next
        Catch ex As Exception

        End Try

    End Sub

End Class
