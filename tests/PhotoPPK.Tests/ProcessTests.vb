''' <summary>
''' The drone log, the MRK file, processing, editing and the small handlers through the main window,
''' on a flight the simulator makes for each test, then the rules processing rests on.
''' </summary>
<Collection("UI")>
Public Class ProcessTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID, formatted without hyphens, gives every test instance its own folder. Files one
    ''' test rewrites (the MRK, the rover log, the base) therefore never reach another test.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "ppk" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' main and closer are set by Flight. closer stays open until Dispose and is the closer most
    ''' tests check with Seen and Saw.
    ''' </summary>
    Private main As Form1
    Private closer As DialogCloser
    ''' <summary>
    ''' Paths of the simulated rover log and MRK, found by Flight; some tests rewrite these files
    ''' before the later steps.
    ''' </summary>
    Private obs, mrk As String

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The null check covers tests that never call Flight. Projection and geoid_name are Shared
        ' on Form1 and set by MrkAndBase, so they are cleared for the next test.
        closer?.Dispose()
        ResetForms()
        Form1.Projection = Nothing
        Form1.geoid_name = Nothing
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub

    ''' <summary>Runs the simulator, starts the program and imports the drone log (step 1).</summary>
    Private Sub Flight(ParamArray args As String())
        ' The defaults are three minutes and eight events; any extra options follow them in the
        ' argument list.
        Simulate(dir, {"--minutes", "3", "--events", "8"}.Concat(args).ToArray())
        obs = Directory.GetFiles(Path.Combine(dir, "flight"), "*_PPKRAW.obs")(0)
        mrk = Directory.GetFiles(Path.Combine(dir, "flight"), "*_Timestamp.MRK")(0)
        ' This closer lives only while the program starts and handles whatever start-up shows.
        Using start As New DialogCloser()
            main = StartForm1(start)
        End Using
        ' The open-file dialog is answered with the rover log. The standing closer is built around
        ' the answering form and outlives this Using block.
        Using ans As New FileAnswer(main.OpenFileDialog1, obs)
            closer = New DialogCloser(ans.Form)
            main.OpenLog.PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Step 2, SIMB.obs opened in the base dialog (base files, antenna height and phase centre from
    ''' its header), and the marker's coordinates as the base dialog's OK leaves them.
    ''' </summary>
    Private Sub MrkAndBase()
        ' The same OpenFileDialog1 now answers with the MRK path.
        Using ans As New FileAnswer(main.OpenFileDialog1, mrk)
            main.open_mrk.PerformClick()
        End Using
        ' Set by the coordinate system dialog: WGS84 coordinates, ellipsoidal heights.
        Form1.Projection = "WGS"
        Form1.geoid_name = "Ellipsoid"
        Dim b = MyProject.Forms.Base_station_frm
        ' While the base dialog is shown, InDialog clicks OpenBase and FileAnswer supplies
        ' SIMB.obs. Both forms go into closer.Keep before the click, so the standing closer leaves
        ' them open.
        Using ans As New FileAnswer(b.OpenFileDialog2, Path.Combine(dir, "base", "SIMB.obs")), open As New InDialog(b, Sub() b.OpenBase.PerformClick())
            closer.Keep.AddRange({b, ans.Form})
            main.base_btn.PerformClick()
        End Using
        ' These values are typed in after the dialog has closed: -27.4698, 153.0251 and 40 m, the
        ' site the rover header's position is checked against in the import test.
        b.N_cs.Text = "-27.4698"
        b.E_cs.Text = "153.0251"
        b.H_cs.Text = "40"
        ' Enabled directly, rather than through the dialog's flow.
        main.process.Enabled = True
    End Sub

    ''' <summary>Clicks "4. Process GPS Data" and waits for the solver's end (and a re-run's).</summary>
    Private Sub ProcessGps()
        ' While PictureBox1 stays visible, the loop pumps messages so the form's handlers keep
        ' running on this thread. After 120 s it stops waiting without failing, and the assertions
        ' then report the outcome.
        main.process.PerformClick()
        Dim until = Date.Now.AddSeconds(120)
        While main.PictureBox1.Visible AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The solver's last progress lines may still be on their way.
        For i = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>The MRK's events by time: GPS seconds, camera latitude, longitude, height.</summary>
    Private Function Events() As Double()()
        ' Field 2 holds the GPS week in brackets; it is stripped, multiplied by 604800 seconds per
        ' week and added to field 1, the seconds into the week. Week 2449 at 604705 s gives
        ' 1481759905, and week 2450 at 300 s gives 1481760300, so events after a rollover still
        ' sort later. Val reads only the leading number and ignores locale.
        Return File.ReadAllLines(mrk).Select(Function(l) l.Split(vbTab(0))).Select(Function(f) {Val(f(2).Trim("["c, "]"c)) * 604800 + Val(f(1)), Val(f(6)), Val(f(7)), Val(f(8))}).OrderBy(Function(e) e(0)).ToArray()
    End Function

    ''' <summary>
    ''' Returns every cell as a string; an empty cell gives "".
    ''' </summary>
    Private Function Row(i As Integer) As String()
        Return main.DataGridView1.Rows(i).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray()
    End Function

    ''' <summary>Each row against its event's camera position, within the tolerance in metres.</summary>
    Private Sub AssertPositions(ev As Double()(), first As Integer, tolerance As Double)
        ' Degrees become metres at 111320 m per degree of latitude, with longitude scaled by the
        ' cosine of the latitude; at -27.4698 a longitude error of 1e-6 degrees is about 0.099 m.
        ' Heights are compared directly, and rows before first are skipped.
        For i = first To ev.Length - 1
            Dim r = Row(i)
            Assert.InRange((Val(r(1)) - ev(i)(1)) * 111320, -tolerance, tolerance)
            Assert.InRange((Val(r(2)) - ev(i)(2)) * 111320 * Math.Cos(ev(i)(1) * Math.PI / 180), -tolerance, tolerance)
            Assert.InRange(Val(r(3)) - ev(i)(3), -tolerance, tolerance)
        Next
    End Sub

    Private Shared Function Local(gpsSeconds As Double, format As String) As String
        ' Adds the seconds to the GPS epoch, 1980-01-06. The DateTime is Unspecified, which
        ' ToLocalTime treats as UTC, so no leap seconds are applied here and callers subtract 18
        ' themselves.
        Return New DateTime(1980, 1, 6).AddSeconds(gpsSeconds).ToLocalTime().ToString(format)
    End Function

    <Fact>
    Public Sub Import_drone_log_shows_the_log_and_mission_times_and_the_rover_position()
        Flight("--start", "2026-03-04T02:00:00")
        Assert.Equal(obs, main.AircraftLog.Text)
        Assert.Equal(obs, main.ppklog_label.Text)
        Assert.Equal(Path.Combine(dir, "flight"), main.folder_path)
        ' The three-minute flight that starts at 02:00 ends at 02:03.
        Assert.Equal(New DateTime(2026, 3, 4, 2, 0, 0), main.t_start)
        Assert.Equal(New DateTime(2026, 3, 4, 2, 3, 0), main.t_end)
        Dim s = (main.t_start - New DateTime(1980, 1, 6)).TotalSeconds
        ' The label shows the start and the end, 180 s apart, in local time.
        Assert.Equal(Local(s, "yyyy.M.d HH:mm") & " to " & Local(s + 180, "yyyy.M.d HH:mm"), main.time_label_gps.Text)
        ' The progress bar spans the 180 seconds of the flight.
        Assert.Equal(180, main.ppp_ProgressBar.Maximum)
        ' The drone's approximate position in the log's header: 100 m above the base marker.
        Assert.Equal(153.0251, main.rover_cords(0), 5)
        Assert.Equal(-27.4698, main.rover_cords(1), 5)
        Assert.Equal({-27.4698, 153.0251}, main.rover_ecef.Take(2).Select(Function(v) Math.Round(v, 5)))
        Assert.InRange(main.rover_ecef(2), 139.0, 141.0)
        ' After the log alone, neither the base step nor the process step is enabled.
        Assert.False(main.base_btn.Enabled)
        Assert.False(main.process.Enabled)
    End Sub

    <Fact>
    Public Sub Import_MRK_counts_the_events_sorted_by_time_and_enables_the_base_step()
        Flight()
        ' The MRK is reversed, so the grid order can only come from sorting by time.
        File.WriteAllLines(mrk, File.ReadAllLines(mrk).Reverse())
        Using ans As New FileAnswer(main.OpenFileDialog1, mrk)
            main.open_mrk.PerformClick()
        End Using
        Assert.Equal("8", main.events_label.Text)
        ' week0 is the start of the first event's GPS week, floor(t / 604800) × 604800. ts must
        ' hold each event's seconds from week0, in time order, to 6 decimals.
        Dim week0 = Math.Floor(Events()(0)(0) / 604800) * 604800
        Assert.Equal(Events().Select(Function(e) Math.Round(e(0) - week0, 6)), main.ts.Cast(Of Double).Select(Function(t) Math.Round(t, 6)))
        Assert.True(main.base_btn.Enabled)
        Assert.False(main.process.Enabled)
    End Sub

    <Fact>
    Public Sub Process_puts_each_event_at_its_camera_position_coloured_by_quality()
        Flight()
        ' Events out of order in the file keep their own offsets once sorted.
        File.WriteAllLines(mrk, File.ReadAllLines(mrk).Reverse())
        MrkAndBase()
        ProcessGps()
        Dim ev = Events()
        Assert.Equal(8, main.DataGridView1.RowCount)
        Assert.Equal(8, main.Chart1.Series(0).Points.Count)
        AssertPositions(ev, 0, 0.03)
        For i = 0 To 7
            ' Checks columns 0, 5 and 6 of each row: the index, "0.03", and the event time rounded
            ' to 0.01 s, less 18 s, in local time.
            Assert.Equal({CStr(i), "0.03", Local(Math.Round(ev(i)(0), 2) - 18, "yyyy.MM.dd HH:mm:ss")}, Row(i).Where(Function(v, k) k = 0 Or k = 5 Or k = 6))
            Assert.Equal(Color.Green, main.Chart1.Series(0).Points(i).MarkerColor)
        Next
        ' Column 4 of row 1 is the gap to the previous event, rounded to 0.01 s.
        Assert.Equal(CStr(Math.Round(ev(1)(0) - ev(0)(0), 2)), Row(1)(4))
        Assert.Contains("Processing: ", main.cmdtext.Text)
        Assert.Equal("8", main.total_events_lbl.Text)
        Assert.True(main.open_folder.Enabled)
        ' Nothing reached the standing closer during processing.
        Assert.Empty(closer.Seen)
    End Sub

    <Fact>
    Public Sub A_row_click_flashes_its_point_Insert_adds_a_midpoint_and_Undo_restores()
        Flight()
        MrkAndBase()
        ProcessGps()
        Dim grid = main.DataGridView1
        Dim before = Enumerable.Range(0, 8).Select(Function(i) Row(i)).ToList()
        ' ArrayList.Clone makes a shallow copy, so this snapshot stays unchanged while Insert and
        ' Undo change main.coords_geo.
        Dim geo As ArrayList = main.coords_geo.Clone()
        grid.ClearSelection()
        Dim colours As New List(Of Color), watching = True
        ' A second thread samples point 2's marker colour every 10 ms while the click handler runs
        ' on this thread, catching the flash colour that is gone by the time the handler returns.
        Dim watcher As New Threading.Thread(Sub()
                                                While watching
                                                    colours.Add(main.Chart1.Series(0).Points(2).MarkerColor)
                                                    Threading.Thread.Sleep(10)
                                                End While
                                            End Sub)
        watcher.Start()
        ' CellContentClick at column 1, row 2 is raised through the protected OnCellContentClick,
        ' as a user's click would raise it.
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(1, 2)})
        watching = False
        watcher.Join()
        Assert.Contains(Color.Blue, colours)
        Assert.Equal(Color.Green, main.Chart1.Series(0).Points(2).MarkerColor)

        ' With rows 1 and 2 selected, Insert puts their midpoint at index 2, and the old row 2
        ' moves to 3.
        grid.Rows(1).Selected = True
        grid.Rows(2).Selected = True
        main.Insert.PerformClick()
        Assert.Equal(9, grid.RowCount)
        ' Row indexes are renumbered 0 to 8 after the insert.
        Assert.Equal(Enumerable.Range(0, 9).Select(Function(i) CStr(i)), Enumerable.Range(0, 9).Select(Function(i) Row(i)(0)))
        ' The height is rounded to the millimetre (a midpoint of ...5 goes up).
        For c = 1 To 3
            Assert.Equal((Val(before(1)(c)) + Val(before(2)(c))) / 2, Val(Row(2)(c)), 0.0006)
        Next
        ' The old row 2's coordinates now sit in row 3.
        Assert.Equal(before(2).Skip(1).Take(3), Row(3).Skip(1).Take(3))
        Assert.Equal(Color.Yellow, grid.Rows(2).DefaultCellStyle.BackColor)
        ' 9 events × 3 values = 27.
        Assert.Equal(27, main.coords_geo.Count)
        Assert.Equal("9", main.total_events_lbl.Text)

        ' Undo must restore 8 rows, the first four columns as before, coords_geo equal to the
        ' snapshot element by element, and the events label back at 8.
        main.Undo_point.PerformClick()
        Assert.Equal(8, grid.RowCount)
        Assert.Equal(before.Select(Function(r) r.Take(4)), Enumerable.Range(0, 8).Select(Function(i) Row(i).Take(4)))
        Assert.Equal(geo.Cast(Of Object), main.coords_geo.Cast(Of Object))
        Assert.Equal("8", main.events_label.Text)
    End Sub

    <Fact>
    Public Sub Small_handlers_open_their_windows()
        Using start As New DialogCloser()
            main = StartForm1(start)
        End Using
        ' OnClick is protected, so reflection raises Click on labels and picture boxes, which have
        ' no PerformClick.
        Dim click = Sub(c As Control) GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
        Using c As New DialogCloser()
            click(main.Label9)
            click(main.PictureBox6)
            click(main.Label8)
            click(main.ActivateLabel)
            ' Seen entries arrive in click order; the CS_form entry is compared by its prefix
            ' only.
            Assert.Equal({"Help|Help|", "Help|Help|", "CS_form", "Form2|Activation|"}, c.Seen.Select(Function(s) If(s.StartsWith("CS_form"), "CS_form", s)))
        End Using
        ' base_cs is Shared on Form1 and is true after these clicks.
        Assert.True(Form1.base_cs)
        click(main.view_graph)
        ' Child index 0 is the front of the z-order, so view_graph brought Chart1 to the front.
        Assert.Equal(0, main.Controls.GetChildIndex(main.Chart1))
    End Sub

    ''' <summary>More than 20 % float answers offer the re-run, which the optimised settings fix.</summary>
    <Fact>
    Public Sub Many_float_events_offer_a_rerun_that_fixes_them()
        Flight()
        ' Half a cycle on the odd satellites' phases: no integer ambiguities, so float throughout.
        Dim lines = File.ReadAllLines(obs)
        ' Observation lines start after END OF HEADER; only GPS satellite lines whose number
        ' (characters 1–2) is odd are changed.
        For i = Array.FindIndex(lines, Function(l) l.Contains("END OF HEADER")) + 1 To lines.Length - 1
            If lines(i).StartsWith("G") AndAlso Val(lines(i).Substring(1, 2)) Mod 2 = 1 Then
                ' Offsets 19 and 67 start the second and fifth 16-character fields after the
                ' three-character satellite id. Each 14-character value gets 0.5 added and is
                ' written back with three decimals, padded to 14 characters, so the columns stay
                ' aligned.
                For Each a In {19, 67}
                    lines(i) = lines(i).Substring(0, a) & (Val(lines(i).Substring(a, 14)) + 0.5).ToString("0.000").PadLeft(14) & lines(i).Substring(a + 14)
                Next
            End If
        Next
        File.WriteAllLines(obs, lines)
        MrkAndBase()
        ' The standing closer is disposed, so the timer below is the only thing handling dialogs
        ' during processing.
        closer.Dispose()
        Dim prompts As New List(Of String)
        ' Every 50 ms, each visible modal form has its non-public msgbox_text read (Nothing for
        ' forms without that field) and its OK button clicked; First throws if a modal form has no
        ' OK button. The ticks run inside ProcessGps's message pumping.
        Using ok As New Timer With {.Interval = 50}
            AddHandler ok.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                        prompts.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))
                                        f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                    Next
                                End Sub
            ok.Start()
            ProcessGps()
        End Using
        ' Exactly one prompt appears across the run and its re-run.
        Assert.Single(prompts)
        Assert.StartsWith("There are few float solution", prompts(0))
        ' After the re-run the log box shows obs_rtcm.obs, and every event has "0.03" with
        ' positions within 3 cm.
        Assert.EndsWith("obs_rtcm.obs", main.AircraftLog.Text)
        Assert.Equal(8, main.DataGridView1.RowCount)
        Assert.All(Enumerable.Range(0, 8), Sub(i) Assert.Equal("0.03", Row(i)(5)))
        AssertPositions(Events(), 0, 0.03)
    End Sub

    ''' <summary>
    ''' An event before the first solution or after the last gets the MRK's own position (red,
    ''' quality 3); events after a GPS week rollover still follow in order.
    ''' </summary>
    <Fact>
    Public Sub An_event_with_no_solution_keeps_its_MRK_position_and_the_week_rollover_keeps_order()
        ' Starting at 23:58:30 on Saturday 19 December, the three-minute flight crosses into
        ' Sunday, where a new GPS week begins.
        Flight("--start", "2026-12-19T23:58:30")
        ' A hand-made MRK line, tab-separated like the simulator's: index 0, 604705 s into week
        ' 2449, zero offsets, and the site's latitude, longitude and 40 m height. late is the same
        ' line at 300 s into week 2450.
        Dim early = "0" & vbTab & "604705.000000" & vbTab & "[2449]" & vbTab & "0,N" & vbTab & "0,E" & vbTab & "0,V" & vbTab & "-27.46980000,Lat" & vbTab & "153.02510000,Lon" & vbTab & "40.000,Ellh" & vbTab & "0.01, 0.01, 0.02" & vbTab & "50,Q"
        Dim late = early.Replace("604705.000000", "300.000000").Replace("[2449]", "[2450]")
        ' early goes first and late goes last, around the flight's own events.
        File.WriteAllLines(mrk, {early}.Concat(File.ReadAllLines(mrk)).Concat({late}))
        MrkAndBase()
        ProcessGps()
        Dim ev = Events()
        ' At least one event lies in week 2450.
        Assert.Contains(ev, Function(e) e(0) >= 2450 * 604800)
        Assert.Equal(10, main.DataGridView1.RowCount)
        ' Row 0 keeps the MRK position as written, with "0" in column 4 and quality "3".
        Assert.Equal({"0", "-27.4698", "153.0251", "40", "0", "3", Local(2449 * 604800 + 604705 - 18, "yyyy.MM.dd HH:mm:ss")}, Row(0))
        Assert.Equal(Color.Red, main.Chart1.Series(0).Points(0).MarkerColor)
        ' Row 9 is compared without column 4, its gap to the event before.
        Assert.Equal({"9", "-27.4698", "153.0251", "40", "3", Local(2450 * 604800 + 300 - 18, "yyyy.MM.dd HH:mm:ss")}, Row(9).Where(Function(v, k) k <> 4))
        Assert.Equal(Color.Red, main.Chart1.Series(0).Points(9).MarkerColor)
        ' Checks rows 1 onward. Row 9 holds its own MRK position, so only rows 1 to 8 test the
        ' solved positions.
        AssertPositions(ev, 1, 0.03)
        Assert.All(Enumerable.Range(1, 8), Sub(i) Assert.Equal("0.03", Row(i)(5)))

        ' A base of a later hour leaves no solution at all: the user is told so.
        Simulate(Path.Combine(dir, "late"), "--start", "2026-12-20T06:00:00", "--minutes", "3")
        File.Copy(Path.Combine(dir, "late", "base", "SIMB.obs"), Path.Combine(dir, "base", "SIMB.obs"), True)
        ' closer is told to answer the dialog keyed "re-process" with OK.
        closer.Answers("re-process") = DialogResult.OK
        MrkAndBase()
        ProcessGps()
        Assert.True(closer.Saw("Warning!|The processing results could not be read"))
    End Sub

    <Fact>
    Public Sub Single_point_mode_processes_without_a_base()
        Flight()
        MrkAndBase()
        ' The base dialog's single radio turns on single-point mode, and process stays enabled.
        MyProject.Forms.Base_station_frm.single_radio.Checked = True
        Assert.True(main.process.Enabled)
        ProcessGps()
        Assert.Equal(8, main.DataGridView1.RowCount)
        ' Every row gets quality "5", and positions need only be within 10 m.
        Assert.All(Enumerable.Range(0, 8), Sub(i) Assert.Equal("5", Row(i)(5)))
        AssertPositions(Events(), 0, 10)
        Assert.Contains("Single Solution", main.cmdtext.Text)
        Assert.Empty(closer.Seen)
    End Sub

    <Fact>
    Public Sub The_trial_shows_only_the_first_1200_events()
        ' 1205 events over ten minutes at rate 1.
        Flight("--minutes", "10", "--events", "1205", "--rate", "1")
        MrkAndBase()
        ProcessGps()
        ' All 1205 rows are added, and the trial message is shown.
        Assert.Equal(1205, main.DataGridView1.RowCount)
        Assert.True(closer.Saw("Trial  Version|Only first 1200"))
        ' Row 1199, the 1200th row, is the last visible one.
        Assert.True(main.DataGridView1.Rows(1199).Visible)
        Assert.False(main.DataGridView1.Rows(1200).Visible)
    End Sub
End Class
