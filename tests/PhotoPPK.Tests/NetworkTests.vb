Imports System.Reflection

''' <summary>
''' The jobs that reach the network against the stand-ins that
''' stubs/netsim.sh starts, and the rules they rest on.
''' </summary>
<Collection("UI")>
Public Class NetworkTests
    Implements IDisposable

    ''' <summary>
    ''' Tests rewrite served files under this root, such as versions.txt, sites.csv and the geoid
    ''' folders, and put the originals back in Finally blocks so that later tests see the service
    ''' unchanged.
    ''' </summary>
    Shared ReadOnly NetRoot As String = If(Environment.GetEnvironmentVariable("NETSIM_ROOT"), "/tmp/photoppk-netsim")
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own temp folder, named
    ''' "net-" plus the first eight hex digits of a new GUID.
    ''' </summary>
    ReadOnly work As String = Path.Combine(Path.GetTempPath(), "net-" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        ' Licence files are cleared before the folder is made, so no test starts with the state a
        ' previous test left behind.
        ClearLicenceFiles()
        Directory.CreateDirectory(work)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Undoes the constructor and removes the api.lst and status.csv that some tests leave in
        ' StartupDir. File.Delete does not throw when those files are absent.
        ClearLicenceFiles()
        ResetForms()
        Directory.Delete(work, True)
        File.Delete(Path.Combine(StartupDir, "api.lst"))
        File.Delete(Path.Combine(StartupDir, "status.csv"))
    End Sub

    <Fact>
    Public Sub The_update_page_offers_a_newer_version_and_nothing_when_current()
        ' The served list is read first and written back in Finally, whatever the asserts do.
        Dim versions = Path.Combine(NetRoot, "dji", "versions.txt"), kept = File.ReadAllText(versions)
        Try
            ' 10.1 comes after 9.99 and must count as newer. A plain text comparison would put
            ' "10.1" below "9.99".
            File.WriteAllText(versions, "WellarelP_ppk(9.99).msi" & vbLf & "WellarelP_ppk(10.1).msi" & vbLf)
            Using closer As New DialogCloser()
                StartForm1(closer)
                Assert.True(closer.Saw("New Version is Available!"))
            End Using
            ' A list that tops out at 9.99 must raise no dialog at all, not only no update notice.
            File.WriteAllText(versions, "WellarelP_ppk(9.98).msi" & vbLf & "WellarelP_ppk(9.99).msi" & vbLf)
            Using closer As New DialogCloser()
                StartForm1(closer)
                ' On failure, the message shows every dialog text that did appear.
                Assert.True(closer.Seen.Count = 0, String.Join(" / ", closer.Seen))
            End Using
        Finally
            File.WriteAllText(versions, kept)
        End Try
    End Sub

    <Fact>
    Public Sub Processing_a_flight_without_PPKRAW_bin_fetches_its_days_navigation_file_as_nav_nav()
        ' Simulate returns the flight's start time, and the flight's files go to work\flight.
        Dim start = Simulate(work, "--events", "3")
        Dim flight = Path.Combine(work, "flight")
        Dim bin = Directory.GetFiles(flight, "*PPKRAW.bin")(0)
        ' Hiding the drone's .bin leaves processing only the day's navigation file to fetch. The
        ' file is moved back before the re-run.
        File.Move(bin, bin & ".kept")
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            main.folder_path = flight
            main.t_start = start
            main.t_end = start.AddMinutes(10)
            main.AircraftLog.Text = Directory.GetFiles(flight, "*PPKRAW.obs")(0)
            ' mrk_file is not public, so it is set through reflection on the Form1 type.
            GetType(Form1).GetField("mrk_file", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, Directory.GetFiles(flight, "*.MRK")(0))
            ' With no camera heights set, processing stops right after its navigation step.
            MyProject.Forms.Camera_form.RoverHeight.Text = "0"
            ' PerformClick only raises Click on an enabled button.
            main.process.Enabled = True
            main.process.PerformClick()
            Assert.True(closer.Saw("Please specify the antenna"))
            ' The re-run for float results, with nav.nav there, stamps the drone's .bin with the first event's time.
            File.Move(bin & ".kept", bin)
            ' The click handler is called directly, with Nothing for both sender and event
            ' arguments, so nothing else runs before it.
            GetType(Form1).GetMethod("Process_Click_1", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {Nothing, Nothing})
            ' The MRK line is split on tabs. Field 1 holds the seconds of the GPS week and field 2
            ' holds the week in brackets.
            Dim first = File.ReadAllLines(Directory.GetFiles(flight, "*.MRK")(0))(0).Split(vbTab(0))
            ' Takes the GPS epoch 1980-01-06, adds seven days per week, then the seconds less 30.
            ' For example, week 2000 at 100030 s gives 1980-01-06 plus 14000 days plus 100000 s.
            Dim stamp = New Date(1980, 1, 6).AddDays(7 * CInt(first(2).Trim("["c, "]"c))).AddSeconds(Double.Parse(first(1), Globalization.CultureInfo.InvariantCulture) - 30)
            ' The stamp must match to within 10 ms either way.
            Assert.InRange((File.GetLastWriteTimeUtc(bin) - stamp).TotalSeconds, -0.01, 0.01)
        End Using
        ' The day's file holds the ephemerides the drone flew with.
        Dim flown = File.ReadAllLines(Directory.GetFiles(flight, "*PPKRAW.nav")(0))
        ' The fifth line of the drone's own navigation file must appear verbatim in the fetched
        ' nav.nav.
        Assert.Contains(flown(4), File.ReadAllText(Path.Combine(flight, "nav.nav")))
    End Sub

    ''' <summary>Runs define_geoid for a geoid that is not bundled, with served as the server's grid folder.</summary>
    Sub DefineGeoid(name As String, closer As DialogCloser)
        ' Geoids is relative to the current directory, which the program also uses for its geoid
        ' store.
        Directory.CreateDirectory("Geoids")
        Dim main = StartForm1(closer)
        ' geoid_name is Shared, so it must be set before define_geoid reads it.
        Form1.geoid_name = name
        main.define_geoid()
    End Sub

    ''' <summary>Removes a fetched geoid, and the folder that Mono names "Geoids\name" literally and cannot delete.</summary>
    Sub RemoveGeoid(name As String)
        If Directory.Exists(Path.Combine("Geoids", name)) Then Directory.Delete(Path.Combine("Geoids", name), True)
        ' The shell removes the folder whose name contains a literal backslash, which
        ' Directory.Delete cannot reach. WaitForExit keeps the next delete from racing it.
        Diagnostics.Process.Start("rm", "-rf ""Geoids\" & name & """").WaitForExit()
        File.Delete(Path.Combine("Geoids", name & ".zip"))
    End Sub

    <Fact>
    Public Sub A_geoid_that_is_not_bundled_is_fetched_and_unpacked()
        ' Any served EGM2008 folder is moved aside so that only the grid written here is offered.
        ' Finally moves it back.
        Dim served = Path.Combine(NetRoot, "geoids", "EGM2008"), hidden = served & ".away", inv = Globalization.CultureInfo.InvariantCulture
        If Directory.Exists(served) Then Directory.Move(served, hidden)
        ' A quarter-degree grid around 153 E 27.5 S in the program's layout, 40 m + 0.1 m a column + 0.01 m a row.
        Directory.CreateDirectory(served)
        ' Five columns by five rows. Longitude is 152.5 + c/4, latitude is -27 - r/4, and height
        ' is 40 + c/10 + r/100. The node at c=2, r=2 lies at 153, -27.5 and holds 40 + 0.2 + 0.02
        ' = 40.22. Invariant culture keeps the decimal points.
        File.WriteAllLines(Path.Combine(served, "EGM2008_1.dat"), From c In Enumerable.Range(0, 5) From r In Enumerable.Range(0, 5)
                                                                   Select String.Join(",", {152.5 + c / 4, -27 - r / 4, 40 + c / 10 + r / 100}.Select(Function(v) v.ToString(inv))))
        Try
            Using closer As New DialogCloser(MyProject.Forms.GeoidDownloader)
                RemoveGeoid("EGM2008")
                DefineGeoid("EGM2008", closer)
                ' The name is kept only when the download succeeds. The fallback test below
                ' expects "Ellipsoid" instead.
                Assert.Equal("EGM2008", Form1.geoid_name)
            End Using
            For Each grid In Directory.GetFiles(served)
                ' Each served file must arrive byte for byte under Geoids\EGM2008.
                Assert.Equal(File.ReadAllBytes(grid), File.ReadAllBytes(Path.Combine("Geoids", "EGM2008", Path.GetFileName(grid))))
            Next
            ' The base dialog's check line turns a height on the grid's node at 153 E 27.5 S (40.22 m) into an ellipsoidal one.
            Form1.Projection = "WGS"
            Dim b = MyProject.Forms.Base_station_frm
            Using closer As New DialogCloser(b), check As New InDialog(b, Sub()
                                                                           b.E_cs.Text = "153" : b.N_cs.Text = "-27.5" : b.H_cs.Text = "10"
                                                                           ' OnClick is protected on Control, so the label's
                                                                           ' click is raised through reflection while the
                                                                           ' dialog is open.
                                                                           GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b.Label15, {EventArgs.Empty})
                                                                       End Sub)
                MyProject.Forms.Form1.base_btn.Enabled = True
                MyProject.Forms.Form1.base_btn.PerformClick()
            End Using
            ' 10 m entered plus the 40.22 m geoid height at that node gives 50.22.
            Assert.Equal("Long: 153   Lat: -27.5   H: 50.22 Ellipsoid", b.calculated_cs.Text)
        Finally
            Directory.Delete(served, True)
            If Directory.Exists(hidden) Then Directory.Move(hidden, served)
            RemoveGeoid("EGM2008")
        End Try
    End Sub

    <Fact>
    Public Sub A_geoid_the_server_does_not_have_falls_back_to_ellipsoid_heights()
        ' With Geoid99 moved aside and nothing written in its place, the server has no such grid.
        Dim served = Path.Combine(NetRoot, "geoids", "Geoid99"), hidden = served & ".away"
        If Directory.Exists(served) Then Directory.Move(served, hidden)
        Try
            Using closer As New DialogCloser(MyProject.Forms.GeoidDownloader)
                DefineGeoid("Geoid99", closer)
                Assert.True(closer.Saw("could not be downloaded"))
                ' Both the Shared name and the datum text on CS_form must show the fallback.
                Assert.Equal("Ellipsoid", Form1.geoid_name)
                Assert.Equal("Ellipsoid", MyProject.Forms.CS_form.datum_text.Text)
            End Using
        Finally
            If Directory.Exists(hidden) Then Directory.Move(hidden, served)
            RemoveGeoid("Geoid99")
        End Try
    End Sub

    ''' <summary>
    ''' A flight simulated at lat/lon/h that began 5 minutes into the GPS hour three hours ago, and
    ''' Form1 as importing its log and MRK leaves it: folder, times, position; corrections go to work\base_*.
    ''' </summary>
    Function PastFlight(lat As Double, lon As Double, h As Double) As Form1
        ' Three hours back puts the data past the one-hour wait the CORS test checks. The start is
        ' set five minutes into that hour.
        Dim hour = Date.UtcNow.AddHours(-3)
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Dim start = Simulate(work, "--start", New Date(hour.Year, hour.Month, hour.Day, hour.Hour, 5, 0).ToString("yyyy-MM-ddTHH:mm:ss", inv),
                             "--lat", lat.ToString(inv), "--lon", lon.ToString(inv), "--h", h.ToString(inv), "--events", "3")
        Dim main = MyProject.Forms.Form1
        main.folder_path = Path.Combine(work, "flight")
        main.cors_dir = Path.Combine(work, "base")
        main.AircraftLog.Text = Directory.GetFiles(main.folder_path, "*PPKRAW.obs")(0)
        main.t_start = start
        main.t_end = start.AddMinutes(10)
        Form1.djI_lat = lat
        Form1.dji_long = lon
        ' Longitude comes first in rover_cords.
        main.rover_cords = {lon, lat}
        main.rover_ecef = {lat, lon, h + 100}
        Return main
    End Function

    ''' <summary>
    ''' The flight's rover log processed against the base files with rnx2rtkp, given in name order as
    ''' its expansion of the program's wildcard gives them (hourly files out of order come to nothing),
    ''' from the base position the dialog leaves, its height raised by the antenna height and phase
    ''' centre as processing does: over nine tenths of the epochs fixed and, unless the base was moved
    ''' to another datum, every fixed height within 3 cm of the simulated drone (truth.txt).
    ''' </summary>
    Sub AssertSolved(main As Form1, base As String(), dialog As Base_station_frm, Optional heights As Boolean = True)
        Dim pos = Path.Combine(work, "out.pos"), inv = Globalization.CultureInfo.InvariantCulture
        ' The rover is solved against the base's mark height plus antenna height plus phase
        ' centre, e.g. 1839.512 + 0.1 + apc.
        Dim h = CDbl(dialog.H_cs.Text) + CDbl(dialog.BaseHeight.Text) + CDbl(dialog.apc_text.Text)
        ' Arguments are -k config, -o output, the rover log, then the base files sorted by name in
        ' quotes, then -l with latitude, longitude and height.
        Dim args = "-k """ & Path.Combine(StartupDir, "def.conf") & """ -o """ & pos & """ """ & main.AircraftLog.Text & """ " & String.Join(" ", base.OrderBy(Function(b) b).Select(Function(b) """" & b & """")) &
                   " -l " & dialog.N_cs.Text & " " & dialog.E_cs.Text & " " & h.ToString(inv)
        ' Standard error is read to its end before WaitForExit, so a full pipe cannot stall the
        ' process.
        Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("rnx2rtkp", args) With {.UseShellExecute = False, .RedirectStandardError = True})
            p.StandardError.ReadToEnd()
            p.WaitForExit()
        End Using
        ' Skips truth.txt's header line. Fields 0 and 1 form the date-time key and field 4 is the
        ' height.
        Dim truth = File.ReadLines(Path.Combine(work, "truth.txt")).Skip(1).Select(Function(l) l.Split(" "c)).ToDictionary(Function(f) f(0) & " " & f(1), Function(f) Val(f(4)))
        Dim rows = File.ReadAllLines(pos).Where(Function(l) Not l.StartsWith("%")).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).ToArray()
        ' Field 5 is the solution quality, and 1 marks a fixed epoch.
        Dim fixedRows = rows.Where(Function(f) f(5) = "1").ToArray()
        ' Math.Max guards an empty output. 0 of 1 then fails the ratio rather than dividing by
        ' zero.
        Assert.True(fixedRows.Length / Math.Max(1, rows.Length) > 0.9)
        ' Each fixed epoch must exist in truth.txt, or the lookup throws.
        If heights Then Assert.InRange(fixedRows.Max(Function(f) Math.Abs(Val(f(4)) - truth(f(0) & " " & f(1)))), 0, 0.03)
    End Sub

    ''' <summary>Opens the base dialog on its network tabs, as the base button and the network radio do.</summary>
    Function BaseDialog(tab As Integer) As Base_station_frm
        Dim dialog = MyProject.Forms.Base_station_frm
        dialog.Show()
        ' The network radio is checked before the tab is chosen, and DoEvents lets the handlers
        ' fill the tab before the caller reads it. In these tests, tabs 0 to 3 are SmartNet, NOAA,
        ' AllDayRTK and VRS.
        dialog.network_radio.Checked = True
        dialog.TabControl1.SelectedIndex = tab
        Application.DoEvents()
        Return dialog
    End Function

    <Fact>
    Public Sub NOAA_lists_the_nearest_stations_and_sets_the_chosen_ones_data_as_base()
        Using closer As New DialogCloser()
            StartForm1(closer)
            Dim main = PastFlight(38.84, -104.81, 1850)
            Dim dialog = BaseDialog(1)
            ' The nearest station heads the list, and six stations are listed.
            Assert.Equal("COA1", dialog.CorsGridView.Item(0, 0).Value)
            Assert.Equal(6, dialog.CorsGridView.Rows.Count)
            dialog.getcors_btn.PerformClick()
            Assert.True(closer.Saw("Successfully downloaded the correction data"), String.Join(" / ", closer.Seen))
            Assert.Equal({"38.8339", "-104.8214", "1839.512", "0.1"}, {dialog.N_cs.Text, dialog.E_cs.Text, dialog.H_cs.Text, dialog.BaseHeight.Text})
            ' base_rinex holds a quoted wildcard over the downloaded CORS folder.
            Assert.Equal("""" & main.cors_dir & "_CORS_US\CORS\*""", main.base_rinex)
            ' The .gz downloads are skipped, leaving the unpacked files for rnx2rtkp.
            Dim got = Directory.GetFiles(main.cors_dir & "_CORS_US").Where(Function(f) Not f.EndsWith(".gz")).ToArray()
            AssertSolved(main, got, dialog)
            ' A flight over two clock hours of today gets the hour between its first and last too.
            main.t_end = main.t_start.AddMinutes(60)
            main.t_start = main.t_start.AddMinutes(-15)
            ' The check runs only when the shifted start still falls on today's UTC date.
            If main.t_start.Date = Date.UtcNow.Date Then
                BaseDialog(1).getcors_btn.PerformClick()
                Assert.Equal(3, Directory.GetFiles(main.cors_dir & "_CORS_US", "coa1*o.gz").Length)
            End If
        End Using
    End Sub

    <Fact>
    Public Sub CORS_data_are_not_asked_for_within_an_hour_of_the_flights_end()
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            ' Local time 30 minutes ago lies inside the hour in which data are refused.
            main.t_end = Date.Now.AddMinutes(-30)
            Dim dialog = BaseDialog(1)
            ' A row is added by hand because no flight is loaded to list stations.
            dialog.CorsGridView.Rows.Add("COA1", "38.8339", "-104.8214", "1839.512")
            dialog.getcors_btn.Enabled = True
            dialog.getcors_btn.PerformClick()
            Assert.True(closer.Saw("available one hour after the end of flight"))
            ' No folder means the refusal comes before any download starts.
            Assert.False(Directory.Exists(main.cors_dir & "_CORS_US"))
        End Using
    End Sub

    <Fact>
    Public Sub AllDayRTK_lists_sites_by_distance_and_sets_the_chosen_ones_data_as_base()
        Using closer As New DialogCloser()
            StartForm1(closer)
            Dim main = PastFlight(-27.47, 153.03, 40)
            Dim dialog = BaseDialog(2)
            dialog.allday_api.Text = "3f9a1c27d84e6b05a2c7e91f4d68b3a0"
            ' A service with fewer sites than the eleven the list shows lists them all.
            Dim sites = Path.Combine(NetRoot, "alldayrtk", "sites.csv"), kept = File.ReadAllText(sites)
            Try
                ' The six lines kept yield five rows. The full file is restored before the normal
                ' listing.
                File.WriteAllLines(sites, File.ReadAllLines(sites).Take(6))
                dialog.show_allday_lst.PerformClick()
                Assert.Equal(5, dialog.Allday_gridview.Rows.Count)
            Finally
                File.WriteAllText(sites, kept)
            End Try
            dialog.show_allday_lst.PerformClick()
            ' The full listing must raise no dialog.
            Assert.True(closer.Seen.Count = 0, String.Join(" / ", closer.Seen))
            Assert.Equal("QBN1", dialog.Allday_gridview.Item(0, 0).Value)
            Assert.Equal(11, dialog.Allday_gridview.Rows.Count)
            dialog.download_allday.PerformClick()
            Assert.True(closer.Saw("Successfully downloaded the correction data"), String.Join(" / ", closer.Seen))
            ' From the site's list entry, then from its RINEX header.
            Assert.Equal({-27.465, 153.03, 45.217}, {CDbl(dialog.N_cs.Text), CDbl(dialog.E_cs.Text), CDbl(dialog.H_cs.Text)}.Select(Function(v) Math.Round(v, 6)))
            Dim got = Directory.GetFiles(main.cors_dir & "_AlldayRTK")
            ' Matches the RINEX observation suffix for the flight's year, e.g. ".24O" for 2024.
            Assert.Contains(got, Function(f) f.EndsWith("." & main.t_start.ToString("yy") & "O"))
            AssertSolved(main, got.Where(Function(f) Not f.EndsWith(".zip")).ToArray(), dialog)
        End Using
    End Sub

    <Fact>
    Public Sub AllDayRTK_refuses_a_wrong_token()
        Using closer As New DialogCloser()
            StartForm1(closer)
            PastFlight(-27.47, 153.03, 40)
            Dim dialog = BaseDialog(2)
            dialog.allday_api.Text = "not-a-token"
            dialog.show_allday_lst.PerformClick()
            Assert.True(closer.Saw("Invalid API token."))
            Assert.Equal(0, dialog.Allday_gridview.Rows.Count)
            ' A refused token leaves no api.lst behind.
            Assert.False(File.Exists(Path.Combine(StartupDir, "api.lst")))
        End Using
    End Sub

    ''' <summary>Asks SmartNet Australia for the flight's corrections with the given password.</summary>
    Function SmartNet(closer As DialogCloser, password As String) As Base_station_frm
        ' The nearest-station prompt is answered OK so the request goes on without a person.
        closer.Answers("Nearest base station is") = DialogResult.OK
        Dim dialog = BaseDialog(0)
        ' The first country entry containing "Australia" is chosen.
        dialog.Country_lst.SelectedItem = dialog.Country_lst.Items.Cast(Of String).First(Function(c) c.Contains("Australia"))
        dialog.net_usr.Text = "demo"
        dialog.net_pass.Text = password
        ' The phase centre is zero here. AssertSolved adds it to the base height.
        dialog.apc_text.Text = "0"
        dialog.Get_cors_btn.PerformClick()
        Return dialog
    End Function

    <Fact>
    Public Sub SmartNet_finds_the_nearest_station_and_sets_its_data_as_base()
        Using closer As New DialogCloser()
            StartForm1(closer)
            Dim main = PastFlight(-27.47, 153.03, 40)
            ' Remembering is switched on before the request so the sign-in is saved.
            MyProject.Forms.Base_station_frm.remem_chk.Checked = True
            Dim dialog = SmartNet(closer, "smartnet-demo")
            Assert.True(closer.Saw("Nearest base station is BRSB"))
            Assert.True(closer.Saw("Successfully downloaded the correction data"), String.Join(" / ", closer.Seen))
            ' The site's GDA94 coordinates, taken to GDA2020.
            Assert.Equal(-27.478, CDbl(dialog.N_cs.Text), 4)
            Assert.Equal(153.04, CDbl(dialog.E_cs.Text), 4)
            Dim got = Directory.GetFiles(main.cors_dir & "_CORS").Where(Function(f) Not f.EndsWith(".zip")).ToArray()
            Assert.Equal(3, got.Length)
            ' Heights are skipped because the base moved to another datum.
            AssertSolved(main, got, dialog, heights:=False)
            AssertRemembered(closer, "demo", "smartnet-demo")
        End Using
    End Sub

    ''' <summary>The remembered sign-in (rem.lst) keeps the password out of plain sight and is read back at the next start.</summary>
    Sub AssertRemembered(closer As DialogCloser, user As String, password As String)
        Dim saved = Path.Combine(StartupDir, "rem.lst")
        ' The password text must not appear anywhere in rem.lst.
        Assert.DoesNotContain(password, File.ReadAllText(saved))
        ' A fresh start must restore both fields from the file, which is then deleted.
        StartForm1(closer)
        Assert.Equal({user, password}, {MyProject.Forms.Base_station_frm.net_usr.Text, MyProject.Forms.Base_station_frm.net_pass.Text})
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub SmartNet_reports_a_refused_sign_in_and_a_flight_with_no_station_in_range()
        Using closer As New DialogCloser()
            StartForm1(closer)
            PastFlight(-27.47, 153.03, 40)
            Dim dialog = SmartNet(closer, "wrong")
            Assert.True(closer.Saw("an unexpected error occurred"))
            ' The button is enabled again after the refusal, so the next request can be sent.
            Assert.True(dialog.Get_cors_btn.Enabled)
            ' An empty phase centre is rejected before any request.
            dialog.apc_text.Text = ""
            dialog.Get_cors_btn.PerformClick()
            Assert.True(closer.Saw("Invalid phase center"))
            ' The rover moves to 140 E, 20 S, where no station is in range.
            MyProject.Forms.Form1.rover_cords = {140.0, -20.0}
            SmartNet(closer, "smartnet-demo")
            Assert.True(closer.Saw("There is no base station data available for this site"))
            Assert.False(closer.Saw("Successfully downloaded"))
        End Using
    End Sub

    ''' <summary>Sends the flight's VRS request as the given user.</summary>
    Function Vrs(user As String) As Base_station_frm
        Dim dialog = BaseDialog(3)
        dialog.juser_txt.Text = user
        dialog.jpass_txt.Text = "<PASSWORD>"
        dialog.get_vrs_btn.PerformClick()
        Return dialog
    End Function

    <Fact>
    Public Sub VRS_uploads_the_request_and_sets_the_result_as_base()
        Using closer As New DialogCloser()
            StartForm1(closer)
            Dim main = PastFlight(35.68, 139.76, 30)
            ' An earlier request's folder on the server: the new one is made beside it.
            Directory.CreateDirectory(Path.Combine(NetRoot, "ftp", "JENOBA", "USER_demo", "20000101000000"))
            MyProject.Forms.Base_station_frm.j_rembox.Checked = True
            ' None of this flight's: the window keeps responding while the service works (over a minute).
            Dim request = Path.Combine(NetRoot, "ftp", "JENOBA", "USER_demo", main.t_start.ToString("yyyyMMddHHmmss"))
            ' Any request left over for this flight is removed, so the service has to do the full
            ' run.
            If Directory.Exists(request) Then Directory.Delete(request, True)
            Dim ticks = 0
            ' A WinForms Timer ticks only while the message loop runs. Sixty or more ticks show
            ' the window kept pumping through the wait of over a minute.
            Dim beat As New Timer With {.Interval = 1000}
            AddHandler beat.Tick, Sub() ticks += 1
            beat.Start()
            Dim dialog = Vrs("demo")
            beat.Dispose()
            Assert.True(ticks >= 60, ticks.ToString())
            ' base_rinex points, quoted, at the VRS observation file.
            Assert.Equal("""" & main.cors_dir & "_VRS\vrs.18o""", main.base_rinex)
            Assert.Equal("0", dialog.BaseHeight.Text)
            ' The pattern matches the three vrs.18 files.
            Dim got = Directory.GetFiles(main.cors_dir & "_VRS", "vrs.18?")
            Assert.Equal(3, got.Length)
            AssertSolved(main, got, dialog)
            ' The password read back must equal the one the dialog sent.
            AssertRemembered(closer, "demo", dialog.jpass_txt.Text)
        End Using
    End Sub

    <Fact>
    Public Sub VRS_refuses_an_unknown_user()
        Using closer As New DialogCloser()
            StartForm1(closer)
            Dim main = PastFlight(35.68, 139.76, 30)
            Vrs("nobody")
            ' A refused user gets the support contact in the message.
            Assert.True(closer.Saw("ppk@support.example"))
            ' No base is set after the refusal.
            Assert.Null(main.base_rinex)
        End Using
    End Sub
End Class
