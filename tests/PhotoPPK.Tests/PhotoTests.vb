Imports System.Globalization

''' <summary>The image folder read into the geotag dialog, and the photos geotagged.</summary>
<Collection("UI")>
Public Class PhotoTests
    Implements IDisposable

    ''' <summary>
    ''' Fixed folder under the temp path that the simulator fills for every test of this class.
    ''' Dispose deletes it, so each test writes its flight afresh instead of reusing the previous
    ''' one.
    ''' </summary>
    Private ReadOnly sim As String = Path.Combine(Path.GetTempPath(), "photoppk-photos")
    ''' <summary>
    ''' Invariant culture, so the dot-decimal numbers from the MRK file and from exiftool parse the
    ''' same way under any machine locale.
    ''' </summary>
    Private ReadOnly IC As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' xUnit builds a new instance for each test, so ClearLicenceFiles runs before every test here
    ''' and again in Dispose after it.
    ''' </summary>
    Public Sub New()
        ClearLicenceFiles()
    End Sub

    ''' <summary>
    ''' Besides the simulator folder, PPK_Out.pos (written by Processed) and tmp.txt are removed
    ''' from the working directory, so the next test starts without them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ClearLicenceFiles()
        ResetForms()
        If Directory.Exists(sim) Then Directory.Delete(sim, True)
        File.Delete("PPK_Out.pos")
        File.Delete("tmp.txt")
    End Sub

    ''' <summary>
    ''' Simulates a flight and leaves Form1 as processing does: one event row, time and position
    ''' (the MRK's camera position) per event, PPK_Out.pos written, the WGS84 system and ellipsoid
    ''' heights that the base dialog sets, the image folder button enabled. Returns the photo folder.
    ''' </summary>
    Private Function Processed(main As Form1, ParamArray simArgs As String()) As String
        ' Runs the GnssSim entry point in this process. The outer array is Invoke's argument list
        ' and its one element is the args array: the output folder, a one-minute flight at rate 1
        ' with five events, then any extra options such as the theory's --lat and --lon.
        Reflection.Assembly.Load("GnssSim").EntryPoint.Invoke(Nothing, {{sim, "--minutes", "1", "--rate", "1", "--events", "5"}.Concat(simArgs).ToArray})
        Dim flight = Path.Combine(sim, "flight")
        ' Columns are created only on a fresh grid; each row added below fills the seven cells 0
        ' to 6.
        If main.DataGridView1.ColumnCount = 0 Then main.DataGridView1.ColumnCount = 7
        ' Each MRK line is split on tabs and every field is cut at its first comma, so
        ' "-27.46980000,Lat" becomes "-27.46980000". Field 1 is the event time, and fields 6, 7
        ' and 8 are latitude, longitude and height.
        For Each line In File.ReadAllLines(Directory.GetFiles(flight, "*.MRK")(0))
            Dim f = line.Split(vbTab(0)).Select(Function(x) x.Split(","c)(0)).ToArray
            main.ts.Add(Double.Parse(f(1), IC))
            ' coords_geo receives longitude, latitude, height in that order, so event k sits at
            ' 3k, 3k+1 and 3k+2, the layout the assertions below index into.
            main.coords_geo.AddRange({Double.Parse(f(7), IC), Double.Parse(f(6), IC), Double.Parse(f(8), IC)})
            ' The first cell is the row count before the add, which numbers rows from 0. Cell 5
            ' carries "0.03" and cell 6 stays empty.
            main.DataGridView1.Rows.Add(New String() {main.DataGridView1.RowCount, f(6), f(7), f(8), f(1), "0.03", ""})
        Next
        ' The file holds only a header line and no solution rows.
        File.WriteAllText("PPK_Out.pos", "% program   : RTKPOST" & vbLf)
        ' Projection and geoid_name are Shared on Form1, so they outlast this form and stay set
        ' for later tests unless something resets them.
        Form1.Projection = "WGS"
        Form1.geoid_name = "Ellipsoid"
        main.folder_path = flight
        ' PerformClick raises no Click on a disabled button, so the button is enabled here as
        ' processing would leave it.
        main.open_folder.Enabled = True
        Return flight
    End Function

    ''' <summary>Accepts the folder browser at its next showing, as a user pressing OK on the folder set.</summary>
    Private Function AcceptFolder(main As Form1) As Form
        ' The dialog's non-public instance fields "form" and "okButton" are read by name through
        ' reflection. The form is returned so that a DialogCloser can be given it.
        Dim dlg = main.FolderBrowserDialog1
        Dim fld = Function(name As String) GetType(FolderBrowserDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
        Dim form As Form = fld("form")
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing inside the dialog's
        ' modal loop. Each tick waits for the form to be visible; the first visible tick disposes
        ' the timer, so OK is clicked once only.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If Not form.Visible Then Return
                                   timer.Dispose()
                                   CType(fld("okButton"), Button).PerformClick()
                               End Sub
        timer.Start()
        Return form
    End Function

    Private Function Exif(file As String, ParamArray tags As String()) As String()
        ' With -n the values come out numeric rather than formatted, and with -T they come out as
        ' one tab-separated line in the order the tags are given; a tag the file lacks comes out
        ' as "-".
        Dim p = Process.Start(New ProcessStartInfo("exiftool", "-n -T " & String.Join(" ", tags) & " """ & file & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' All output is read before WaitForExit, so a full stdout pipe cannot hold up the child
        ' process. Trim drops the trailing newline from the last value.
        Dim output = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
        Return output.Split(vbTab(0))
    End Function

    <Fact>
    Public Sub Open_image_folder_lists_the_photos_by_capture_time_with_their_attitude()
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Dim flight = Processed(main)
            Dim photos = Directory.GetFiles(flight, "*.JPG").OrderBy(Function(f) f).ToArray
            ' The first photo has no roll tag: its roll is shown as 0.
            Process.Start(New ProcessStartInfo("exiftool", "-q -overwrite_original -XMP:FlightRollDegree= """ & photos(0) & """") With {.UseShellExecute = False}).WaitForExit()
            ' Written in reverse order, so only the capture time can put them in order.
            For k = 0 To photos.Length - 1
                ' Photo k is stamped k minutes before now, so photo 0 is the newest and the last
                ' photo the oldest. That is the reverse of the name order the grid must show.
                File.SetLastWriteTime(photos(k), Date.Now.AddMinutes(-k))
            Next
            Dim folderForm = AcceptFolder(main)
            ' From here on, closer is disposed and closer2, given the folder browser's form,
            ' records what the click shows.
            Using closer2 As New DialogCloser(folderForm)
                closer.Dispose()
                main.open_folder.PerformClick()
                Dim grid = MyProject.Forms.geotg_form.DataGridView2
                ' Only the geotag dialog is recorded; no message box came up while the folder was
                ' read.
                Assert.Equal({"geotg_form|Geotag Photos|"}, closer2.Seen)
                Assert.Equal(photos.Select(Function(f) Path.GetFileName(f)), grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                ' For each photo, grid columns 8, 9 and 10 must match its yaw, pitch and roll tags
                ' to 6 decimals. Photo 0's removed roll comes back as "-" and is expected as 0.
                For k = 0 To photos.Length - 1
                    Dim att = Exif(photos(k), "-XMP:FlightYawDegree", "-XMP:FlightPitchDegree", "-XMP:FlightRollDegree")
                    For c = 0 To 2
                        Assert.Equal(If(att(c) = "-", 0, Double.Parse(att(c), IC)), CDbl(grid(8 + c, k).Value), 6)
                    Next
                    ' Column 5 carries the event height, coords_geo(3k+2), to 3 decimals, and
                    ' column 6 carries the "0.03" that Processed gave every row.
                    Assert.Equal(CDbl(main.coords_geo(3 * k + 2)), CDbl(grid(5, k).Value), 3)
                    Assert.Equal("0.03", grid(6, k).Value)
                Next

                ' Opening again shows the same rows without asking for the folder.
                main.open_folder.PerformClick()
                ' The count goes from 1 to 2 (the geotag dialog shown again), and the grid still
                ' holds one row per photo.
                Assert.Equal(2, closer2.Seen.Count)
                Assert.Equal(photos.Length, grid.RowCount)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Open_image_folder_refuses_a_count_mismatch_and_other_cameras_and_ignores_a_cancel()
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Dim flight = Processed(main)
            ' The folder browser closed unanswered: nothing more is shown.
            Dim shown = closer.Seen.Count
            main.open_folder.PerformClick()
            ' Exactly one dialog more is recorded, the folder browser that closer closes; no
            ' message follows it.
            Assert.Equal(shown + 1, closer.Seen.Count)

            ' A sixth row makes six events against five photos, the two counts quoted in the
            ' message below.
            main.DataGridView1.Rows.Add(New String() {5, "0", "0", "0", "0", "3", ""})
            Dim folderForm = AcceptFolder(main)
            Using closer2 As New DialogCloser(folderForm)
                closer.Dispose()
                main.open_folder.PerformClick()
                Assert.True(closer2.Saw("Number of selected photos(5) does not match with the number of GPS events(6), please check your image counts and folder."))
                ' Removing the extra row makes the counts match again, so the next refusal can
                ' only come from the camera make.
                main.DataGridView1.Rows.RemoveAt(5)
                ' Given the folder path, exiftool rewrites the XMP Make tag of every photo in it
                ' to Canon.
                Process.Start(New ProcessStartInfo("exiftool", "-q -overwrite_original -XMP:Make=Canon " & flight) With {.UseShellExecute = False}).WaitForExit()
                ' AcceptFolder is armed again because the previous timer disposed itself after its
                ' one click.
                AcceptFolder(main)
                main.open_folder.PerformClick()
                Assert.True(closer2.Saw("Non-DJI photos are not supported"))
                ' The geotag dialog never opens, and its grid stays empty.
                Assert.False(closer2.Saw("geotg_form"))
                Assert.Equal(0, MyProject.Forms.geotg_form.DataGridView2.RowCount)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The two sites lie south-east and north-west, so both the S and N and the W and E reference
    ''' letters are exercised.
    ''' </summary>
    <Theory>
    <InlineData("-27.4698", "153.0251")>
    <InlineData("40.015", "-105.2705")>
    Public Sub Geotag_writes_each_photos_computed_position(lat As String, lon As String)
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Dim flight = Processed(main, "--lat", lat, "--lon", lon)
            Dim dlg = MyProject.Forms.geotg_form
            ' On Shown the dialog geotags and then closes itself, so its showing ends and the
            ' open_folder click below completes.
            AddHandler dlg.Shown, Sub()
                                      dlg.geotag.PerformClick()
                                      dlg.Close()
                                  End Sub
            ' Both the folder browser's form and the geotag dialog are given to closer2, and
            ' nothing else may be recorded.
            Using closer2 As New DialogCloser(AcceptFolder(main), dlg)
                closer.Dispose()
                main.open_folder.PerformClick()
                Assert.Empty(closer2.Seen)
            End Using
            Assert.True(VerityCloud.geotagged)
            For k = 0 To 4
                ' In "DJI_000" & k + 1 the addition happens first, because & binds more loosely
                ' than +, so k = 0 gives DJI_0001.JPG.
                Dim gps = Exif(Path.Combine(flight, "DJI_000" & k + 1 & ".JPG"), "-GPS:GPSLatitudeRef", "-GPS:GPSLatitude", "-GPS:GPSLongitudeRef", "-GPS:GPSLongitude", "-GPS:GPSAltitudeRef", "-GPS:GPSAltitude")
                ' With -n the latitude and longitude come out as unsigned magnitudes. The sign
                ' comes from the reference letter (S or W is negative), and the results must equal
                ' coords_geo(3k+1) and coords_geo(3k) to 1e-7 degrees.
                Assert.Equal(CDbl(main.coords_geo(3 * k + 1)), If(gps(0) = "S", -1, 1) * Double.Parse(gps(1), IC), 0.0000001)
                Assert.Equal(CDbl(main.coords_geo(3 * k)), If(gps(2) = "W", -1, 1) * Double.Parse(gps(3), IC), 0.0000001)
                ' An altitude reference of 0 means above sea level in EXIF. The altitude itself
                ' must equal the event height to 3 decimals.
                Assert.Equal("0", gps(4))
                Assert.Equal(CDbl(main.coords_geo(3 * k + 2)), Double.Parse(gps(5), IC), 3)
            Next
        End Using
    End Sub
End Class
