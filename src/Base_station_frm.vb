' Handles the base-station button of this form. The user picks a base log or RINEX files; .ppk,
' .UBX and .DAT logs are first converted to RINEX by bin\convbin.exe. The resulting observation
' and navigation paths go into Form1's shared fields (base_rinex, nav_rinex, is_nav,
' base_rinex_files). For converted logs and single RINEX files it reads the first and last
' observation times, shows them in Form1.base_time_labl, and rejects a file whose last epoch comes
' before Form1.t_start. It then passes the span to draw_graph. The RINEX branches take antenna
' type and height from the header. Finally the handler decides whether Form1.process is enabled,
' from the aircraft log, BaseLog and single_radio.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports System.Linq
Partial Public Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All base selection runs in this one handler. Each branch stores paths wrapped in double
    ''' quotes (Chr(34)). Several branches leave with Exit Sub before the button-enabling logic at
    ''' the end.
    ''' </summary>
    Private Sub OpenBase_Click(sender As Object, e As EventArgs) Handles OpenBase.Click

        Dim exe As String
        Dim para As String = " "
        Dim Antennah As Double = 0
        ' Clears the previous selection's display and shared paths before the dialog opens, so a
        ' cancelled dialog leaves no old base file selected.
        BaseLog.Text = ""
        ant_type.Text = "Unknown"
        apc_text.Text = "0"

        Form1.basernx_label.Text = ""
        Form1.base_rinex = ""
        rnx_hdr_projected.Checked = False
        ' '*.*o' matches RINEX observation names such as 'site1230.21o'. The .ppk, .UBX and .DAT
        ' entries lead to the converter branches below.
        OpenFileDialog2.Filter = "Rinex Files|*.*o;*.obs|WellarelPPK_Base Station Log File|*.ppk|UBX Log File|*.UBX|DJI Base Station RTCM Log|*.DAT"


        Form1.graph_box.Visible = False

        If OpenFileDialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Form1.process.BackgroundImage = My.Resources.btn
            Form1.open_folder.BackgroundImage = My.Resources.btn
            Form1.base_btn.BackgroundImage = My.Resources.btn

            ant_type.Text = "Unknown"
            apc_text.Text = "0"

            ' Pads the mission by 120 s on each side, e.g. a t_start of 10:30:00 gives a -ts of
            ' 10:28:00. The window is passed to convbin only when Form1.time_label_gps holds text;
            ' otherwise para stays a single space, so the command keeps its separator.
            Dim t1 = Form1.t_start.AddSeconds(-120)
            Dim t2 = Form1.t_end.AddSeconds(120)

            If Form1.time_label_gps.Text <> "" Then
                para = " -ts " & t1.ToString("yyyy/M/d HH:mm:ss") & " -te " & t2.ToString("yyyy/M/d HH:mm:ss") & " "
            Else
                para = " "
            End If

            ' FileName is the first selected file, so a multi-selection whose first file is a
            ' .ppk, .UBX or .DAT goes to that converter branch rather than the multi-file branch.
            Dim ufile As String = OpenFileDialog2.FileName

            ' The extension is tested with Contains on the whole path, so it may match anywhere in
            ' it. Derived names drop the last four characters, e.g. 'C:\logs\base.ppk' gives
            ' 'C:\logs\base.obs' and 'C:\logs\base.nav'.
            If (ufile.Contains(".ppk") Or ufile.Contains(".PPK")) Then
                PictureBox1.Show()
                ' PictureBox1 is shown and Ok_btn disabled while convbin runs; both are restored
                ' once Run returns.
                Ok_btn.Enabled = False

                ' '-r nov' sets the input format and '-v 2.11' the RINEX version. Run's third
                ' argument True blocks until the converter exits, so the .obs expected beside the
                ' input exists before it is opened below. Window style 2 starts it minimized.
                exe = "bin\convbin.exe  " & Chr(34) & ufile & Chr(34) & para & "-r nov -os -od -ol -oi -v 2.11"
                CreateObject("Wscript.shell").Run(exe, 2, True)
                Form1.base_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 4) & ".obs" & Chr(34)
                Form1.nav_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 4) & ".nav" & Chr(34)

                BaseLog.Text = ufile
                Form1.basernx_label.Text = ufile
                System.Windows.Forms.Application.DoEvents()
                Me.Update()

                PictureBox1.Hide()
                Ok_btn.Enabled = True

                System.Windows.Forms.Application.DoEvents()
                Me.Update()

                Form1.geo_cnt = 0

                ' A missing .obs, a short time line or fields that form no valid date throw here.
                ' The Catch then clears base_rinex and time_label_gps and resets base_btn's image.
                Try

                    ' Declared As Object, so Peek, ReadLine, Contains, Split and Replace are bound
                    ' at run time.
                    Dim fs As Object
                    Dim line As Object
                    Dim vals As Object

                    Dim dummy As Double
                    Dim lines_read = 0
                    Dim yr = 0
                    Dim mo = 0
                    Dim dy = 0
                    Dim hr = 0
                    Dim mi = 0
                    Dim sc = 0
                    Dim start_time As DateTime
                    Dim end_time As DateTime
                    Dim local_time As DateTime
                    Dim local_time2 As DateTime

                    ' Only the first 30 lines are scanned for the two time records. If TIME OF
                    ' LAST OBS is not among them, end_time keeps its default DateTime.MinValue,
                    ' the mission check is skipped, and draw_graph receives that value.
                    fs = My.Computer.FileSystem.OpenTextFileReader(ufile.Substring(0, ufile.Length - 4) & ".obs")
                    Do While fs.Peek() <> -1
                        lines_read = lines_read + 1
                        If lines_read > 30 Then Exit Do

                        line = fs.ReadLine
                        If line.Contains("TIME OF FIRST OBS") Then
                            ' Runs of spaces are collapsed to one, so Split gives one token per
                            ' field. The line's leading blank makes vals(0) empty, e.g. '  2021
                            ' 5    12    10    30   15.0000000     GPS ...' yields vals(1)='2021'
                            ' through vals(6)='15.0000000'.
                            Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                line = Replace(line, "  ", " ")
                            Loop
                            vals = line.Split(" ")
                            ' Double.TryParse follows the current culture, so where the decimal
                            ' separator is not '.', the seconds field is rewritten with
                            ' Form1.decimal_char. The other fields are whole numbers.
                            If Form1.decimal_char <> "." Then
                                vals(6) = vals(6).replace(".", Form1.decimal_char)
                            End If
                            ' Each field is parsed as a Double and then narrowed into an Integer
                            ' variable, which rounds. A failed parse sets dummy to 0.
                            Double.TryParse(vals(1), dummy)
                            yr = dummy
                            Double.TryParse(vals(2), dummy)
                            mo = dummy
                            Double.TryParse(vals(3), dummy)
                            dy = dummy
                            Double.TryParse(vals(4), dummy)
                            hr = dummy
                            Double.TryParse(vals(5), dummy)
                            mi = dummy
                            Double.TryParse(vals(6), dummy)
                            sc = dummy
                            ' Rounding can turn 59.6 s into 60, which DateTime rejects, so it is
                            ' held at 59.
                            If sc = 60 Then sc = 59
                            start_time = New DateTime(yr, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                            ' In this branch the label's start is taken from the mission's
                            ' Form1.t_start, not from the file's first observation.
                            local_time = Form1.t_start.ToLocalTime()
                        End If



                        If line.Contains("TIME OF LAST OBS") Then
                            Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                line = Replace(line, "  ", " ")
                            Loop
                            vals = line.Split(" ")
                            If Form1.decimal_char <> "." Then
                                vals(6) = vals(6).replace(".", Form1.decimal_char)
                            End If
                            Double.TryParse(vals(1), dummy)
                            yr = dummy
                            Double.TryParse(vals(2), dummy)
                            mo = dummy
                            Double.TryParse(vals(3), dummy)
                            dy = dummy
                            Double.TryParse(vals(4), dummy)
                            hr = dummy
                            Double.TryParse(vals(5), dummy)
                            mi = dummy
                            Double.TryParse(vals(6), dummy)
                            sc = dummy
                            If sc = 60 Then sc = 59
                            end_time = New DateTime(yr, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                            local_time2 = Form1.t_end.ToLocalTime()
                            ' Shows the mission's t_start to t_end in local time, formatted like
                            ' '2021.5.12 10:30'.
                            Form1.base_time_labl.Text = local_time.ToString("yyyy.M.d HH:mm") & " to " & local_time2.ToString("yyyy.M.d HH:mm")

                            ' Only a mission that starts after the file's last epoch is rejected;
                            ' start_time is not compared. Exit Sub leaves base_rinex set but skips
                            ' the BaseLog update and the Form1.process enabling after the branch.
                            If Form1.t_start <= end_time Then
                            Else
                                MessageBox.Show("Base station rinex file start/stop time does not cover this mission's start/stop time.")
                                fs.Close()
                                Exit Sub
                            End If

                            ' Stops at the last-time record. The Else below clears the label on
                            ' every other line, so the label keeps text only when this record is
                            ' found.
                            Exit Do
                        Else
                            Form1.base_time_labl.Text = ""
                        End If
                    Loop
                    fs.Close()


                    ' draw_graph receives the file's first and last times, both built as
                    ' DateTimeKind.Utc.
                    draw_graph(start_time, end_time)

                    Form1.base_btn.BackgroundImage = My.Resources.gbtn
                Catch ex As Exception
                    Form1.time_label_gps.Text = ""
                    Form1.base_btn.BackgroundImage = My.Resources.btn
                    Form1.base_rinex = ""
                    MessageBox.Show("Unable to convert this file", "Error")
                End Try


            ElseIf (ufile.Contains(".UBX") Or ufile.Contains(".ubx")) Then
                Try
                    ' Removes any earlier .obs beside the UBX log, so that if convbin fails the
                    ' reader below cannot open output from a previous run. A failed delete is
                    ' ignored.
                    If My.Computer.FileSystem.FileExists(ufile.Substring(0, ufile.Length - 4) & ".obs") Then Kill(ufile.Substring(0, ufile.Length - 4) & ".obs")

                Catch ex As Exception

                End Try

                PictureBox1.Show()
                Ok_btn.Enabled = False
                ' Same pattern as the .ppk branch, but with '-r ubx', RINEX 3.03 output and window
                ' style 0 (hidden). is_nav is set True here as well.
                exe = "bin\convbin.exe " & Chr(34) & ufile & Chr(34) & para & "-r ubx -ol -os -od -oi -v 3.03"
                CreateObject("Wscript.shell").Run(exe, 0, True)
                Form1.base_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 4) & ".obs" & Chr(34)
                Form1.nav_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 4) & ".nav" & Chr(34)
                Form1.is_nav = True


                BaseLog.Text = ufile
                Form1.basernx_label.Text = ufile
                System.Windows.Forms.Application.DoEvents()
                Me.Update()

                PictureBox1.Hide()
                Ok_btn.Enabled = True

                System.Windows.Forms.Application.DoEvents()
                Me.Update()

                Form1.geo_cnt = 0

                Try
                    Dim fs As Object
                    Dim line As Object
                    Dim vals As Object

                    Dim dummy As Double
                    Dim lines_read = 0
                    Dim yr = 0
                    Dim mo = 0
                    Dim dy = 0
                    Dim hr = 0
                    Dim mi = 0
                    Dim sc = 0
                    Dim start_time As DateTime
                    Dim end_time As DateTime
                    Dim local_time As DateTime
                    Dim local_time2 As DateTime

                    ' From here the header parsing matches the .ppk branch, including the 30-line
                    ' limit and the label built from mission times.
                    fs = My.Computer.FileSystem.OpenTextFileReader(ufile.Substring(0, ufile.Length - 4) & ".obs")
                    Do While fs.Peek() <> -1
                        lines_read = lines_read + 1
                        If lines_read > 30 Then Exit Do

                        line = fs.ReadLine
                        If line.Contains("TIME OF FIRST OBS") Then
                            Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                line = Replace(line, "  ", " ")
                            Loop
                            vals = line.Split(" ")
                            If Form1.decimal_char <> "." Then
                                vals(6) = vals(6).replace(".", Form1.decimal_char)
                            End If
                            Double.TryParse(vals(1), dummy)
                            yr = dummy
                            Double.TryParse(vals(2), dummy)
                            mo = dummy
                            Double.TryParse(vals(3), dummy)
                            dy = dummy
                            Double.TryParse(vals(4), dummy)
                            hr = dummy
                            Double.TryParse(vals(5), dummy)
                            mi = dummy
                            Double.TryParse(vals(6), dummy)
                            sc = dummy
                            If sc = 60 Then sc = 59
                            start_time = New DateTime(yr, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                            local_time = Form1.t_start.ToLocalTime()
                        End If



                        If line.Contains("TIME OF LAST OBS") Then
                            Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                line = Replace(line, "  ", " ")
                            Loop
                            vals = line.Split(" ")
                            If Form1.decimal_char <> "." Then
                                vals(6) = vals(6).replace(".", Form1.decimal_char)
                            End If
                            Double.TryParse(vals(1), dummy)
                            yr = dummy
                            Double.TryParse(vals(2), dummy)
                            mo = dummy
                            Double.TryParse(vals(3), dummy)
                            dy = dummy
                            Double.TryParse(vals(4), dummy)
                            hr = dummy
                            Double.TryParse(vals(5), dummy)
                            mi = dummy
                            Double.TryParse(vals(6), dummy)
                            sc = dummy
                            If sc = 60 Then sc = 59
                            end_time = New DateTime(yr, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                            local_time2 = Form1.t_end.ToLocalTime()
                            Form1.base_time_labl.Text = local_time.ToString("yyyy.M.d HH:mm") & " to " & local_time2.ToString("yyyy.M.d HH:mm")

                            If Form1.t_start <= end_time Then
                            Else
                                MessageBox.Show("Base station rinex file start/stop time does not cover this mission's start/stop time.")
                                fs.Close()
                                Exit Sub
                            End If

                            Exit Do
                        Else
                            Form1.base_time_labl.Text = ""
                        End If
                    Loop
                    fs.Close()


                    draw_graph(start_time, end_time)

                    Form1.base_btn.BackgroundImage = My.Resources.gbtn

                Catch ex As Exception
                    Form1.time_label_gps.Text = ""
                    Form1.base_btn.BackgroundImage = My.Resources.btn
                    Form1.base_rinex = ""
                    MessageBox.Show("Unable to convert this file", "Error")
                End Try

            ElseIf (ufile.ToLower.Contains(".dat")) Then

                Try
                    ' Removes both the .obs and the .nav first, so output from an earlier
                    ' conversion cannot be read if convbin fails.
                    If My.Computer.FileSystem.FileExists(ufile.Substring(0, ufile.Length - 4) & ".obs") Then Kill(ufile.Substring(0, ufile.Length - 4) & ".obs")
                    If My.Computer.FileSystem.FileExists(ufile.Substring(0, ufile.Length - 4) & ".nav") Then Kill(ufile.Substring(0, ufile.Length - 4) & ".nav")

                    Ok_btn.Enabled = False
                    ' The DAT log's creation and last-write times are set to Form1.firstMarkTime
                    ' before convbin reads it.
                    File.SetCreationTimeUtc(ufile, Form1.firstMarkTime)
                    File.SetLastWriteTimeUtc(ufile, Form1.firstMarkTime)
                    ' This command builds the converter path from StartupPath, reads RTCM 3 ('-r
                    ' rtcm3'), writes RINEX 3.03, and gets no -ts/-te window from para.
                    CreateObject("Wscript.shell").Run("""" & Windows.Forms.Application.StartupPath & "\bin\convbin.exe"" " & "-r rtcm3 -v 3.03" & " -od -os -oi -ot -ol " & """" & ufile & """", 0, True)
                    Form1.base_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 4) & ".obs" & Chr(34)
                    Form1.nav_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 4) & ".nav" & Chr(34)

                    Dim fs As Object
                    Dim line As Object
                    Dim vals As Object

                    Dim dummy As Double
                    Dim lines_read = 0
                    Dim yr = 0
                    Dim mo = 0
                    Dim dy = 0
                    Dim hr = 0
                    Dim mi = 0
                    Dim sc = 0
                    Dim start_time As DateTime
                    Dim end_time As DateTime
                    Dim local_time As DateTime
                    Dim local_time2 As DateTime

                    fs = My.Computer.FileSystem.OpenTextFileReader(ufile.Substring(0, ufile.Length - 4) & ".obs")
                    Do While fs.Peek() <> -1
                        lines_read = lines_read + 1
                        If lines_read > 30 Then Exit Do

                        line = fs.ReadLine
                        If line.Contains("TIME OF FIRST OBS") Then
                            Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                line = Replace(line, "  ", " ")
                            Loop
                            vals = line.Split(" ")
                            If Form1.decimal_char <> "." Then
                                vals(6) = vals(6).replace(".", Form1.decimal_char)
                            End If
                            Double.TryParse(vals(1), dummy)
                            yr = dummy
                            Double.TryParse(vals(2), dummy)
                            mo = dummy
                            Double.TryParse(vals(3), dummy)
                            dy = dummy
                            Double.TryParse(vals(4), dummy)
                            hr = dummy
                            Double.TryParse(vals(5), dummy)
                            mi = dummy
                            Double.TryParse(vals(6), dummy)
                            sc = dummy
                            If sc = 60 Then sc = 59
                            start_time = New DateTime(yr, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                            ' Here the label uses the file's own first and last epochs converted
                            ' to local time.
                            local_time = start_time.ToLocalTime()
                        End If

                        If line.Contains("TIME OF LAST OBS") Then
                            Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                line = Replace(line, "  ", " ")
                            Loop
                            vals = line.Split(" ")
                            If Form1.decimal_char <> "." Then
                                vals(6) = vals(6).replace(".", Form1.decimal_char)
                            End If
                            Double.TryParse(vals(1), dummy)
                            yr = dummy
                            Double.TryParse(vals(2), dummy)
                            mo = dummy
                            Double.TryParse(vals(3), dummy)
                            dy = dummy
                            Double.TryParse(vals(4), dummy)
                            hr = dummy
                            Double.TryParse(vals(5), dummy)
                            mi = dummy
                            Double.TryParse(vals(6), dummy)
                            sc = dummy
                            If sc = 60 Then sc = 59
                            end_time = New DateTime(yr, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                            local_time2 = end_time.ToLocalTime()
                            Form1.base_time_labl.Text = local_time.ToString("yyyy.M.d HH:mm") & " to " & local_time2.ToString("yyyy.M.d HH:mm")
                            If Form1.t_start <= end_time Then
                            Else
                                MessageBox.Show("Base station rinex file start/stop time does not cover this mission's start/stop time.")
                                fs.Close()
                                ' Ok_btn is re-enabled before leaving, because in this branch it
                                ' stays disabled until the end of the Try.
                                Ok_btn.Enabled = True
                                Exit Sub
                            End If


                            Exit Do
                        Else
                            Form1.base_time_labl.Text = ""
                        End If
                    Loop
                    fs.Close()


                    draw_graph(start_time, end_time)

                    Form1.base_btn.BackgroundImage = My.Resources.gbtn
                    ' BaseLog, the label and is_nav are set only after a successful parse. On
                    ' failure the Catch clears base_rinex and re-enables Ok_btn.
                    Form1.is_nav = True
                    BaseLog.Text = ufile
                    Form1.basernx_label.Text = ufile
                    System.Windows.Forms.Application.DoEvents()
                    Me.Update()

                    PictureBox1.Hide()
                    Ok_btn.Enabled = True

                    System.Windows.Forms.Application.DoEvents()
                    Me.Update()

                    Form1.geo_cnt = 0
                Catch ex As Exception
                    Form1.base_rinex = ""
                    Ok_btn.Enabled = True
                    MessageBox.Show("Unable to convert this file", "Error")
                End Try

            ElseIf OpenFileDialog2.FileNames.Count > 1 Then
                ' Several files are selected and the first is not a converter log. base_rinex
                ' becomes the quoted folder wildcard, e.g. 'C:\base\*' in quotes, and the full
                ' list is kept in base_rinex_files.
                Dim first_file As FileInfo
                first_file = New FileInfo(OpenFileDialog2.FileNames(0))
                Form1.base_rinex = Chr(34) & first_file.Directory.ToString & "\*" & Chr(34)
                Form1.base_rinex_files = OpenFileDialog2.FileNames
                ' Swapping the last character for 'n' tests for a navigation file beside the first
                ' file, e.g. 'site1230.21o' gives 'site1230.21n'. If found, nav_rinex holds two
                ' quoted wildcards: '<folder>\*.*n' and '<folder>\*.*g'.
                If My.Computer.FileSystem.FileExists(ufile.Substring(0, ufile.Length - 1) & "n") Then
                    Form1.nav_rinex = Chr(34) & ufile.Substring(0, ufile.Length - Path.GetFileName(ufile).Length) & "*.*n" & Chr(34) & " " & Chr(34) & ufile.Substring(0, ufile.Length - Path.GetFileName(ufile).Length) & "*.*g" & Chr(34)
                    Form1.is_nav = True
                Else
                    Form1.nav_rinex = ""
                    Form1.is_nav = False
                End If
                BaseLog.Text = first_file.Directory.ToString & "\*"
                Form1.base_btn.BackgroundImage = My.Resources.gbtn
                Form1.base_time_labl.Text = ""


                Dim fs2 As Object
                Dim line As Object
                ' Only the first selected file's header is read, for antenna type and height. No
                ' times are read here, so base_time_labl stays empty and draw_graph is not called.
                fs2 = My.Computer.FileSystem.OpenTextFileReader(OpenFileDialog2.FileNames(0))
                Do While fs2.Peek() <> -1

                    line = fs2.ReadLine
                    If line.Contains("ANT # / TYPE") Then
                        Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                            line = Replace(line, "  ", " ")
                        Loop

                        Dim vals = line.Split(" ")
                        ' anttype joins the two tokens after the empty vals(0), e.g. ' A1 B2 ANT #
                        ' / TYPE' gives 'A1,B2'. find_apc is called once the value is set.
                        anttype = vals(1) + "," + vals(2)
                        Call find_apc()

                    End If
                    If line.Contains("DELTA H/E/N") Then
                        Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                            line = Replace(line, "  ", " ")
                        Loop
                        Dim vals = line.Split(" ")
                        If Form1.decimal_char <> "." Then
                            vals(1) = vals(1).replace(".", Form1.decimal_char)
                        End If
                        ' Double.Parse throws on a non-numeric height, and this read is outside
                        ' any Try. The loop ends after the height line, so an ANT # / TYPE record
                        ' after it is not read.
                        Antennah = Double.Parse(vals(1))

                        BaseHeight.Text = Antennah

                        Exit Do

                    End If

                Loop
                fs2.close()
                ' Returns before the BaseLog reassignment and the Form1.process enabling at the
                ' end of the handler.
                Exit Sub
            Else
                ' Single RINEX file: the chosen path is used as the observation file, and
                ' navigation files are looked for in its folder.
                Form1.base_rinex = Chr(34) & ufile & Chr(34)
                'check to see if there is a matching navback file (for fixed base records)
                Dim yr2 = Form1.t_start.Year
                Dim fourdigit As String = yr2.ToString()
                Dim yearsub = fourdigit(2) & fourdigit(3)
                Dim navfileexists As Boolean = False
                Dim base_folder As String = Path.GetDirectoryName(ufile)
                Dim di As New IO.DirectoryInfo(base_folder)
                Dim search1 = "*." & yearsub
                Dim smallbase_files As String()
                Dim navback_Files() As IO.FileInfo
                navback_Files = di.GetFiles("*." & yearsub & "n")
                smallbase_files = (From roey In navback_Files Select roey.Name).ToArray
                navfileexists = False
                If smallbase_files.Count <> 0 Then navfileexists = True

                If navfileexists Then
                    Form1.nav_rinex = Chr(34) & ufile.Substring(0, ufile.Length - Path.GetFileName(ufile).Length) & search1 & "n" & Chr(34) & " " & Chr(34) & ufile.Substring(0, ufile.Length - Path.GetFileName(ufile).Length) & search1 & "g" & Chr(34)

                    Form1.is_nav = True

                Else
                    ' Otherwise a '.nav' beside the file is tried by replacing its last three
                    ' characters, e.g. 'base.obs' gives 'base.nav', paired with 'base.gnav'. With
                    ' neither, is_nav is False and nav_rinex is empty.
                    If My.Computer.FileSystem.FileExists(ufile.Substring(0, ufile.Length - 3) & "nav") Then
                        Form1.nav_rinex = Chr(34) & ufile.Substring(0, ufile.Length - 3) & "nav" & Chr(34) & " " & Chr(34) & ufile.Substring(0, ufile.Length - 3) & "gnav" & Chr(34)
                        Form1.is_nav = True
                    Else
                        Form1.nav_rinex = ""
                        Form1.is_nav = False
                    End If
                End If


                Form1.basernx_label.Text = ufile
                BaseLog.Text = ufile

                Try

                    Dim words() As String = {""}
                    Dim line As Object = ""
                    Dim rinex_lines As String() = File.ReadAllLines(ufile)

                    Dim dummy As Double
                    Dim epoch_year As Integer
                    Dim vals As Object
                    Dim mo = 0
                    Dim dy = 0
                    Dim hr = 0
                    Dim mi = 0
                    Dim sc = 0
                    Dim start_time As DateTime
                    Dim end_time As DateTime
                    Dim local_time As DateTime
                    Dim local_time2 As DateTime

                    For ii As Integer = 0 To 300
                        If rinex_lines(ii).Contains("ANT # / TYPE") Then
                            Do While InStr(rinex_lines(ii), "  ", CompareMethod.Binary) <> 0
                                rinex_lines(ii) = Replace(rinex_lines(ii), "  ", " ")
                            Loop
                            vals = rinex_lines(ii).Split(" ")
                            ' When only one value comes before the record label, the third token
                            ' is the label's 'ANT', so it is blanked, e.g. ' A1 ANT # / TYPE'
                            ' gives 'A1,'.
                            If vals(2) = "ANT" Then vals(2) = ""
                            anttype = vals(1) + "," + vals(2)
                            Call find_apc()
                        End If

                        If rinex_lines(ii).Contains("DELTA H/E/N") Then
                            Do While InStr(rinex_lines(ii), "  ", CompareMethod.Binary) <> 0
                                rinex_lines(ii) = Replace(rinex_lines(ii), "  ", " ")
                            Loop
                            vals = rinex_lines(ii).Split(" ")
                            ' A non-numeric height throws here and is handled by the Catch below.
                            Antennah = Double.Parse(vals(1))

                            BaseHeight.Text = Antennah
                        End If

                        If rinex_lines(ii).Contains("END OF HEADER") Then
                            For i = ii To ii + 50
                                epoch_year = 30

                                line = rinex_lines(i + 1)
                                Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                                    line = Replace(line, "  ", " ")
                                Loop
                                vals = line.Split(" ")
                                If Integer.TryParse(vals(1), epoch_year) Then
                                    If epoch_year >= 18 And epoch_year <= 29 Or epoch_year >= 2018 And epoch_year <= 2029 Then
                                        If epoch_year <= 29 Then epoch_year = epoch_year + 2000
                                        If Form1.decimal_char <> "." Then
                                            vals(6) = vals(6).replace(".", Form1.decimal_char)
                                        End If
                                        Double.TryParse(vals(2), dummy)
                                        mo = dummy
                                        Double.TryParse(vals(3), dummy)
                                        dy = dummy
                                        Double.TryParse(vals(4), dummy)
                                        hr = dummy
                                        Double.TryParse(vals(5), dummy)
                                        mi = dummy
                                        Double.TryParse(vals(6), dummy)
                                        sc = dummy
                                        If sc = 60 Then sc = 59
                                        start_time = New DateTime(epoch_year, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                                        local_time = start_time.ToLocalTime()
                                        Exit For
                                    End If
                                End If
                            Next
                        End If


                    Next

                    ' Walks back from the last line, rinex_lines(Count - 1), for at most 200 lines
                    ' to find the final epoch. A blank line keeps the previous words. Only lines
                    ' with more than 8 tokens and a year in the range above count.
                    For ii = 1 To 200
                        line = rinex_lines(rinex_lines.Count - ii)
                        Do While InStr(line, "  ", CompareMethod.Binary) <> 0
                            line = Replace(line, "  ", " ")
                        Loop
                        If line <> "" Then words = line.Split(" ")


                        If words.Count > 8 Then

                            If Integer.TryParse(words(1), epoch_year) Then
                                If epoch_year >= 18 And epoch_year <= 29 Or epoch_year >= 2018 And epoch_year <= 2029 Then
                                    If epoch_year <= 29 Then epoch_year = epoch_year + 2000
                                    If Form1.decimal_char <> "." Then
                                        words(6) = words(6).replace(".", Form1.decimal_char)
                                    End If
                                    Double.TryParse(words(2), dummy)
                                    mo = dummy
                                    Double.TryParse(words(3), dummy)
                                    dy = dummy
                                    Double.TryParse(words(4), dummy)
                                    hr = dummy
                                    Double.TryParse(words(5), dummy)
                                    mi = dummy
                                    Double.TryParse(words(6), dummy)
                                    sc = dummy
                                    If sc = 60 Then sc = 59
                                    end_time = New DateTime(epoch_year, mo, dy, hr, mi, sc, DateTimeKind.Utc)
                                    local_time2 = end_time.ToLocalTime()
                                    ' Here the label shows the file's own first and last epochs in
                                    ' local time.
                                    Form1.base_time_labl.Text = local_time.ToString("yyyy.M.d HH:mm") & " to " & local_time2.ToString("yyyy.M.d HH:mm")
                                    ' Rejects only a mission that starts after the last epoch.
                                    ' Both exits return early, so BaseLog keeps the unquoted ufile
                                    ' and Form1.process is not re-evaluated.
                                    If Form1.t_start <= end_time Then
                                    Else
                                        MessageBox.Show("Base station rinex file start/stop time does not cover this mission's start/stop time.")
                                        Exit Sub
                                    End If
                                    draw_graph(start_time, end_time)
                                    Form1.base_btn.BackgroundImage = My.Resources.gbtn
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                    ' Reached only when no epoch line is found in the last 200 lines. The base is
                    ' still marked with gbtn and the handler continues without a graph.
                    Form1.base_btn.BackgroundImage = My.Resources.gbtn
                    Ok_btn.Enabled = True

                Catch
                    OpenBase.BackgroundImage = My.Resources.btn
                    Form1.base_time_labl.Text = ""
                End Try
            End If
            ' The converter branches and the fall-through of the single-file branch end here,
            ' showing the quoted base_rinex. After a failed conversion base_rinex is empty, which
            ' empties BaseLog and so keeps Form1.process disabled below unless single_radio is
            ' checked.
            BaseLog.Text = Form1.base_rinex
            Form1.basernx_label.Text = Form1.base_rinex
        Else
            ' Cancelled dialog: all step buttons return to the btn image; the selection was
            ' already cleared above.
            Form1.process.BackgroundImage = My.Resources.btn
            Form1.open_folder.BackgroundImage = My.Resources.btn
            Form1.base_btn.BackgroundImage = My.Resources.btn
            OpenBase.BackgroundImage = My.Resources.btn

        End If


        ' Together with the two blocks below, this leaves Form1.process enabled only when an
        ' aircraft log is loaded and either single_radio is checked or BaseLog is non-empty. For
        ' example, aircraft set, single_radio unchecked and BaseLog empty gives False.
        If BaseLog.Text <> "" And Form1.AircraftLog.Text <> "" Then Form1.process.Enabled = True

        If Form1.AircraftLog.Text <> "" And single_radio.Checked = True Then
            Form1.process.Enabled = True
        Else
            Form1.process.Enabled = False
        End If

        If Form1.AircraftLog.Text <> "" And single_radio.Checked = False Then
            If BaseLog.Text <> "" Then
                Form1.process.Enabled = True
            Else
                Form1.process.Enabled = False
            End If
        End If

    End Sub

End Class
