' Loads camera event marks and lets the user edit the list of geotagged points, as part of the
' main form. read_events turns a tab-separated mark file into event times counted from the first
' event's GPS week, each paired with six per-event values. It sorts them through SortGridView and
' leaves the times in ts and ts_original. events_count reads events2.txt from the application
' folder and counts mark stamps that lie more than 0.3 s apart. Insert_Click and Undo_point_Click
' keep DataGridView1, coords_geo (three entries per row), Chart1, the two count labels and the
' copies on geotg_form and CS_form in step. new_point_inx links each insertion to its undo, and
' deleted_point_inx holds saved rows that Undo puts back.
Imports System.IO
Imports System.Math
Imports Newtonsoft.Json


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Shared djI_lat As Double
    Public Shared dji_long As Double
    Public Shared gps_time As Double 'секунды от начала недели 1-часть файла events2.mrk

    ''' <summary>
    ''' Used as a stack of pairs: Insert_Click pushes the new row's index and then the old time of
    ''' the row it displaced, and Undo_point_Click pops both, so its count stays even.
    ''' </summary>
    Dim new_point_inx As New ArrayList 'массив хранит индекс добавляемого последнего добавленого евента в таблице, и индекс выделенной строки
    Dim deleted_point_inx As New ArrayList 'массив хранит индекс, и столбцы удаленной строки таблицы, для последующего их восстановления
    ''' <summary>
    ''' Sorted event times from the last successful read_events; ts gets its own clone, so changes
    ''' to ts leave this list as it was read.
    ''' </summary>
    Dim ts_original As New ArrayList
    Public Shared firstMarkTime As Date 'первое время время по первому эвету из файла events2.mrk

    Friend WithEvents Insert As System.Windows.Forms.Button
    Friend WithEvents events_label As System.Windows.Forms.Label

    Private Sub process_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Parses each line's seconds-of-week and bracketed week into one time axis and pairs each time
    ''' with six values from the same line. It then sorts both together through a bound grid and
    ''' stores the times in ts and ts_original and the values in marks_offset. Any exception aborts
    ''' the read with a warning box.
    ''' </summary>
    Private Sub read_events(ByVal mrk As String)

        Dim strings, lost_time_period As String
        strings = Nothing
        Dim djI_time, week, time, lost_gpst_time As Double 'gps_week, gps_time : переменные для расчетов времени gpst0
        Dim myString, mydjI_lat As Object
        Dim Event_obj As ArrayList
        Event_obj = New ArrayList
        Dim Event_mrk As ArrayList
        Dim Event_lost As ArrayList
        Dim Event_mrk_filtered As ArrayList
        Try

            Event_mrk = New ArrayList
            Event_lost = New ArrayList
            ' Encoding.Default reads with the system's ANSI code page, and blank lines are
            ' dropped, so index 0 below is the first non-blank line.
            Using reader As New StreamReader(mrk, System.Text.Encoding.Default)
                While reader.Peek() <> -1
                    strings = reader.ReadLine
                    strings = Trim(strings)
                    If strings <> "" Then
                        Event_mrk.Add(strings)
                    End If
                End While
            End Using
            Dim firstline_flag As Boolean = True

            ' Only the first line supplies the reference lat and long, from fields 6 and 7. With
            ' seven or fewer fields both become 0. An empty file throws here, and the outer Catch
            ' says so and leaves ts and ts_original unchanged.
            myString = Event_mrk(0).split(Chr(9))
            If myString.Length > 7 Then
                Dim lat_string As String = myString(6).split(",")(0)
                Dim long_string As String = myString(7).split(",")(0)
                ' Double.Parse follows the current culture, so the file's "." is swapped for
                ' decimal_char first; e.g. "47.123" becomes "47,123" when decimal_char is ",".
                If decimal_char <> "." Then
                    lat_string = lat_string.Replace(".", decimal_char)
                    long_string = long_string.Replace(".", decimal_char)
                End If
                djI_lat = Double.Parse(lat_string)
                dji_long = Double.Parse(long_string)
            Else
                djI_lat = 0
                dji_long = 0
            End If

            For i = 0 To Event_mrk.Count - 1

                myString = Event_mrk(i).split(Chr(9))

                ' Lines with four or fewer tab fields are skipped whole, with no time and no
                ' offsets, so Event_obj and marks_offset grow together.
                If myString.Length > 3 Then
                    If decimal_char <> "." Then
                        myString(1) = myString(1).Replace(".", decimal_char)
                    End If

                    ' A field that fails to parse leaves 0 instead of throwing.
                    Double.TryParse(myString(1), djI_time)
                    gps_time = djI_time
                    ' The week field carries brackets, e.g. "[2100]", which are stripped before
                    ' parsing.
                    myString(2) = myString(2).Replace("[", "")
                    myString(2) = myString(2).Replace("]", "")
                    Double.TryParse(myString(2), week)
                    gps_week = week
                    If firstline_flag = True Then
                        week0 = week
                        firstline_flag = False
                    End If
                    ' Absolute seconds first: week 2101 and 10 s give 10 + 2101*604800; with week0
                    ' 2100 the stored value is then 604810, while a week-2100 line at 345600.5 s
                    ' stores 345600.5.
                    djI_time = djI_time + gps_week * 604800
                    ' The events count from the start of week0, as match counts the solution's epochs.
                    Event_obj.Add(djI_time - week0 * 604800)
                    ' GPS time counts from 1980-01-06 00:00, so adding the absolute seconds gives
                    ' the mark's calendar time.
                    Dim gpstime As Date = New Date(1980, 1, 6, 0, 0, 0)
                    ' Set from the first valid line only, so after the loop this holds the first
                    ' event's time, moved back 20 s.
                    If Event_obj.Count = 1 Then firstMarkTime = gpstime.AddSeconds(djI_time - 20) 'smball 30 sec fix
                    ' Keeps the text before the first comma of fields 3 to 8. A line with fewer
                    ' than nine fields throws on the index and gets the default row {0, 0, 0.25,
                    ' 0, 0, 0} instead.
                    Try
                        marks_offset.Add({myString(3).split(",")(0), myString(4).split(",")(0), myString(5).split(",")(0), myString(6).split(",")(0), myString(7).split(",")(0), myString(8).split(",")(0)})
                    Catch ex As Exception
                        marks_offset.Add(New Double() {0, 0, 0.25, 0, 0, 0})

                    End Try
                End If
            Next
            ' The sort goes through a bound grid: the DataTable pairs each time with its six
            ' values, the grid orders rows by column C1, and reading cells back in grid order
            ' keeps times and values together. E.g. times 120.5 then 100.2 come back as 100.2 then
            ' 120.5, each with its own values.
            Dim sorttimearray As New ArrayList
            Dim DT As New Data.DataTable
            DT.Columns.Add("C1", GetType(Double))
            DT.Columns.Add("C2", GetType(Double))
            DT.Columns.Add("C3", GetType(Double))
            DT.Columns.Add("C4", GetType(Double))
            DT.Columns.Add("C5", GetType(Double))
            DT.Columns.Add("C6", GetType(Double))
            DT.Columns.Add("C7", GetType(Double))
            geotg_form.SortGridView.DataSource = Nothing

            For i = 0 To Event_obj.Count - 1
                DT.Rows.Add(Event_obj(i), marks_offset(i)(0), marks_offset(i)(1), marks_offset(i)(2), marks_offset(i)(3), marks_offset(i)(4), marks_offset(i)(5))
            Next
            ' marks_offset is emptied and refilled from the sorted grid, so afterwards it holds
            ' arrays of the grid's cell values in time order instead of the parsed text arrays.
            marks_offset.Clear()
            geotg_form.SortGridView.DataSource = DT
            geotg_form.SortGridView.Sort(geotg_form.SortGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            geotg_form.SortGridView.Update()
            For i = 0 To Event_obj.Count - 1
                sorttimearray.Add(geotg_form.SortGridView.Item(0, i).Value)
                marks_offset.Add({geotg_form.SortGridView.Item(1, i).Value, geotg_form.SortGridView.Item(2, i).Value, geotg_form.SortGridView.Item(3, i).Value, geotg_form.SortGridView.Item(4, i).Value, geotg_form.SortGridView.Item(5, i).Value, geotg_form.SortGridView.Item(6, i).Value})
            Next

            Event_obj.Clear()
            Event_obj = CType(sorttimearray.Clone, ArrayList)
            ' ts and ts_original are separate clones of the sorted times.
            ts_original.Clear()
            ts_original = CType(Event_obj.Clone, ArrayList)
            ts = CType(Event_obj.Clone, ArrayList)
        Catch ex As Exception
            MessageBox.Show("The MRK file could not be read: " & ex.Message, "Warning!")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the number of mark stamps more than 0.3 s apart found in events2.txt, or 0 when the
    ''' log has no "#MARK", no STEERING message, or fewer than two stamps. It declares no return
    ''' type, so the result comes back as Object.
    ''' </summary>
    Private Function events_count()
        Dim strings As String
        strings = Nothing
        Dim Event_time, LatestCOR_time As Double

        Dim flag_MK As Boolean = False
        Dim allstrings_joined As String = ""

        Dim Event_obj As ArrayList
        Event_obj = New ArrayList

        Dim Event_obj_filered_combined As ArrayList
        Event_obj_filered_combined = New ArrayList

        Using reader As New StreamReader(Application.StartupPath + "\events2.txt", System.Text.Encoding.Default)
            While reader.Peek() <> -1
                strings = reader.ReadLine
                strings = strings.Replace(vbCrLf, "")  'trim
                If strings <> "" Then
                    Event_obj.Add(strings)
                End If
            End While

        End Using

        Dim firstline_flag As Boolean = True
        Dim joined_string As String = ""

        ' The For bound is fixed when the loop starts, but joining shrinks the list, so the inner
        ' If skips indexes that now fall past the end. A MARK line without VALID whose next line
        ' lacks MARK is merged with that line into one string at index i.
        For i = 0 To Event_obj.Count - 1
            If i <= Event_obj.Count - 1 Then
                If Event_obj(i).ToString.Contains("MARK") And Not Event_obj(i).ToString.Contains("VALID") Then
                    If i < Event_obj.Count - 1 AndAlso Not Event_obj(i + 1).contains("MARK") Then
                        joined_string = (Event_obj(i).ToString + Event_obj(i + 1).ToString)
                        Event_obj.RemoveAt(i)
                        Event_obj.RemoveAt(i)
                        Event_obj.Insert(i, joined_string)
                    End If
                End If
                joined_string = Event_obj(i).ToString  'moved from bellow
                ' VERSIONA lines are dropped; every other line is kept and appended to one long
                ' string that is split below.
                If Not Event_obj(i).ToString.Contains("VERSIONA") Then
                    Event_obj_filered_combined.Add(joined_string)
                    allstrings_joined = allstrings_joined + joined_string
                End If
            End If
        Next
        ' FILE outranks COM2, which outranks COM1, so a log containing both FILE and COM2 is split
        ' on ",FILE,".
        Dim substring As String = ",COM2,"
        If allstrings_joined.Contains("COM2") Then
            substring = ",COM2,"
        Else
            substring = ",COM1,"
        End If
        If allstrings_joined.Contains("FILE") Then
            substring = ",FILE,"
        End If

        If allstrings_joined.Contains("#MARK") Then
            flag_MK = True
        Else
            flag_MK = False
        End If

        If flag_MK Then

            ' Splitting on the port token cuts the joined text into pieces, and only pieces
            ' containing STEERING yield a time.
            Dim myString() As String = Split(allstrings_joined, substring, , CompareMethod.Binary)
            If allstrings_joined.Contains("STEERING") Then

                Dim timestamps_tmp As New ArrayList
                Dim timestamps_tmp2 As ArrayList
                timestamps_tmp2 = New ArrayList

                Dim k, k0 As Integer

                For i = 0 To myString.Length - 1
                    If myString(i).Contains("STEERING") Then
                        Try
                            Dim mySmalString() As String
                            ' Comma field 4 is the mark's seconds of week and field 3 its week;
                            ' the first piece that gets this far sets week0.
                            mySmalString = myString(i).Split(",")
                            If mySmalString.Length > 4 Then
                                If decimal_char <> "." Then
                                    mySmalString(4) = mySmalString(4).Replace(".", decimal_char)
                                End If

                                Double.TryParse(mySmalString(4), Event_time)

                                Double.TryParse(mySmalString(3), LatestCOR_time)
                                If firstline_flag = True Then
                                    week0 = LatestCOR_time
                                    firstline_flag = False
                                End If
                                ' leap_sec is read only while it is still 0, from field 11, and
                                ' kept as its absolute value. If field 11 is missing, the index
                                ' throws, the empty Catch skips this piece, and the next STEERING
                                ' piece tries again.
                                If leap_sec = 0 Then
                                    If decimal_char <> "." Then
                                        mySmalString(11) = mySmalString(11).Replace(".", decimal_char)
                                    End If
                                    Double.TryParse(mySmalString(11), leap_sec)
                                    leap_sec = Abs(leap_sec)
                                End If

                                ' Week 2101 and 5 s with week0 2100 gives 5 + 604800 = 604805.
                                Event_time = Event_time + (LatestCOR_time - week0) * 604800
                                timestamps_tmp.Add(Event_time)
                            End If


                        Catch ex As Exception
                        End Try
                    End If
                Next

                ' The first stamp is always kept, and stamp k is kept when it lies more than 0.3 s
                ' after the stamp before it, or two before it when that one was close. E.g. 10.0,
                ' 10.1, 11.0: 10.1 is close (k0 = 1), and 11.0 is then compared with 10.0 and
                ' kept, giving 2. With fewer than two stamps, timestamps_tmp(1) throws, and the
                ' Catch leads to Return 0.
                k = 1
                k0 = 0
                Try
                    timestamps_tmp2.Add(timestamps_tmp(0))

                    For j = 0 To timestamps_tmp.Count - 1

                        If timestamps_tmp(k) - timestamps_tmp(j - k0) > 0.3 Then
                            timestamps_tmp2.Add(timestamps_tmp(k))
                            k0 = 0
                        Else : k0 = 1
                        End If

                        ' k stops growing at the last index, so the final passes compare the last
                        ' stamp with itself or its neighbour and add nothing.
                        If j < timestamps_tmp.Count - 2 Then
                            k = k + 1
                        End If

                    Next
                    Return timestamps_tmp2.Count
                Catch ex As Exception
                End Try
            End If
        End If
        Return 0
    End Function

    Private Sub single_process_CheckedChanged(sender As Object, e As EventArgs)

    End Sub
    Private Sub use_average_CheckedChanged(sender As Object, e As EventArgs)

    End Sub
    Private Sub export_cam_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Adds a midpoint row between two selected rows and records what Undo_point_Click needs to
    ''' take it back out.
    ''' </summary>
    Private Sub Insert_Click(sender As Object, e As EventArgs) Handles Insert.Click
        ' Exactly two selected rows are required, and SelectedRows is not in row order, hence the
        ' swap below.
        If DataGridView1.Rows.GetRowCount(DataGridViewElementStates.Selected) <> 2 Then Exit Sub

        DataGridView1.Update()
        Dim row1index As Integer
        Dim row2index As Integer

        row1index = DataGridView1.SelectedRows(0).Index
        row2index = DataGridView1.SelectedRows(1).Index

        If row1index > row2index Then
            Dim swap_index As Integer
            swap_index = row1index
            row1index = row2index
            row2index = swap_index
        End If

        Dim row1_lat, row2_lat, row1_long, row2_long, row1_hmsl, row2_hmsl, newhmsl, new_lat, new_long As Double
        Dim row1_time, row2_time, row1_ctl, new_time As Double
        ' Column 2 is read as latitude, column 1 as longitude, 3 as height, 4 as time, and 5 as
        ' the value the chart uses for marker colour.
        row1_lat = DataGridView1.Item(2, row1index).Value
        row2_lat = DataGridView1.Item(2, row2index).Value
        row1_long = DataGridView1.Item(1, row1index).Value
        row2_long = DataGridView1.Item(1, row2index).Value
        row1_hmsl = DataGridView1.Item(3, row1index).Value
        row2_hmsl = DataGridView1.Item(3, row2index).Value
        row1_time = DataGridView1.Item(4, row1index).Value
        row2_time = DataGridView1.Item(4, row2index).Value
        row1_ctl = DataGridView1.Item(5, row1index).Value

        new_point_inx.Add(row2index)  'informambiin medeelel hadgalah array indekstei bolson ugegduudees buruu indexing hiine
        new_point_inx.Add(row2_time)

        new_lat = (row1_lat + row2_lat) / 2
        new_long = (row1_long + row2_long) / 2
        newhmsl = (row1_hmsl + row2_hmsl) / 2
        new_time = row1_time
        ' E.g. heights 100.0 and 100.2469 average to 100.12345, which rounds to 100.123.
        newhmsl = Math.Round(newhmsl, 3, MidpointRounding.AwayFromZero)

        ' The new row goes at row2index, ahead of the later selected row, so with adjacent
        ' selections it sits between them; column 0 gets row2index, which is its new position.
        DataGridView1.Rows.Insert(row2index, New String() {row2index, new_long, new_lat, newhmsl, new_time, row1_ctl})
        ' coords_geo holds latitude, longitude and height per row, so row r starts at entry r*3.
        coords_geo.InsertRange(row2index * 3, {new_lat, new_long, newhmsl})
        DataGridView1.Update()

        ' Inserting shifts every later row down by one, so column 0 is renumbered to match each
        ' row's position.
        For i = row1index To DataGridView1.RowCount - 1
            DataGridView1.Item(0, i).Value = i
            ' Rows row1index+1 and row1index+2 are the new row and the former second row when the
            ' selections were adjacent; that former row takes row1's time, and its old time was
            ' pushed above for Undo.
            If i = row1index + 1 Then
                DataGridView1.Item(4, i + 1).Value = row1_time
            End If
        Next
        DataGridView1.ClearSelection()

        DataGridView1.Rows(row2index).DefaultCellStyle.BackColor = Color.Yellow
        DataGridView1.Update()

        ' Redraws all points with column 2 on X and column 1 on Y, both scaled by 110000, so
        ' Points(i) matches grid row i.
        Chart1.Series(0).Points.Clear()
        For i = 0 To DataGridView1.Rows.Count - 1
            row1_ctl = DataGridView1.Item(5, i).Value
            row1_lat = DataGridView1.Item(1, i).Value
            row1_long = DataGridView1.Item(2, i).Value
            Chart1.Series(0).Points.AddXY(row1_long * 110000, row1_lat * 110000)

            ' Colours are chosen by exact equality with 0.03 or 0.25; other values keep the
            ' default marker colour.
            If row1_ctl = 0.03 Then Chart1.Series(0).Points(i).MarkerColor = Color.Green
            If row1_ctl = 0.25 Then Chart1.Series(0).Points(i).MarkerColor = Color.Orange
        Next
        Chart1.Update()
        ' The other forms get copies of coords_geo, so they must be refreshed after every change.
        geotg_form.geo_coords = coords_geo.Clone
        CS_form.geo_coords = coords_geo.Clone

        total_events_lbl.Text = DataGridView1.RowCount.ToString
        events_label.Text = DataGridView1.RowCount.ToString

    End Sub

    ''' <summary>
    ''' Removes the most recent inserted row, then puts back any saved deleted rows; both steps can
    ''' run on one click.
    ''' </summary>
    Private Sub Undo_point_Click(sender As Object, e As EventArgs) Handles Undo_point.Click
        If new_point_inx.Count <> 0 Then

            Dim new_time, delindex As Object
            Dim row1_lat, row1_long, row1_ctl As Object
            ' The pair is popped top first: the time on top, the row index beneath it.
            new_time = new_point_inx(new_point_inx.Count - 1)
            delindex = new_point_inx(new_point_inx.Count - 2)

            DataGridView1.Rows.RemoveAt(delindex)

            new_point_inx.RemoveAt(new_point_inx.Count - 1) 'dahin 1 udaa delgej remove hiihiig daraagiin buyu hoyor remove gej ogsnoor ajillaj bgga
            new_point_inx.RemoveAt(new_point_inx.Count - 1) 'dahin 1 udaa delgej remove hiihiig daraagiin buyu hoyor remove gej ogsnoor ajillaj bgga

            ' Removes that row's three coordinates, keeping coords_geo at three entries per grid
            ' row.
            coords_geo.RemoveRange(delindex * 3, 3)
            '2 enqd buruu sanah
            DataGridView1.ClearSelection()
            DataGridView1.Update()
            For i = delindex To DataGridView1.RowCount - 1
                DataGridView1.Item(0, i).Value = i
                ' The row now at delindex is the one that was displaced, so it gets its saved time
                ' back.
                If i = delindex Then
                    DataGridView1.Item(4, i).Value = new_time
                End If
            Next
            DataGridView1.Rows(delindex).DefaultCellStyle.BackColor = Color.White

            DataGridView1.ClearSelection()
            DataGridView1.Update()


            Chart1.Series(0).Points.Clear()
            For i = 0 To DataGridView1.Rows.Count - 1
                row1_ctl = DataGridView1.Item(5, i).Value
                row1_lat = DataGridView1.Item(1, i).Value
                row1_long = DataGridView1.Item(2, i).Value
                Chart1.Series(0).Points.AddXY(row1_long * 110000, row1_lat * 110000)

                If row1_ctl = 0.03 Then Chart1.Series(0).Points(i).MarkerColor = Color.Green
                If row1_ctl = 0.25 Then Chart1.Series(0).Points(i).MarkerColor = Color.Orange

            Next
            Chart1.Update()

            total_events_lbl.Text = DataGridView1.RowCount.ToString
            events_label.Text = DataGridView1.RowCount.ToString
            DataGridView1.Update()
            geotg_form.geo_coords = coords_geo.Clone
            CS_form.geo_coords = coords_geo.Clone
        End If
        ' Saved rows are groups of seven entries, the first being the row index. Each row's cell
        ' values are read from its own group, entries i to i + 6.
        If deleted_point_inx.Count <> 0 Then
            Dim column1, column2, column3, column4, column5, column6 As String

            For i = 0 To deleted_point_inx.Count - 1 Step (7)
                column1 = CStr(deleted_point_inx(i))
                column2 = CStr(deleted_point_inx(i + 1))
                column3 = CStr(deleted_point_inx(i + 2))
                column4 = CStr(deleted_point_inx(i + 3))
                column5 = CStr(deleted_point_inx(i + 4))
                column6 = CStr(deleted_point_inx(i + 5))
                ' Groups are restored in stored order; each insert shifts later rows, so a later
                ' group's stored index refers to the grid after the earlier groups are back.
                DataGridView1.Rows.Insert(deleted_point_inx(i), {column1, column2, column3, column4, column5, column6, CStr(deleted_point_inx(i + 6))})
                ' Entry i+2 is the column 2 value and goes first, matching the latitude,
                ' longitude, height order of each triple.
                coords_geo.Insert(deleted_point_inx(i) * 3, deleted_point_inx(i + 2))
                coords_geo.Insert(deleted_point_inx(i) * 3 + 1, deleted_point_inx(i + 1))
                coords_geo.Insert(deleted_point_inx(i) * 3 + 2, deleted_point_inx(i + 3))
                ' The chart point goes in at the same index, with column 2 as X and column 1 as Y,
                ' without the 110000 factor used in the full redraw.
                Chart1.Series(0).Points.InsertXY(deleted_point_inx(i), deleted_point_inx(i + 2), deleted_point_inx(i + 1))
                Chart1.Update()
                DataGridView1.Update()
            Next

            ' All saved rows are cleared at once, so one click restores every saved group.
            deleted_point_inx.RemoveRange(0, deleted_point_inx.Count)

            total_events_lbl.Text = DataGridView1.RowCount.ToString
            events_label.Text = DataGridView1.RowCount.ToString
            geotg_form.geo_coords = coords_geo.Clone
            CS_form.geo_coords = coords_geo.Clone
        End If

    End Sub

    Private Sub Hardware_SN_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub dd_CheckedChanged(sender As Object, e As EventArgs)

    End Sub
End Class
