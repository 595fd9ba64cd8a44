' Turns a post-processed GNSS solution file into one position per photo trigger and shows the
' results in a grid and a chart. plot_events refreshes the reference-station folder, reads
' PPK_Out.pos and calls match once per trigger time in ts. match brackets each trigger between
' solution epochs, interpolates or falls back to marks_offset values, and appends to coords_geo,
' the grid and the chart. It leaves startnumber where the next call should resume. The shared
' counter count keeps the grid row, chart point, marks_offset entry and coords_geo triplet of each
' photo in step. Sync_Output reports progress from an external process, define_geoid prepares the
' selected geoid grid folder, and check_update compares a listed installer version with cversion.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.IO
Imports DotSpatial.Projections
Imports System.Threading
Imports System.Net
Imports System.Web
Imports System.Security.Cryptography

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to match as its week argument, but match replaces that argument with week0.
    ''' </summary>
    Public Shared gps_week As Double
    Public xyz As New ArrayList
    ''' <summary>
    ''' Flat list holding three values per photo, so photo n occupies indexes 3n, 3n+1 and 3n+2.
    ''' </summary>
    Public coords_geo As New ArrayList
    ''' <summary>
    ''' Index of the solution line where the next match call starts scanning. match moves it forward
    ''' to the last epoch that lies before a trigger.
    ''' </summary>
    Public startnumber As Integer
    ''' <summary>
    ''' Index of the next photo. It is used as the grid row, the chart point, the marks_offset entry
    ''' and the coords_geo triplet, so all of them must grow by exactly one per photo.
    ''' </summary>
    Public count As Integer
    Private event_found As Boolean
    ''' <summary>
    ''' Set once any epoch before a trigger has been seen. match reads it to decide between
    ''' interpolation and the fallback row.
    ''' </summary>
    Private event_found0 As Boolean
    ''' <summary>
    ''' Trigger times in seconds on the week0 scale. They must be ascending, because match never
    ''' scans back before startnumber.
    ''' </summary>
    Public ts As New ArrayList
    Private xyz_original As New ArrayList
    Private coords_geo_original As New ArrayList
    Public t_start As DateTime
    ''' <summary>
    ''' Status label text: "GNSS" until progress nears the end, then "Backward", which Sync_Output
    ''' keeps for the rest of the run.
    ''' </summary>
    Private processing_type As String
    ''' <summary>
    ''' Decimal separator of the current culture. "." is swapped for it before strings are converted
    ''' to numbers, so "0.25" becomes "0,25" under a comma culture.
    ''' </summary>
    Public decimal_char As String
    ''' <summary>
    ''' Folder prefix; "_CORS_US" is appended to form the reference-station folder.
    ''' </summary>
    Public cors_dir As String
    Public Shared fn1 As String
    Public Shared fn2 As String
    Public Shared fn3 As String
    Public Shared fn4 As String
    Public Shared fn5 As String
    Public Shared fn6 As String
    ''' <summary>
    ''' Reference GPS week. Epochs from later weeks are shifted by 604800 seconds per week onto this
    ''' scale.
    ''' </summary>
    Private week0 As Double
    ''' <summary>
    ''' Per-photo entries indexed by count. Items 0 to 2 feed apply_imu_marks, and items 3 to 5 are
    ''' the coordinates used when no bracketing epoch exists.
    ''' </summary>
    Private marks_offset As New ArrayList
    Private max_images As Integer
    Public cversion As Double
    ''' <summary>
    ''' Selects which grid define_geoid prepares. It is reset to "Ellipsoid" when a download is
    ''' cancelled or aborted.
    ''' </summary>
    Public Shared geoid_name As String = "Ellipsoid"
    ''' <summary>
    ''' Seconds subtracted from GPS time to get UTC. match uses 18 when it is still zero.
    ''' </summary>
    Public Shared leap_sec As Double
    ''' <summary>
    ''' Must be True for the reprocessing offer in plot_events to go ahead.
    ''' </summary>
    Public Shared is_nav As Boolean
    Public Shared trial As Boolean
    Public custom_xml As New ArrayList
    Public extractedForwardCameraCoordinates As New DataTable
    Public tolerance As Double
    Public blnBaseLoaded As Boolean
    Public partnersDemo As Boolean
    Public max_days As Integer
    Public max_usage As Integer
    Public rover_cords(1) As Double
    Public rover_ecef(2) As Double
    Public base_rinex_files As String()

    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdtext As System.Windows.Forms.TextBox
    Friend WithEvents ppp_ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ShutterDelay As System.Windows.Forms.TextBox

    Private Sub plot_events()
        Try
            ' Deletes every file whose name lacks ".gz", then extracts each archive into the same
            ' folder, so only freshly extracted files remain. Any failure in this block is
            ' swallowed and result reading still runs.
            Dim di As New IO.DirectoryInfo(cors_dir + "_CORS_US")
            Dim aryFi As IO.FileInfo() = di.GetFiles("*.*")

            For Each fi As String In (From f As System.IO.FileInfo In aryFi Select f.FullName).ToArray
                If fi.Contains(".gz") = False Then
                    Kill(fi)
                End If
            Next
            Dim aryFi0 As IO.FileInfo() = di.GetFiles("*.gz")
            Dim fi_gz = (From f As System.IO.FileInfo In aryFi0 Select f.FullName).ToArray
            Dim info As New System.Diagnostics.ProcessStartInfo

            info.FileName = Application.StartupPath + "\bin\7z.exe"
            info.WindowStyle = ProcessWindowStyle.Hidden
            For Each fi In fi_gz
                info.Arguments = "e " + """" + fi + """ -o" + """" + cors_dir + "_CORS_US""" + ""
                ' WaitForExit makes the extractions run one at a time and finish before the
                ' solution file is read.
                System.Diagnostics.Process.Start(info).WaitForExit()
            Next

        Catch
        End Try

        Try
            Dim pathFilePO As String = Application.StartupPath + "\PPK_Out.pos"
            Dim allLines As String() = System.IO.File.ReadAllLines(pathFilePO)
            ' One call per trigger in ts order. Each call adds one grid row and one chart point if
            ' it finds an epoch at or after the trigger, or reaches the last line.
            For i = 0 To ts.Count - 1
                match(ts.Item(i), startnumber, allLines, 0, gps_week)
            Next
            Chart1.Series(0).ToolTip = "ID:  #INDEX\nX: #VALX\nY: #VAL"
            xyz_original.Clear()
            ' Clone returns a shallow copy, so xyz_original holds the same element objects as xyz.
            xyz_original = xyz.Clone

            ' Fills the interval column: row j+1 gets ts(j+1) - ts(j) rounded to 2 decimals. For
            ' example, 1000.10 and 1002.35 give 2.25. Row 0 gets 0 below.
            For j = 0 To DataGridView1.RowCount - 2
                Dim t As Double = ts.Item(j)
                Dim t1 As Double = CDbl(ts.Item(j + 1)) - t
                t1 = Math.Round(t1, 2, MidpointRounding.AwayFromZero)
                DataGridView1.Rows.Item(j + 1).Cells(4).Value = t1
            Next
            DataGridView1.Rows.Item(0).Cells(4).Value = 0
            DataGridView1.Update()

            Dim float_counter = 0
            ' The grid stores Q as text converted with the current culture, so the comparison
            ' value needs the same separator.
            Dim quality As String = "0.25"
            If decimal_char <> "." Then
                quality = quality.Replace(".", decimal_char)
            End If

            For n = 0 To DataGridView1.RowCount - 2
                If DataGridView1.Rows.Item(n).Cells(5).Value = quality Then
                    float_counter += 1
                End If
            Next
            ' Float share is measured against RowCount. For example, 5 float rows out of 20 is
            ' 25%, which is above 20 and triggers the offer, but only while process.Tag is 0.
            If float_counter / DataGridView1.RowCount * 100 > 20 Then
                If process.Tag = 0 Then

                    Dim result = MessageBox.Show("There are few float solution with 25cm accuracy, click 'Ok' to re-process with the optimized settings, click 'Cancel' to continue.", "Info", MessageBoxButtons.OKCancel)
                    If result = DialogResult.Cancel Then
                        Exit Sub
                    ElseIf result = DialogResult.OK Then
                        If is_nav = False Then
                            MessageBox.Show("Base station navigation file (.*n) was not found. Please include this file in the folder and process again", "Info")
                            Exit Sub
                        End If
                        Call Process_Click_1(Nothing, Nothing)
                    End If
                End If
            End If
            ' In trial mode, rows from index max_images onward are hidden, not removed.
            If trial = True Then
                If ts.Count > max_images Then
                    MessageBox.Show("Only first " + max_images.ToString + "  500 photos location will be calculated in demo mode.", "Trial  Version")
                    For row = max_images To DataGridView1.RowCount - 1
                        DataGridView1.Rows(row).Visible = False
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("The processing results could not be read: " & ex.Message, "Warning!")
        End Try
    End Sub

    ''' <summary>
    ''' Output events arrive off the UI thread, so Invoke runs Sync_Output on the form's thread.
    ''' Failures such as a closed form are dropped.
    ''' </summary>
    Private Sub Async_Data_Received(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)
        Try
            Me.Invoke(New InvokeWithString(AddressOf Sync_Output), New Object() {e.Data})
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Expects lines shaped like "A:YYYY/MM/DD hh:mm:ss Q=n". Splitting on "/", then ":" and " "
    ''' gives the year, month, day, time and the "Q=n" token, and the date is rebuilt as "YYYY/MM/DD
    ''' hh:mm:ss". Blank or differently shaped lines are skipped by the empty Catch.
    ''' </summary>
    Private Sub Sync_Output(ByVal text As String)
        Dim t As DateTime = New DateTime(1)
        Dim i As Object
        Dim quality_text As String = ""
        If processing_type <> "Backward" Then
            processing_type = "GNSS"
        End If
        Dim color As ProgressBarColor = ProgressBarColor.Green
        Try
            If text <> "" Then
                Dim time0 As String() = text.Split("/")
                Dim date0() As String = time0(0).Split(":")
                Dim date1() As String = time0(2).Split(" ")
                Dim date2() As String = date1(2).Split("=")
                Dim time_fix() As String = date1(1).Split(":")
                ' DateTime.Parse rejects a seconds value of 60, so it is clamped to 59.
                If Convert.ToInt16(time_fix(2)) = 60 Then
                    time_fix(2) = "59"
                End If
                t = DateTime.Parse(date0(1) + "/" + time0(1) + "/" + date1(0) + " " + time_fix(0) + ":" + time_fix(1) + ":" + time_fix(2))
                Dim t0 As String = Format(t.ToLocalTime, "yyyy.MM.dd HH:mm:ss")
                ' Seconds since t_start. Within 5 seconds of the progress bar maximum, the label
                ' switches to Backward.
                i = (t - t_start).TotalSeconds
                If Math.Abs(i - ppp_ProgressBar.Maximum) < 5 Then
                    processing_type = "Backward"
                End If
                ' The checks use Contains, so a later match overrides an earlier one. A value
                ' containing "5" adds the single-solution note.
                If date2(1).Contains("2") Then
                    quality_text = "Q=" + date2(1)
                End If
                If date2(1).Contains("1") Then
                    quality_text = "Q=" + date2(1)
                End If
                If date2(1).Contains("5") Then
                    quality_text = "Q=" + date2(1) + " Single Solution~3m "
                End If
                cmdtext.Text = "  " + processing_type + " Processing: " + t0 + " " + quality_text
                cmdtext.BorderStyle = BorderStyle.None
                Application.DoEvents()
                ' A value outside the bar's range throws, and the Catch below discards that
                ' update.
                ppp_ProgressBar.Invoke(Sub() ppp_ProgressBar.Value = i)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Scans solution lines from startline, skipping "%" header lines. Fields are 0 week, 1
    ''' seconds, 2 to 4 coordinates and 5 quality. Each call adds at most one photo, then leaves
    ''' with Exit Sub. If the loop ends without adding anything, count does not advance.
    ''' </summary>
    Private Sub match(ByVal time As Double, ByVal startline As Integer, ByVal allLines() As String, ByVal max As Double, ByVal weeknumber As Double)
        ' Time stamps are built from week0 because every epoch time was shifted onto that week.
        weeknumber = week0
        If leap_sec = 0 Then
            leap_sec = 18
        End If

        Dim line As String = Nothing
        Dim min(1) As Double
        Dim minoffset(0) As Double
        Dim line_week As Double = 0
        event_found = False

        For i As Integer = startline To allLines.Length - 1

            line = allLines(i)
            If line.StartsWith("%") Then
                Application.DoEvents()
            Else

                ' Collapses runs of spaces so Split gives one field per column.
                While (InStr(line, "  ", CompareMethod.Binary) <> 0)
                    line = Replace(line, "  ", " ")
                End While
                Dim lineArray As String() = line.Split(" ")
                ' Swapping the separator lets the culture-aware conversions below read the
                ' numbers.
                If decimal_char <> "." Then
                    lineArray = line.Replace(".", decimal_char).Split(" ")
                End If
                ' Locals declared without an initializer inside a VB loop keep their value between
                ' iterations. That is how t0 and x0i to z0i from the last earlier epoch are still
                ' available when a later epoch is reached.
                Dim t1 As Double
                Dim t0 As Double
                Dim x0i As Double
                Dim y0i As Double
                Dim z0i As Double
                Dim Q As Double
                Double.TryParse(lineArray(1), t1)
                Double.TryParse(lineArray(0), line_week)
                ' Example: with week0 = w, an epoch at week w+1 and 100 s becomes 604900 s.
                t1 += ((line_week - week0) * 604800)
                ' An epoch before the trigger time becomes the lower bracket. startnumber is moved
                ' here so the next call resumes from this line, which assumes ts is in ascending
                ' order.
                ' The last epoch is no lower bracket: a photo after it gets the fallback row below.
                If t1 - time < 0 And i < allLines.Length - 1 Then
                    startnumber = i
                    t0 = lineArray(1)
                    Double.TryParse(lineArray(0), line_week)
                    t0 = t0 + ((line_week - week0) * 604800)
                    x0i = lineArray(3)
                    y0i = lineArray(2)
                    z0i = lineArray(4)
                    Q = lineArray(5)
                    ' Quality 1 maps to 0.03 and 2 to 0.25. Any other value stays as read, for
                    ' example 5 stays 5. These values drive the marker colours and the float count
                    ' in plot_events.
                    If Q = 1 Then
                        Q = 0.03
                    End If
                    If Q = 2 Then
                        Q = 0.25
                    End If
                    event_found0 = True
                Else

                    ' event_found0 is a field and is never cleared here. Once any earlier epoch
                    ' has been seen, every later photo up to the last epoch is interpolated rather
                    ' than sent to the fallback rows.
                    If event_found0 = True And t1 - time >= 0 Then
                        ' This epoch is the upper bracket, paired with the lower-bracket values
                        ' kept from the earlier iteration.
                        event_found = True

                        '------------------Original coordinates---------------

                        Dim t2 As Double = lineArray(1)
                        Double.TryParse(lineArray(0), line_week)
                        t2 = t2 + ((line_week - week0) * 604800)

                        Dim x0f As Double = lineArray(3)
                        Dim y0f As Double = lineArray(2)
                        Dim z0f As Double = lineArray(4)

                        ' Interpolates at the trigger time minus ShutterDelay in milliseconds.
                        ' Example: t0 = 100, t2 = 101, time = 100.5 and a delay of 200 give 100.3,
                        ' so x = x0i + 0.3·(x0f − x0i). Non-numeric delay text throws, and
                        ' plot_events catches it.
                        Dim x0 As Double = linear(t0, x0i, t2, x0f, time - ShutterDelay.Text / 1000)
                        Dim y0 As Double = linear(t0, y0i, t2, y0f, time - ShutterDelay.Text / 1000)
                        Dim z0 As Double = linear(t0, z0i, t2, z0f, time - ShutterDelay.Text / 1000)

                        ' Horizontal values keep 8 decimals and height keeps 3.
                        x0 = Math.Round(x0, 8, MidpointRounding.AwayFromZero)
                        y0 = Math.Round(y0, 8, MidpointRounding.AwayFromZero)
                        z0 = Math.Round(z0, 3, MidpointRounding.AwayFromZero)

                        ' Both lists get the interpolated triplet. The values shown below are
                        ' reread from coords_geo after apply_imu_marks, while coords_geo_original
                        ' keeps the interpolated values.
                        coords_geo_original.Add(x0)
                        coords_geo_original.Add(y0)
                        coords_geo_original.Add(z0)
                        coords_geo.Add(x0)
                        coords_geo.Add(y0)
                        coords_geo.Add(z0)

                        ' Argument order is item 1, item 0, item 2 of this photo's entry, followed
                        ' by the photo index.
                        apply_imu_marks(Double.Parse(marks_offset.Item(count)(1)), Double.Parse(marks_offset.Item(count)(0)), Double.Parse(marks_offset.Item(count)(2)), count)

                        x0 = coords_geo(count * 3)
                        y0 = coords_geo(count * 3 + 1)
                        z0 = coords_geo(count * 3 + 2)
                        time = Math.Round(time, 2, MidpointRounding.AwayFromZero)

                        ' Points(count) below relies on one chart point per photo, starting from
                        ' index 0.
                        Chart1.Series(0).Points.AddXY(x0, y0)
                        z0 = Math.Round(z0, 3, MidpointRounding.AwayFromZero)
                        time = Math.Round(time, 2, MidpointRounding.AwayFromZero)
                        Dim GPS0 As DateTime = New DateTime(1980, 1, 6, 0, 0, 0)
                        Dim now0 = DateTime.Now
                        TimeZone.CurrentTimeZone.GetUtcOffset(now0)
                        Dim date0 = GPS0.AddDays(weeknumber * 7)

                        ' Subtracts leap seconds from GPS time. Example: time 3600 with leap_sec
                        ' 18 lands 3582 s after the start of the week. ToLocalTime treats this
                        ' unspecified-kind value as UTC.
                        Dim date1 = date0.AddSeconds(time - leap_sec)
                        Dim time_stamp = Format(date1.ToLocalTime, "yyyy.MM.dd HH:mm:ss")

                        ' Cells: index, second field, first field, height, rounded trigger time,
                        ' quality, local time stamp.
                        DataGridView1.Rows.Add(New String() {count, y0, x0, z0, time, Q, time_stamp})
                        DataGridView1.Rows(count).Cells(6).Style.ForeColor = Color.FromArgb(255, 108, 0)
                        DataGridView1.Rows(count).Cells(6).Style.Font = New Font("Arial", 8, FontStyle.Bold)
                        DataGridView1.Rows(count).DefaultCellStyle.ForeColor = Color.DimGray
                        DataGridView1.Rows(count).DefaultCellStyle.BackColor = Color.FromArgb(254, 250, 240)

                        If Q = 0.03 Then
                            Chart1.Series(0).Points(count).MarkerColor = Color.Green
                        End If
                        If Q = 0.25 Then
                            Chart1.Series(0).Points(count).MarkerColor = Color.Orange
                        End If
                        count += 1
                        Exit Sub

                    End If

                    'for the events with no available positions
                    Dim GPS0b As DateTime = New DateTime(1980, 1, 6, 0, 0, 0)
                    Dim now0b = DateTime.Now
                    TimeZone.CurrentTimeZone.GetUtcOffset(now0b)
                    Dim date0b = GPS0b.AddDays(weeknumber * 7).AddSeconds(time - leap_sec)

                    Dim time_stampb = Format(date0b.ToLocalTime, "yyyy.MM.dd HH:mm:ss")

                    DataGridView1.Rows.Add(New String() {count, marks_offset(count)(3), marks_offset(count)(4), marks_offset(count)(5), time, 3, time_stampb})
                    ' The chart uses item 4 as X and item 3 as Y, matching the order stored in
                    ' coords_geo.
                    Chart1.Series(0).Points().AddXY(marks_offset(count)(4), {marks_offset(count)(3)})

                    DataGridView1.Rows(count).Cells(6).Style.Font = New Font("Arial", 8, FontStyle.Bold)
                    DataGridView1.Rows(count).DefaultCellStyle.ForeColor = Color.DimGray
                    DataGridView1.Rows(count).DefaultCellStyle.BackColor = Color.FromArgb(254, 210, 210)
                    Chart1.Series(0).Points(count).MarkerColor = Color.Red
                    coords_geo_original.Add(marks_offset(count)(4))
                    coords_geo_original.Add(marks_offset(count)(3))
                    coords_geo_original.Add(marks_offset(count)(5))
                    coords_geo.Add(marks_offset(count)(4))
                    coords_geo.Add(marks_offset(count)(3))
                    coords_geo.Add(marks_offset(count)(5))
                    count += 1
                    Exit Sub
                End If
                ' Keeps the UI responsive during long scans.
                Application.DoEvents()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Straight line through (x1, y1) and (x2, y2). Example: (0, 10) and (2, 20) at x = 1 give 15.
    ''' Equal x1 and x2 divide by zero, which for Double yields Infinity or NaN rather than an
    ''' exception.
    ''' </summary>
    Public Function linear(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x As Double) As Double
        Return y1 + (x - x1) * (y2 - y1) / (x2 - x1)
    End Function
    Private Sub OpenBase_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Clears fn1 to fn6, then makes sure the selected geoid folder exists. Paths are relative, so
    ''' they resolve against the current working directory. An existing folder is taken as already
    ''' prepared.
    ''' </summary>
    Public Sub define_geoid()
        Try
            fn1 = ""
            fn2 = ""
            fn3 = ""
            fn4 = ""
            fn5 = ""
            fn6 = ""

            ' Names are tested with Contains in this order, so the first match wins. "AusGeoid09"
            ' also contains "Geoid09", but its earlier branch handles it.
            If geoid_name.Contains("AusGeoid09") Then
                If Directory.Exists("Geoids\AusGeoid09") = False Then
                    Directory.CreateDirectory("Geoids\AusGeoid09")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\AusGeoid09.zip", "Geoids\AusGeoid09\")
                    ' Pauses 3 seconds after each bundled extraction.
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("AusGeoid98") Then
                If Directory.Exists("Geoids\AusGeoid98") = False Then
                    Directory.CreateDirectory("Geoids\AusGeoid98")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\AusGeoid98.zip", "Geoids\AusGeoid98\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("AusGeoid2020") Then
                If Directory.Exists("Geoids\AusGeoid2020") = False Then
                    Directory.CreateDirectory("Geoids\AusGeoid2020")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\AusGeoid2020.zip", "Geoids\AusGeoid2020\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("RH2000") Then
                If Directory.Exists("Geoids\RH2000") = False Then
                    Directory.CreateDirectory("Geoids\RH2000")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\RH2000.zip", "Geoids\RH2000\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("EGM96") Then
                If Directory.Exists("Geoids\EGM96") = False Then
                    Directory.CreateDirectory("Geoids\EGM96")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\EGM96.zip", "Geoids\EGM96\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("NZ2009") Then
                If Directory.Exists("Geoids\NZ2009") = False Then
                    Directory.CreateDirectory("Geoids\NZ2009")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\NZ2009.zip", "Geoids\NZ2009\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("NZ2016") Then
                If Directory.Exists("Geoids\NZ2016") = False Then
                    Directory.CreateDirectory("Geoids\NZ2016")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\NZ2016.zip", "Geoids\NZ2016\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("NZAuk16") Then
                If Directory.Exists("Geoids\NZAuk16") = False Then
                    Directory.CreateDirectory("Geoids\NZAuk16")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\NZAuk16.zip", "Geoids\NZAuk16\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("Geoid18") Then
                If Directory.Exists("Geoids\Geoid18") = False Then
                    Directory.CreateDirectory("Geoids\Geoid18")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\Geoid18.zip", "Geoids\Geoid18\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("NN2000") Then
                If Directory.Exists("Geoids\NN2000") = False Then
                    Directory.CreateDirectory("Geoids\NN2000")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\NN2000.zip", "Geoids\NN2000\")
                    Thread.Sleep(3000)
                End If
            ElseIf geoid_name.Contains("OSGM15") Then
                If Directory.Exists("Geoids\OSGM15") = False Then
                    Directory.CreateDirectory("Geoids\OSGM15")
                    IO.Compression.ZipFile.ExtractToDirectory("Geoids\OSGM15.zip", "Geoids\OSGM15\")
                    Thread.Sleep(3000)
                End If
            Else
                ' These grids use a local zip when one exists, otherwise a download. A name
                ' matching none of them, such as "Ellipsoid", leaves geoid_dir as Nothing and
                ' changes nothing.
                Dim geoid_url As String = Nothing
                Dim geoid_dir As String = Nothing
                If geoid_name.Contains("EGM2008") Then
                    geoid_url = "https://downloads.example/update/EGM2008.zip"
                    geoid_dir = "Geoids\EGM2008"
                ElseIf geoid_name.Contains("CGG2013") Then
                    geoid_url = "https://downloads.example/update/CGG2013.zip"
                    geoid_dir = "Geoids\CGG2013"
                ElseIf geoid_name.Contains("Geoid99") Then
                    geoid_url = "https://downloads.example/update/Geoid99.zip"
                    geoid_dir = "Geoids\Geoid99"
                ElseIf geoid_name.Contains("Geoid03") Then
                    geoid_url = "https://downloads.example/update/Geoid03.zip"
                    geoid_dir = "Geoids\Geoid03"
                ElseIf geoid_name.Contains("Geoid09") Then
                    geoid_url = "https://downloads.example/update/Geoid09.zip"
                    geoid_dir = "Geoids\Geoid09"
                ElseIf geoid_name.Contains("Geoid12a") Then
                    geoid_url = "https://downloads.example/update/Geoid12a.zip"
                    geoid_dir = "Geoids\Geoid12a"
                ElseIf geoid_name.Contains("Geoid12b") Then
                    geoid_url = "https://downloads.example/update/Geoid12b.zip"
                    geoid_dir = "Geoids\Geoid12b"
                ElseIf geoid_name.Contains("HTv2-1997") Then
                    geoid_url = "https://downloads.example/update/HTv2-1997.zip"
                    geoid_dir = "Geoids\HTv2-1997"
                ElseIf geoid_name.Contains("HTv2-2002") Then
                    geoid_url = "https://downloads.example/update/HTv2-2002.zip"
                    geoid_dir = "Geoids\HTv2-2002"
                ElseIf geoid_name.Contains("HTv2-2010") Then
                    geoid_url = "https://downloads.example/update/HTv2-2010.zip"
                    geoid_dir = "Geoids\HTv2-2010"
                End If

                If (Not geoid_dir Is Nothing) And (Not Directory.Exists(geoid_dir)) Then
                    Dim zip_extracted As Boolean = False
                    Dim zip_file As String = $"{geoid_dir}.zip"
                    If File.Exists(zip_file) Then
                        ' A failed extraction leaves zip_extracted False, so the download path
                        ' runs instead.
                        Try
                            IO.Compression.ZipFile.ExtractToDirectory(zip_file, geoid_dir)
                            zip_extracted = True
                        Catch
                        End Try
                    End If
                    If Not zip_extracted Then
                        GeoidDownloader.Download(geoid_url, geoid_dir)
                        ' Either a Cancel result from the dialog or an Abort result set on it
                        ' counts as failure.
                        If GeoidDownloader.ShowDialog() = DialogResult.Cancel Or GeoidDownloader.DialogResult = DialogResult.Abort Then
                            ' Cancelling or failing the download falls back to ellipsoidal heights.
                            geoid_name = "Ellipsoid"
                            CS_form.datum_text.Text = "Ellipsoid"
                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Reads the page line by line. On each line containing ".msi" it takes 23 characters from a
    ''' marker text, reads the version between the parentheses and offers the installer if that
    ''' version is above cversion. Any exception, including a missing marker or unparsable version,
    ''' shows the no-internet message.
    ''' </summary>
    Private Sub check_update()
        Dim pageurl As String = "https://downloads.example/dji/"
        Dim wc As Net.WebClient = New Net.WebClient()

        Try
            Using reader As StringReader = New StringReader(wc.DownloadString(pageurl))
                While (reader.Peek <> -1)
                    Dim page_line As String = reader.ReadLine
                    If page_line.Contains(".msi") Then

                        Dim installer_name As String = page_line.Substring(page_line.IndexOf("WellarelP"), 23)

                        ' The length is the distance between "(" and ")" minus one, so "(1.25)"
                        ' gives "1.25".
                        Dim version As String = installer_name.Substring(installer_name.IndexOf("(") + 1, installer_name.IndexOf(")") - 1 - installer_name.IndexOf("("))
                        If decimal_char <> "." Then
                            version = version.Replace(".", decimal_char)
                        End If
                        Dim version_number As Double = Convert.ToDouble(version)
                        '------------Checking new version-------------------
                        If version_number > cversion Then
                            ' Cancel and No stop the scan entirely. After Yes, scanning continues
                            ' and a later listed line can prompt again.
                            Dim result1 = MessageBox.Show("Click 'Yes' to download the new version or 'No' to continue with the current version. Uninstall the current version and install the new version after downloading.", "New Version is Available!", MessageBoxButtons.YesNoCancel)

                            If result1 = DialogResult.Cancel Then
                                Exit Sub
                            ElseIf result1 = DialogResult.No Then
                                Exit Sub
                            ElseIf result1 = DialogResult.Yes Then
                                Try
                                    System.Diagnostics.Process.Start(pageurl + installer_name)
                                Catch
                                End Try
                            End If
                        End If
                    End If
                End While

            End Using
        Catch
            MessageBox.Show("No internet access.", "Version Check")
        End Try
    End Sub
End Class
