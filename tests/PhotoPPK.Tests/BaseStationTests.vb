Imports System.Text.RegularExpressions

''' <summary>A simulated flight (GPS 2024-03-15 10:00 to 10:01) and its base's files, made once.</summary>
Public Class BaseSim
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID in "N" form (32 hex digits, no hyphens) gives each fixture its own temporary
    ''' folder, so parallel or repeated runs never share files; Dispose removes the whole tree.
    ''' </summary>
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ppk-base-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every expected span, flight window and graph value in the tests is derived from this
    ''' instant.
    ''' </summary>
    Public ReadOnly Start As New DateTime(2024, 3, 15, 10, 0, 0)

    Public Sub New()
        ' The simulator assembly is loaded by name and its entry point is invoked in-process. The
        ' single object element wraps the string array as Main's args, asking for one minute at
        ' rate 1 with 3 events. The tests then read what it wrote under Dir's "base" and "flight"
        ' folders.
        Reflection.Assembly.Load("GnssSim").EntryPoint.Invoke(Nothing, {New String() {Dir, "--start", "2024-03-15T10:00:00", "--minutes", "1", "--rate", "1", "--events", "3"}})
    End Sub

    ''' <summary>A base file, copied alone into its own folder when a folder name is given.</summary>
    Public Function Base(name As String, Optional folder As String = Nothing) As String
        ' With no folder the shared original is returned, so callers must not change it. Tests
        ' that edit a file ask for a folder copy instead, which keeps the originals intact for the
        ' other tests in this class, since the fixture is made only once.
        Dim file = Path.Combine(Dir, "base", name)
        If folder Is Nothing Then Return file
        ' CreateDirectory does nothing when the folder exists, and Copy overwrites (True), so
        ' several calls may name the same folder.
        Directory.CreateDirectory(Path.Combine(Dir, folder))
        IO.File.Copy(file, Path.Combine(Dir, folder, name), True)
        Return Path.Combine(Dir, folder, name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also takes every folder copy made by Base.
        Directory.Delete(Dir, True)
    End Sub
End Class

''' <summary>The base station dialog, opened from the main window.</summary>
<Collection("UI")>
Public Class BaseStationTests
    Implements IClassFixture(Of BaseSim), IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so main and the dialog fields start fresh, while
    ''' sim is the one shared fixture.
    ''' </summary>
    Private ReadOnly sim As BaseSim
    Private ReadOnly main As Form1
    Private ReadOnly b As Base_station_frm
    Private Const rinex2 = "SIMB0750.24o"
    ''' <summary>
    ''' Form1.Projection and geoid_name are Shared and are changed by tests, so their values at
    ''' construction are kept here and written back in Dispose.
    ''' </summary>
    Private ReadOnly projection As String = Form1.Projection
    Private ReadOnly geoid As String = Form1.geoid_name

    ''' <summary>The main window after the drone log and the MRK file are in, as their import leaves it.</summary>
    Public Sub New(sim As BaseSim)
        Me.sim = sim
        Using closer As New DialogCloser()
            main = StartForm1(closer)
        End Using
        b = MyProject.Forms.Base_station_frm
        main.t_start = sim.Start
        main.t_end = sim.Start.AddMinutes(1)
        ' Takes the first *PPKRAW.bin the simulation wrote, and throws if there is none. The
        ' flight occupies Start to Start+60 s, inside the base's span of Start−2 min to Start+3
        ' min.
        main.AircraftLog.Text = Directory.GetFiles(Path.Combine(sim.Dir, "flight"), "*PPKRAW.bin")(0)
        main.time_label_gps.Text = main.t_start.ToString()
        ' Mark time 40 s into the one-minute flight.
        Form1.firstMarkTime = sim.Start.AddSeconds(40)
        main.base_btn.Enabled = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Custom_CS is cleared unconditionally because the MGA tests leave it True.
        ResetForms()
        Form1.Projection = projection
        Form1.Custom_CS = False
        Form1.geoid_name = geoid
    End Sub

    ''' <summary>Opens the base dialog from the main window, takes the steps in it and closes it.</summary>
    Private Function InBaseDialog(steps As Action, ParamArray keep As Form()) As DialogCloser
        ' The dialog b is added to the forms the closer keeps open, next to any the caller names.
        Dim closer As New DialogCloser(keep.Concat({b}).ToArray)
        Using st As New InDialog(b, steps)
            main.base_btn.PerformClick()
            ' The closer is disposed before Failure is checked and is still returned, so callers
            ' can read its Seen and Saw afterwards. A failure raised inside the steps is rethrown
            ' as the inner exception, so its own message reaches the test report.
            closer.Dispose()
            If st.Failure IsNot Nothing Then Throw New Exception("step failed", st.Failure)
        End Using
        Return closer
    End Function

    ''' <summary>Opens base files with OpenBase as a user picks them in its file dialog.</summary>
    Private Function OpenBase(ParamArray files As String()) As DialogCloser
        ' Both series are cleared first, so Graph reads only the points this opening adds rather
        ' than those of earlier cases.
        main.Chart2.Series(0).Points.Clear()
        main.Chart2.Series(1).Points.Clear()
        Using answer As New FileAnswer(b.OpenFileDialog2, files)
            Return InBaseDialog(Sub() b.OpenBase.PerformClick(), answer.Form)
        End Using
    End Function

    Private Function Span(first As DateTime, last As DateTime) As String
        ' Times are shown to the minute only. An end at Start+3 min 59 s and one at Start+3 min 0
        ' s fall in the same local minute.
        Return first.ToLocalTime().ToString("yyyy.M.d HH:mm") & " to " & last.ToLocalTime().ToString("yyyy.M.d HH:mm")
    End Function

    ''' <summary>The overlap graph: flight bar and base bar, in seconds from the base start.</summary>
    Private Function Graph() As String
        ' Series and points are handled late-bound as Object, so XValue resolves at run time.
        ' Series 0's points come first, then series 1's. "120 180 0 300" is a flight from 120 s to
        ' 180 s after the base start and a base from 0 s to 300 s.
        Return String.Join(" ", main.Chart2.Series.Cast(Of Object).SelectMany(Function(s) CType(s.Points, IEnumerable).Cast(Of Object)).Select(Function(p) p.XValue.ToString()))
    End Function

    <Fact>
    Public Sub Each_kind_of_base_file_gives_its_path_span_graph_and_antenna()
        Dim baseSpan = Span(sim.Start.AddMinutes(-2), sim.Start.AddMinutes(3))
        Dim flightSpan = Span(main.t_start, main.t_end)
        ' Three files share the "several" folder. Picking two of them is expected to give a folder
        ' wildcard as the base path, with no span label and no graph.
        Dim several = {sim.Base(rinex2, "several"), sim.Base("SIMB.obs", "several"), sim.Base("SIMB0750.24n", "several")}
        Dim alone = sim.Base("SIMB.obs", "alone")
        ' The antenna name is replaced in this lone copy, so the expected antenna is "Unknown"
        ' with phase centre 0. The folder holds no navigation files, so that column is empty.
        File.WriteAllText(alone, File.ReadAllText(alone).Replace("TRM57971.00     NONE", "XYZ123          NONE"))
        ' file picked, base path, navigation files, span label, graph, antenna, phase centre, height
        Dim cases = {
            {sim.Base("SIMB.obs"), """" & sim.Base("SIMB.obs") & """", $"""{sim.Dir}/base/*.24n"" ""{sim.Dir}/base/*.24g""", baseSpan, "120 180 0 300", "TRM57971.00,NONE", "0.0669", "1.5"},
            {alone, """" & alone & """", "", baseSpan, "120 180 0 300", "Unknown", "0", "1.5"},
            {several(0) & "|" & several(1), $"""{sim.Dir}/several\*""", $"""{sim.Dir}/several/*.*n"" ""{sim.Dir}/several/*.*g""", "", "", "TRM57971.00,NONE", "0.0669", "1.5"},
            {sim.Base("SIMB_NOV.ppk"), $"""{sim.Dir}/base/SIMB_NOV.obs""", $"""{sim.Dir}/base/SIMB_NOV.nav""", flightSpan, "120 180 0 300", "Unknown", "0", "0"},
            {sim.Base("SIMB_UBX.UBX"), $"""{sim.Dir}/base/SIMB_UBX.obs""", $"""{sim.Dir}/base/SIMB_UBX.nav""", flightSpan, "120 180 0 300", "Unknown", "0", "0"},
            {sim.Base("SIMB_DJI.DAT"), $"""{sim.Dir}/base/SIMB_DJI.obs""", $"""{sim.Dir}/base/SIMB_DJI.nav""", baseSpan, "120 180 0 300", "Unknown", "0", "0"}}
        For i = 0 To cases.GetLength(0) - 1
            ' row copies i, so the lambda in the assertion captures this iteration's value instead
            ' of the loop variable.
            Dim row = i
            ' Reset before each opening, so the height column shows what the file itself set: 1.5
            ' from a RINEX header and 0 for the converted raw logs.
            b.BaseHeight.Text = "0"
            Dim seen = OpenBase(cases(i, 0).Split("|"c)).Seen
            Dim got = {main.base_rinex, main.nav_rinex, main.base_time_labl.Text, Graph(), b.ant_type.Text, b.apc_text.Text, b.BaseHeight.Text}
            Assert.Equal(Enumerable.Range(1, 7).Select(Function(k) cases(row, k)), got)
            Assert.Equal(main.base_rinex.Replace("""", "").Replace("\*", "/*"), b.BaseLog.Text.Replace("""", "").Replace("\*", "/*"))
            Assert.Equal(cases(i, 4) <> "", main.graph_box.Visible)
            Assert.Empty(seen)
        Next
        ' This is checked after all six rows, so the three single-file openings that follow the
        ' two-file pick are expected to leave this list as that pick set it.
        Assert.Equal(several.Take(2), main.base_rinex_files)
        ' The raw-log conversions leave their .obs output beside the input in the shared base
        ' folder.
        Assert.True(File.Exists(sim.Base("SIMB_UBX.obs")) And File.Exists(sim.Base("SIMB_DJI.obs")))
    End Sub

    <Fact>
    Public Sub Base_coordinates_come_from_the_header_typed_values_or_settings()
        OpenBase(sim.Base("SIMB.obs"))
        Dim prompt = MyProject.Forms.BaseStationCoordinateSystemPrompt
        ' The coordinate-system prompt is answered No, so the header position is shown as plain
        ' longitude, latitude and height.
        Using answer As New InDialog(prompt, Sub() prompt.no_btn.PerformClick())
            InBaseDialog(Sub() b.rnx_hdr_projected.Checked = True, prompt)
        End Using
        Assert.Equal({"153.0251", "-27.4698", "40"}, {b.E_cs.Text, b.N_cs.Text, b.H_cs.Text})
        Assert.Equal("Long:153.0251 Lat:-27.4698 H:40", b.calculated_cs.Text)
        ' Setting WGS and the ellipsoid makes the typed values appear unprojected, with
        ' "Ellipsoid" as the height label.
        Form1.Projection = "WGS"
        Form1.geoid_name = "Ellipsoid"
        InBaseDialog(Sub()
                         b.enter_base_coords_chk.Checked = True
                         b.E_cs.Text = "153.0252"
                         b.N_cs.Text = "-27.4697"
                         b.H_cs.Text = "41.25"
                         ' A Label has no PerformClick, so ClickOn raises its Click to run the
                         ' dialog's click handling before the dialog closes.
                         ClickOn(b.Label15)
                     End Sub)
        Assert.False(b.rnx_hdr_projected.Checked)
        Assert.Equal("Long: 153.0252   Lat: -27.4697   H: 41.25 Ellipsoid", b.calculated_cs.Text)
        InBaseDialog(Sub()
                         b.DMS.PerformClick()
                         Assert.True({b.TextBox1, b.TextBox2, b.TextBox3, b.TextBox4, b.TextBox5, b.TextBox6}.All(Function(t) t.Visible) And Not b.E_cs.Visible)
                     End Sub)
        InBaseDialog(Sub() b.load_st_box.Checked = True)
        Assert.False(b.enter_base_coords_chk.Checked Or b.rnx_hdr_projected.Checked)
        ' The drone log and MRK steps share the settings' file dialog and set no title.
        Assert.Equal("", main.OpenFileDialog1.Title)
        ' A projected system chosen first ("Coordinate system...", or "Change..." while typing), then the
        ' header: its XYZ (-5046983.4381 2568782.1519 -2924519.9531) as cs2cs (PROJ 9.1) projected it once,
        ' EPSG:4978 to EPSG:7856 (MGA 56, answered GDA2020): 502479.8689 6961528.0930, to EPSG:32756 (UTM 56S,
        ' answered GDA94): 502479.8689 6961528.0929.
        Dim cs = MyProject.Forms.CS_form
        ' There are two routes to a projected system, each with its own prompt answer and expected
        ' northing. The two northings differ by 0.1 mm, matching the transformations described
        ' above.
        For Each c In {New With {.button = b.set_prjs_btn, .name = "GDA2020 MGA Zone 56", .answer = prompt.yes_btn, .north = 6961528.093},
                       New With {.button = b.base_station_cs_change_button, .name = "WGS1984UTMZone56S", .answer = prompt.no_btn, .north = 6961528.0929}}
            ' Both InDialog helpers are live at once: CS_form gets its choice when shown, and the
            ' prompt gets c.answer. Both forms are passed to InBaseDialog so the closer leaves
            ' them open.
            Using choose As New InDialog(cs, Sub()
                                                 cs.projected_radio.Checked = True
                                                 cs.selected_global_proiection.Text = c.name
                                                 cs.Button7.PerformClick()
                                             End Sub), answer As New InDialog(prompt, Sub() c.answer.PerformClick())
                InBaseDialog(Sub()
                                 b.enter_base_coords_chk.Checked = True
                                 c.button.PerformClick()
                                 b.rnx_hdr_projected.Checked = True
                             End Sub, cs, prompt)
            End Using
            Assert.Equal({c.name, "Northing", "40"}, {b.coords_label.Text, b.Label11.Text, b.H_cs.Text})
            ' Assert.Equal with a precision compares both values rounded to 3 decimals.
            Assert.Equal(502479.8689, CDbl(b.E_cs.Text), 3)
            Assert.Equal(c.north, CDbl(b.N_cs.Text), 3)
        Next
    End Sub

    Private Shared Sub ClickOn(c As Control)
        ' OnClick is a protected instance method of Control, so it is bound by reflection with
        ' NonPublic and Instance flags.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Inside_Australia_GDA2020_header_coordinates_become_MGA_zone_56()
        Dim prompt = MyProject.Forms.BaseStationCoordinateSystemPrompt
        ' Several files: the first one's header is read, and the user answers GDA2020.
        OpenBase(sim.Base(rinex2, "gda"), sim.Base("SIMB.obs", "gda"))
        ' Yes is the GDA2020 answer; AssertMga then expects the MGA zone 56 result.
        Using answer As New InDialog(prompt, Sub() prompt.yes_btn.PerformClick())
            InBaseDialog(Sub() b.rnx_hdr_projected.Checked = True, prompt)
        End Using
        AssertMga()
        ' One file whose header says GDA2020 is taken as such, without asking.
        Form1.Projection = "WGS"
        Form1.Custom_CS = False
        b.coord_label_base_station.Text = "(Coordinates are in WGS84)"
        Dim marked = sim.Base("SIMB.obs", "marked")
        ' Only the marker field of the header is changed to GDA2020. The empty Seen afterwards
        ' shows the dialog took it without a prompt or a message box.
        File.WriteAllText(marked, File.ReadAllText(marked).Replace("SIM                 SIM    ", "GDA2020             SIM    "))
        OpenBase(marked)
        Assert.Empty(InBaseDialog(Sub() b.rnx_hdr_projected.Checked = True).Seen)
        AssertMga()
    End Sub

    Private Sub AssertMga()
        ' A tolerance of 2 decimals lets either transformation's result pass.
        Assert.Equal(502479.869, CDbl(b.E_cs.Text), 2)
        Assert.Equal(6961528.093, CDbl(b.N_cs.Text), 2)
        Assert.Equal({"GDA2020 MGA Zone 56", "Northing", "Easting", "40", "GDA2020", "56"}, {b.coords_label.Text, b.Label11.Text, b.Label10.Text, b.H_cs.Text, Form1.Projection, Form1.UTM_zone.ToString})
        Assert.True(Form1.Custom_CS)
    End Sub

    <Fact>
    Public Sub Source_radios_and_OK_enable_processing_with_what_the_source_needs()
        OpenBase(sim.Base("SIMB.obs"))
        ' A header base opened but no OK-able source chosen leaves processing disabled here.
        InBaseDialog(Sub() b.Ok_btn.PerformClick())
        Assert.False(main.process.Enabled)
        InBaseDialog(Sub()
                         b.network_radio.PerformClick()
                         Assert.True(b.TabControl1.Visible)
                         b.single_radio.PerformClick()
                         ' With the single source, neither the network tabs nor the base panel is
                         ' active, and OK alone enables processing without changing Projection
                         ' from WGS.
                         Assert.False(b.TabControl1.Visible Or b.base_panel.Enabled)
                         b.Ok_btn.PerformClick()
                     End Sub)
        Assert.True(main.process.Enabled)
        Assert.Equal("WGS", Form1.Projection)
        InBaseDialog(Sub()
                         b.rinex_radio.PerformClick()
                         Assert.True(b.base_panel.Enabled)
                         b.E_cs.Text = "153.0251"
                         b.N_cs.Text = "-27.4698"
                         b.H_cs.Text = "40"
                         b.Ok_btn.PerformClick()
                     End Sub)
        Assert.True(main.process.Enabled)
    End Sub

    <Fact>
    Public Sub OK_wants_a_base_log_and_every_coordinate_and_no_processing_under_way()
        ' Returns whether OK left processing enabled. The dialog keeps its boxes between openings,
        ' so each call starts from the values the calls before it left.
        Dim ok = Function(steps As Action) As Boolean
                     InBaseDialog(Sub()
                                      steps()
                                      b.Ok_btn.PerformClick()
                                  End Sub)
                     Return main.process.Enabled
                 End Function
        Dim typed = Sub()
                        b.E_cs.Text = "153.0251"
                        b.N_cs.Text = "-27.4698"
                        b.H_cs.Text = "40"
                    End Sub
        ' Before any base log is opened, typed coordinates are not enough.
        Assert.False(ok(typed))
        OpenBase(sim.Base("SIMB.obs"))
        Assert.True(ok(typed))
        ' Only the height is cleared; the easting and northing typed earlier stay in place.
        Assert.False(ok(Sub() b.H_cs.Text = ""))
        Assert.True(ok(Sub()
                           b.DMS.PerformClick()
                           ' With DMS chosen, an empty E_cs does not block OK, because the DMS
                           ' boxes carry the position.
                           b.E_cs.Text = ""
                           b.TextBox1.Text = "-27"
                           b.TextBox6.Text = "153"
                           b.H_cs.Text = "40"
                       End Sub))
        ' While PictureBox1 is visible, OK refuses even the single source, which needs no base.
        main.PictureBox1.Visible = True
        Assert.False(ok(typed))
        Assert.False(ok(Sub() b.single_radio.PerformClick()))
        main.PictureBox1.Visible = False
        ' Emptying BaseLog alone after a base was opened still lets OK enable processing.
        Assert.True(ok(Sub() b.BaseLog.Text = ""))
    End Sub

    <Fact>
    Public Sub Rinex_tools_write_the_converted_file_beside_the_input()
        Dim crx = sim.Base("SIMB0750.24d", "tools")
        Dim ubx = sim.Base("SIMB_UBX.UBX", "tools")
        Dim seen As New List(Of String)
        ' crx is picked twice: the second pick finds its .24o already written and is expected to
        ' report that instead of converting.
        For Each pick In {New With {.button = b.Button1, .file = crx}, New With {.button = b.ubx2rnx, .file = ubx}, New With {.button = b.Button1, .file = crx}}
            Using answer As New FileAnswer(b.OpenFileDialog1, pick.file)
                seen.AddRange(InBaseDialog(Sub() pick.button.PerformClick(), answer.Form).Seen)
            End Using
        Next
        ' Reference lines are trimmed before comparing, since converted lines may lack the
        ' trailing blanks the simulated file has.
        Assert.Equal(File.ReadAllLines(sim.Base(rinex2)).Select(Function(l) l.TrimEnd()), File.ReadAllLines(Path.ChangeExtension(crx, ".24o")))
        Assert.Contains("END OF HEADER", File.ReadAllText(Path.ChangeExtension(ubx, ".obs")))
        ' Each message is reduced to one of two phrases, so the order of outcomes is compared, not
        ' their full text.
        Assert.Equal({"Successfully converted", "Successfully converted", "already converted"}, seen.Select(Function(s) If(s.Contains("Success"), "Successfully converted", If(s.Contains("already"), "already converted", s))))
    End Sub

    <Fact>
    Public Sub Rinex_2_and_3_epochs_give_the_span_and_a_rounded_second_of_60_becomes_59()
        For Each name In {rinex2, "SIMB.obs"}
            Dim file = sim.Base(name, "clamp")
            Dim lines = IO.File.ReadAllLines(file)
            ' Matches the last epoch line, whether RINEX 3 ("> yyyy") or RINEX 2 (" yy mm dd ").
            Dim last = Array.FindLastIndex(lines, Function(l) Regex.IsMatch(l, "^(> \d{4}| \d\d [ \d]\d [ \d]\d )"))
            ' Only the first " d.0000000" is replaced, keeping the width at ten characters. The
            ' last epoch, at Start+3 min 0 s, becomes 3 min 59.6 s; 59.6 rounds to 60 and is held
            ' at 59. The span therefore ends at Start+239 s, and the base bar ends at 120+239 =
            ' 359 s.
            lines(last) = New Regex(" \d\.0{7}").Replace(lines(last), "59.6000000", 1)
            IO.File.WriteAllLines(file, lines)
            Assert.Empty(OpenBase(file).Seen)
            Assert.Equal(Span(sim.Start.AddMinutes(-2), sim.Start.AddSeconds(239)), main.base_time_labl.Text)
            Assert.Equal("120 180 0 359", Graph())
        Next
    End Sub

    <Fact>
    Public Sub A_base_that_ends_before_the_flight_starts_is_refused()
        For Each name In {"SIMB.obs", "SIMB_DJI.DAT"}
            ' The base ends at Start+180 s, so a flight starting one second later is refused,
            ' while one starting at 180 s exactly is accepted.
            main.t_start = sim.Start.AddSeconds(181)
            Assert.True(OpenBase(sim.Base(name)).Saw("does not cover this mission's start/stop time"))
            Assert.False(main.graph_box.Visible)
            Assert.True(b.Ok_btn.Enabled)
            main.t_start = sim.Start.AddSeconds(180)
            Assert.Empty(OpenBase(sim.Base(name)).Seen)
            Assert.True(main.graph_box.Visible)
        Next
        ' A log with no data in it converts to nothing: it is refused, and OK stays usable.
        For Each name In {"SIMB_DJI.DAT", "SIMB_NOV.ppk", "SIMB_UBX.UBX"}
            Dim empty = sim.Base(name, "empty")
            ' Each zero-byte raw log must be refused, must leave base_rinex empty and processing
            ' disabled, and must keep OK usable.
            File.WriteAllBytes(empty, {})
            Assert.True(OpenBase(empty).Saw("Unable to convert this file"))
            Assert.True(b.Ok_btn.Enabled)
            Assert.Equal("", main.base_rinex)
            Assert.False(main.process.Enabled)
        Next
    End Sub

    ''' <summary>
    ''' The base position processing hands the solver (its "ref pos"): -27° 28' 11.28" is -27.4698, 153°
    ''' 1' 30.36" is 153.0251, and the height adds the header's antenna height and phase centre.
    ''' </summary>
    <Fact>
    Public Sub DMS_minutes_and_seconds_take_the_sign_of_the_degrees()
        ' WGS with the ellipsoid sends the typed position to the solver unprojected and the height
        ' without a geoid shift.
        Form1.Projection = "WGS"
        Form1.geoid_name = "Ellipsoid"
        OpenBase(sim.Base("SIMB.obs"))
        InBaseDialog(Sub()
                         b.DMS.PerformClick()
                         ' Latitude is in boxes 1–3 and longitude in boxes 6, 5, 4. 27 + 28/60 +
                         ' 11.28/3600 = 27.4698, and 153 + 1/60 + 30.36/3600 = 153.0251.
                         b.TextBox1.Text = "-27" : b.TextBox2.Text = "28" : b.TextBox3.Text = "11.28"
                         b.TextBox6.Text = "153" : b.TextBox5.Text = "1" : b.TextBox4.Text = "30.36"
                         b.H_cs.Text = "40"
                         b.Ok_btn.PerformClick()
                     End Sub)
        Dim solution = Path.Combine(StartupDir, "PPK_Out.pos")
        ProcessAndWait()
        Dim refPos = File.ReadLines(solution).First(Function(l) l.StartsWith("% ref pos"))
        ' The height is 40 typed + 1.5 antenna height + 0.0669 phase centre = 41.5669.
        Assert.Equal({-27.4698, 153.0251, 41.5669}, refPos.Split(":"c)(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Math.Round(CDbl(v), 7)))
        ' Zero degrees typed as 0 is east, as -0 is west.
        For Each deg In {"0", "-0"}
            InBaseDialog(Sub()
                             b.DMS.PerformClick()
                             ' Only the degrees box changes; the kept 1' 30.36" gives ±0.0251, so
                             ' the text "-0" alone must carry the sign.
                             b.TextBox6.Text = deg
                             b.Ok_btn.PerformClick()
                         End Sub)
            ProcessAndWait()
            refPos = File.ReadLines(solution).First(Function(l) l.StartsWith("% ref pos"))
            Assert.Equal(If(deg = "0", 0.0251, -0.0251), Math.Round(CDbl(refPos.Split(":"c)(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1)), 7))
        Next
        ' The dialog keeps its boxes for the tests after this one.
        b.TextBox6.Text = "153"
        ' The solver writes these two files into StartupDir; they are removed so later tests do
        ' not see them.
        File.Delete(solution)
        File.Delete(Path.Combine(StartupDir, "log.ppk"))
    End Sub

    ''' <summary>Presses "4. Process GPS Data" and waits until the solver has ended.</summary>
    Private Sub ProcessAndWait()
        Using closer As New DialogCloser()
            main.process.PerformClick()
            ' The running solver is read from Form1's private _Plot_Process field by reflection.
            ' If the click started none, solver is Nothing and HasExited throws.
            Dim solver = CType(GetType(Form1).GetField("_Plot_Process", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), Process)
            Do Until solver.HasExited
                ' DoEvents keeps the UI thread handling events while polling every 20 ms. The last
                ' DoEvents after exit lets the handlers for the solver's end run.
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Application.DoEvents()
        End Using
    End Sub
End Class
