' Matches a list of camera image timestamps in ts against the event times in column 1 of
' geotg_form.DataGridView2, then passes the results to the geotagging form. The find_start
' functions look among the first images for a run whose spacing matches the first events.
' match_x4s uses that start index, falling back through find_start2 and a direct time comparison,
' and then walks the events one by one. On that walk it skips surplus images, accepts a match by
' time gap or by GPS distance, and creates a timestamp and a midpoint coordinate for any event
' with no image, keeping ts, coords_geo and inter in step. apply_lever copies per-row values into
' the events grid and gives clones of coords_geo and ts to geotg_form before showing it modally.
Option Strict Off
Imports MathNet.Numerics.LinearAlgebra
Imports System.Web.Script.Serialization
Imports System.Math
Imports Newtonsoft.Json
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the index in ts of the first image whose next two gaps each lie within 1 of the gaps
    ''' between the first three event times, or -1. The scan ends at tslmt, which is 7 whenever ts
    ''' has more than 7 entries and otherwise ts.Count minus Int(ts.Count / 1.5). For example, with
    ''' 6 images that is 6 - 4 = 2, so the scan reads up to ts(4). Any exception, such as an index
    ''' past the end of ts, ends in -1.
    ''' </summary>
    Function find_start()
        Try


            Dim t1x As Double = geotg_form.DataGridView2.Rows(0).Cells(1).Value
            Dim t2x As Double = geotg_form.DataGridView2.Rows(1).Cells(1).Value
            Dim t3x As Double = geotg_form.DataGridView2.Rows(2).Cells(1).Value
            Dim df1 As Double = t2x - t1x
            Dim df2 As Double = t3x - t2x


            Dim dt1 As Double
            Dim dt2 As Double
            Dim tslmt As Integer = ts.Count - Int(ts.Count / 1.5)
            If ts.Count > 7 Then
                tslmt = 7
            End If
            For i = 0 To tslmt
                dt1 = ts((i + 1)) - ts(i)
                dt2 = ts((i + 2)) - ts((i + 1))
                If Abs(df1 - dt1) < 1 And Abs(df2 - dt2) < 1 Then

                    Return i
                End If
            Next

        Catch ex As Exception

        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Same search as find_start, but a gap only has to agree within 20 instead of 1.
    ''' </summary>
    Function find_start_20()
        Try
            Dim t1x As Double = geotg_form.DataGridView2.Rows(0).Cells(1).Value
            Dim t2x As Double = geotg_form.DataGridView2.Rows(1).Cells(1).Value
            Dim t3x As Double = geotg_form.DataGridView2.Rows(2).Cells(1).Value
            Dim df1 As Double = t2x - t1x
            Dim df2 As Double = t3x - t2x


            Dim dt1 As Double
            Dim dt2 As Double
            Dim tslmt As Integer = ts.Count - Int(ts.Count / 1.5)
            If ts.Count > 7 Then
                tslmt = 7
            End If
            For i = 0 To tslmt
                dt1 = ts((i + 1)) - ts(i)
                dt2 = ts((i + 2)) - ts((i + 1))
                If Abs(df1 - dt1) < 20 And Abs(df2 - dt2) < 20 Then

                    Return i
                End If
            Next

        Catch ex As Exception

        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Uses only the first event gap. For each start i from 0 to 2 it tries ts(1) to ts(3) as the
    ''' end image and returns i once ts(m + 1) - ts(i) is within 2.7 of that gap. Pairs where m + 1
    ''' is not after i give zero or negative differences. There is no Try, so a short grid or ts
    ''' throws to the caller.
    ''' </summary>
    Function find_start2()
        Dim t1x As Double = geotg_form.DataGridView2.Rows(0).Cells(1).Value
        Dim t2x As Double = geotg_form.DataGridView2.Rows(1).Cells(1).Value
        Dim t3x As Double = geotg_form.DataGridView2.Rows(2).Cells(1).Value
        Dim dx As Double = t2x - t1x
        Dim dt As Double
        For i = 0 To 2
            For m = 0 To 2
                dt = ts(m + 1) - ts(i)
                If Abs(dx - dt) < 2.7 Then
                    Return i
                End If
            Next
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Shifts pt back by cc and returns the first ts_original value within 0.9 of the result, or
    ''' -1. pt is passed ByVal, so the caller's value is unchanged.
    ''' </summary>
    Function find_original(pt As Double, cc As Double)
        pt = pt - cc
        For k = 0 To ts_original.Count - 1
            If Abs(ts_original.Item(k) - (pt)) < 0.9 Then
                Return ts_original.Item(k)
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Rebuilds ts so that it holds one timestamp per event row and returns 0. It returns -1 after
    ''' a warning when no start is found or the walk throws.
    ''' </summary>
    Function match_x4s()
        Dim camnoevents As Integer = 0
        Dim fitted As Integer = 0
        Dim ts_n As New ArrayList
        Dim expected_time As Double
        Dim itarray As New ArrayList
        Dim img_diff, ev_diff As New ArrayList
        Dim ts_nn As New ArrayList
        Dim itl As Integer = ts.Count - 1
        Dim img_start As Integer = -1
        'find start:
        img_start = find_start()
        If img_start = -1 Then
            img_start = find_start2()
        End If
        ' Last resort: use the first image whose own time is within 2 of the first event time.
        If img_start = -1 Then
            For f = 0 To ts.Count - 1
                If Abs(ts.Item(f) - geotg_form.DataGridView2.Rows(0).Cells(1).Value) < 2 Then
                    img_start = f
                    Exit For
                End If
            Next
        End If
        If img_start = -1 Then
            MessageBox.Show("Unable to match image dates with the GPS events, please select the correct image folder or remove non-related images.", "Warning!")
            Return -1
        End If
        If img_start <> 0 Then
            ' After the leading images are dropped, ts(0) is the image for event 0. img_start is
            ' added back whenever coords_geo or get_gps_distance is indexed, because those still
            ' follow the full image order.
            ts.RemoveRange(0, img_start)
        End If
        ' t0d is the clock offset between images and events. For example, a first image at 1005
        ' and a first event at 1000 give t0d 5, so an event at 1012 expects an image at 1017 in
        ' ts_n.
        Dim t0d As Double = ts(0) - geotg_form.DataGridView2.Rows(0).Cells(1).Value
        For k = 0 To geotg_form.DataGridView2.Rows.Count - 1
            expected_time = geotg_form.DataGridView2.Rows(k).Cells(1).Value + t0d
            ts_n.Add(expected_time)
        Next
        If ts.Count - ts_n.Count > 40 Then
            MessageBox.Show("Please check the camera exposure settings and disable Automatic Exposure Control. Calculated coordinates may not be accurate!", "Warning!")
        End If

        'Do until end of ts

        Dim dt As Double
        ' event_count counts the surplus images skipped so far, so image c + 1 + event_count is
        ' the candidate for event c + 1. c + ts_countup is the last accepted image. Neither value
        ' is reset between events.
        Dim event_count As Integer = 0
        Dim event_counting As Integer = 1
        Dim ts_countup As Integer = 0
        Try
            ' ts_nn starts with the first matched image, so ts_nn(k) becomes the time for event k.
            ts_nn.Add(ts(0))
            For c = 0 To geotg_form.DataGridView2.Rows.Count - 1
                If Not c = geotg_form.DataGridView2.Rows.Count - 1 And Math.Abs(ts_n(event_counting) - ts_n(c)) < 0.01 Then

                End If
                ' Runs only while both another image and another event remain. Otherwise the Else
                ' branch pads with the last image time.
                If c + 1 < ts.Count - 1 And c + 1 < ts_n.Count Then
                    'if not last image and images must be less than events

                    dt = ts_n(c + 1) - ts_n(c)
                    camnoevents = 0
                    ' Each pass tests one candidate image. The loop exits on a match or on a
                    ' created image, or after 101 passes counted by camnoevents.
                    Do
                        If c + 1 + event_count < ts.Count Then
                            ' Time test: the gap from the last accepted image to the candidate
                            ' must be within 1.6 of the gap between the two expected event times.
                            If Abs((ts(c + 1 + event_count) - ts(c + ts_countup)) - (ts_n(c + 1) - ts_n(c))) < 1.6 Then
                                ts_nn.Add(ts(c + 1 + event_count))
                                If event_count = 0 Then
                                    'continue searching, if found next event is at event_count = 0, then don't search / merge
                                    Exit Do
                                End If
                                'if event count > 0, then we have no images in events, this is probabaly an image enhancement event     
                                'Then it will add on to the merge process. 
                                ts_countup = event_count
                                Exit Do
                            End If

                            ' Position test: the candidate is accepted when the distance to the
                            ' last accepted image is within 52% of img_dist(c) or within 1 of it.
                            Dim dist_p12 = get_gps_distance(c + 1 + event_count + img_start, c + ts_countup + img_start)
                            Dim img_dist_n = img_dist(c)
                            If Abs(dist_p12 - img_dist_n) < 0.52 * img_dist_n Or Abs(dist_p12 - img_dist_n) < 1 Then    'img_dist from coordinates is always corrected with CS adjustment, a ratio of the image distance is expected.
                                'If the event matched depends on high end GNSS and does not need the drone camera's GNSS
                                ts_nn.Add(ts(c + 1 + event_count))
                                If event_count = 0 Then
                                    'continue searching, if found next event is at event_count = 0, then don't search / merge
                                    Exit Do
                                End If
                                'if event count > 0, then we have no images in events, this is probabaly an image enhancement event     
                                'Then it will add on to the merge process. 
                                ts_countup = event_count

                                Exit Do
                            End If

                            ' A candidate earlier than the expected time is a surplus image and is
                            ' skipped. A later one means this event has no image of its own.
                            If ts(c + 1 + event_count) < ts_n(c + 1) Then
                                'pass
                                event_count = event_count + 1
                            Else

                                ' Midpoint of the last accepted and the candidate coordinates,
                                ' read from the flat x, y, z triples of coords_geo.
                                Dim cg_x As Double = (coords_geo((c + 1 + event_count + img_start) * 3) + coords_geo((c + ts_countup + img_start) * 3)) / 2
                                Dim cg_y As Double = (coords_geo((c + 1 + event_count + img_start) * 3 + 1) + coords_geo((c + ts_countup + img_start) * 3 + 1)) / 2
                                Dim cg_z As Double = (coords_geo((c + 1 + event_count + img_start) * 3 + 2) + coords_geo((c + ts_countup + img_start) * 3 + 2)) / 2
                                ' Inserting x at p*3, then y at p*3+1 and z at p*3+2 puts the new
                                ' triple just before the candidate's triple, so coords_geo stays
                                ' parallel to ts after its Insert below.
                                coords_geo.Insert(((c + 1 + event_count + img_start) * 3), cg_x)
                                coords_geo.Insert(((c + 1 + event_count + img_start) * 3 + 1), cg_y)
                                coords_geo.Insert(((c + 1 + event_count + img_start) * 3 + 2), cg_z)

                                ' The created time assumes constant speed. For example, dist_p12
                                ' 10 over an image gap of 4 gives speed 2.5, and img_dist_n 6 then
                                ' gives dt 2.4 after the last accepted time.
                                dt = ts(c + 1 + event_count) - ts(c + ts_countup)
                                Dim spd = dist_p12 / dt
                                dt = img_dist_n / spd
                                Dim synthetic_time = ts_nn((ts_nn.Count - 1)) + dt
                                ts_nn.Add(synthetic_time)

                                fitted = fitted - 1
                                ' The created time takes the candidate's slot in ts, so ts_countup
                                ' makes it the last accepted image, and inter records its index.
                                ts.Insert(c + 1 + event_count, synthetic_time)
                                inter.Add(c + 1 + event_count)
                                ' The synthesized image is the last matched one for the next event.
                                ts_countup = event_count
                                Exit Do
                            End If
                        End If
                        camnoevents = camnoevents + 1 'keep searching until we find part to orginal data.
                        If camnoevents > 100 Then
                            Exit Do
                        End If
                    Loop
                Else
                    'last events = images' time
                    'last events still major than last gns images time stamp
                    If Not ts_nn.Count = ts_n.Count Then
                        ' When images run out, each remaining event gets the last image time until
                        ' ts_nn is as long as ts_n.
                        ts_nn.Add(ts(ts.Count - 1))
                    End If


                End If
                If event_counting < geotg_form.DataGridView2.Rows.Count - 1 Then
                    event_counting = event_counting + 1
                End If


            Next
            ' If ts_nn has fewer entries than the grid has rows, Item(d) throws and the Catch
            ' reports it.
            ts.Clear()
            ts = ts_nn.Clone
            For d = 0 To geotg_form.DataGridView2.Rows.Count - 1
                geotg_form.DataGridView2.Rows(d).Cells(1).Value = ts_nn.Item(d)
            Next

            coords_geo.Clear()
            events_label.Text = ts_nn.Count
        Catch
            MessageBox.Show("Please check your image folder and remove the images from different missions/dates then re-process again.", "Warning!")
            ts.Clear()
            ' On failure ts keeps what was matched so far, so callers must check for -1.
            ts = ts_nn.Clone
            Return -1
        End Try
        Return 0


    End Function

    ''' <summary>
    ''' Runs match for one image's GPS week and seconds, then checks the event_found0 and
    ''' event_found flags it leaves set. imgname appears only in the warning.
    ''' </summary>
    Private Sub read_events_dji(week As Integer, wsecs As Double, pos As String(), counts As Integer, imgname As String)
        match(wsecs, startnumber, pos, 0.0, week)
        If (event_found0 = False) Or (event_found = False) Then
            MessageBox.Show("Image " & imgname & " Does not relate to this flight. Please remove this image and try again.")
        Else
            DataGridView1.Rows(0).Cells(4).Value = 0
            ' #INDEX, #VALX and #VAL are chart keywords that are filled in for each point when the
            ' tooltip shows.
            Chart1.Series(0).ToolTip = "ID: #INDEX\nX: #VALX\nY: #VAL"

        End If
    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Copies column 5 of DataGridView1 into column 6 of the events grid, one row per coordinate
    ''' triple, then hands the results to geotg_form and opens it.
    ''' </summary>
    Sub apply_lever()
        Dim u As Integer = 0
        Dim coords_new As New ArrayList
        Dim a As New ArrayList

        status_lbl.Text = "Applying IMU corrections..."
        ' DoEvents lets the status label repaint before the loop starts.
        Application.DoEvents()
        u = 0

        ' Row u advances once per x, y, z triple, so both grids need at least coords_geo.Count / 3
        ' rows.
        For i = 0 To coords_geo.Count - 1 Step 3
            geotg_form.DataGridView2.Rows(u).Cells(6).Value = DataGridView1.Item(5, u).Value
            geotg_form.DataGridView2.Rows(u).DefaultCellStyle.BackColor = Color.FromArgb(254, 250, 240)
            u = u + 1
            Application.DoEvents()
        Next


        status_lbl.Text = ""

        geotg_form.DataGridView2.Update()
        geotg_form.geotag.Enabled = True

        geotg_form.export.Enabled = True
        geotg_form.exportgroundphotos.Enabled = True
        ' Each form gets a clone, so later changes to coords_geo or ts here do not change those
        ' lists.
        geotg_form.geo_coords = coords_geo.Clone
        CS_form.geo_coords = coords_geo.Clone
        geotg_form.tsg = ts.Clone
        open_folder.BackgroundImage = My.Resources.gbtn

        ' The panel is hidden for camera types whose name contains "DJI" and shown otherwise. The
        ' second check, on Text, can only show it again.
        If Camera_form.cameratype.SelectedItem.ToString().Contains("DJI") Then
            geotg_form.imu_panel.Visible = False

        Else
            geotg_form.imu_panel.Visible = True

        End If

        If Camera_form.cameratype.Text.Contains("DJI") = False Then
            geotg_form.imu_panel.Visible = True
        End If

        ProgressBar1.Value = 0
        ProgressBar1.Visible = False
        geoidCount = 0
        geoid0 = 0
        ' ShowDialog blocks until geotg_form closes, so the resets above are done before it opens.
        geotg_form.ShowDialog()
    End Sub

End Class
