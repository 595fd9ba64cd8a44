' Fetches base-station correction data for post-processing the flight held in Form1, either from a
' NOAA CORS station or from a VRS file fetched with the user's credentials. For CORS, the tab
' handler fills the grid with the nearest stations and preselects one. The selected row supplies
' the station name and coordinates, and the flight start time supplies the year and day of year
' for the RINEX file names and URLs. download_https and get_nav_files save the .gz files under
' Form1.cors_dir & "_CORS_US" and unpack them with bin\7z.exe. On success, both paths write the
' RINEX paths, coordinates and antenna data back to Form1 and this form, then close the form.
Imports DotSpatial.Projections
Imports System.Net
Imports Microsoft.Win32
Imports System.IO

Partial Public Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Credential controls for the VRS path: j_rembox decides whether the user name and protected
    ''' password are kept in rem.lst, and Label16 is hidden once a VRS download succeeds.
    ''' </summary>
    Friend WithEvents j_rembox As CheckBox
    Friend WithEvents juser_txt As TextBox
    Friend WithEvents jpass_txt As TextBox
    Friend WithEvents Label16 As Label

    Private Sub getcors_btn_Click(sender As Object, e As EventArgs) Handles getcors_btn.Click
        Dim s_string As String = Format(Form1.t_start, "yyyyMMdd HHmmss")
        Dim e_string As String = Format(Form1.t_end, "yyyyMMdd HHmmss")

        Dim timenow As Date = DateTime.Now
        Dim timedif As System.TimeSpan = timenow.Subtract(Form1.t_end)
        ' Elapsed time is measured from Form1.t_end to DateTime.Now; anything under 61 minutes is
        ' refused before any download starts.
        If timedif.TotalMinutes < 61 Then
            MessageBox.Show("CORS correction data will be available one hour after the end of flight, please try again shortly.", "Info")
            Exit Sub
        End If
        Dim selecteds As Integer = CorsGridView.Rows.GetRowCount(DataGridViewElementStates.Selected)
        Dim j, row_index, record As Integer
        Dim base_station_name, h_lat, v_lon, v_height, baseurl As String
        Dim lat, lon, height As Double
        Dim coords_are() As Object
        Dim st_hour_letter As String = "0"
        base_station_name = "0"
        baseurl = "https://geodesy.noaa.gov/corsdata/rinex"
        If selecteds <> 1 Then
            MessageBox.Show("Please select one record to download.")
            Exit Sub
        End If
        If selecteds = 1 Then
            Label1.Visible = True
            ' The short sleep and DoEvents let the form repaint so Label1 shows before the
            ' downloads below block the UI thread.
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
            getcors_btn.Enabled = False
            record = 0
            Dim gpsweek, gpstime As Double
            gpsweek = Form1.gps_week
            gpstime = Form1.gps_time
            Dim date1 As Date = #1/6/1980#
            Dim gpsdate = date1.AddDays(Form1.gps_week * 7)
            Dim gpstimedate = gpsdate.AddSeconds(Form1.gps_time)

            row_index = CorsGridView.SelectedRows(0).Index
            base_station_name = CorsGridView.Item(0, row_index).Value
            lat = CorsGridView.Item(1, row_index).Value
            lon = CorsGridView.Item(2, row_index).Value
            height = CorsGridView.Item(3, row_index).Value
            Dim hr1 As Boolean = False
            Dim hr2 As Boolean = False
            Dim hr_1, hr_2 As String
            hr_1 = ""
            hr_2 = ""
            Dim year As String
            Dim hour As String
            Dim pc_yr_in_days As String

            year = Form1.t_start.Year.ToString()
            pc_yr_in_days = Form1.t_start.DayOfYear.ToString()
            ' Pads the day of year to three digits, e.g. 5 becomes "005" and 36 becomes "036", as
            ' the RINEX names and URL folders use.
            If pc_yr_in_days.Length = 1 Then pc_yr_in_days = "00" & pc_yr_in_days
            If pc_yr_in_days.Length = 2 Then pc_yr_in_days = "0" & pc_yr_in_days

            Dim st_hour As Integer = Form1.t_start.Hour
            Dim ed_hour As Integer = Form1.t_end.Hour
            Dim flnm2 As String
            st_hour_letter = findhour(st_hour)
            ' Only end-minus-start hour differences of 1 or 2 on the same day add extra hourly
            ' files; a difference of 0, above 2, or negative (a flight crossing midnight) leaves
            ' both flags False.
            If ed_hour - st_hour = 0 Then hr1 = False : hr2 = False
            If ed_hour - st_hour = 1 Then hr1 = True : hr2 = False : hr_1 = findhour(st_hour + 1)
            If ed_hour - st_hour = 2 Then hr1 = True : hr2 = True : hr_1 = findhour(st_hour + 1) : hr_2 = findhour(st_hour + 2)
            base_station_name = base_station_name.ToLower
            Dim yr_2digit, flnm_zero, flnm_1, flnm_2, flnm_gz1, flnm_gz2 As String
            ' Takes the last two characters of the four-digit year, e.g. "2023" gives "23", for
            ' the RINEX extension.
            yr_2digit = year.Chars(2) & year.Chars(3)
            ' For station "abcd" on day 036 of 2023, flnm_1 is the daily file "abcd0360.23o.gz",
            ' and flnm_zero is the same name with the start-hour letter from findhour in place of
            ' the "0".
            flnm_zero = base_station_name & pc_yr_in_days & st_hour_letter & "." & yr_2digit & "o.gz"
            flnm_1 = base_station_name & pc_yr_in_days & "0." & yr_2digit & "o.gz"
            flnm_2 = base_station_name & pc_yr_in_days & hr_1 & "." & yr_2digit & "o.gz"
            flnm_gz1 = base_station_name & pc_yr_in_days & hr_2 & "." & yr_2digit & "o.gz"


            ' Emptying the folder keeps the later header scan to this download's files; Kill
            ' removes only top-level files, so subfolders and their contents stay.
            If Not My.Computer.FileSystem.DirectoryExists(Form1.cors_dir & "_CORS_US") Then
                Directory.CreateDirectory(Form1.cors_dir & "_CORS_US")
            Else
                Dim YourDirectoryInfo As New IO.DirectoryInfo(Form1.cors_dir & "_CORS_US")
                Dim YourFiles() = YourDirectoryInfo.GetFiles("*.*")
                For Each strFileName As String In YourFiles.Select(Function(f) f.FullName).ToArray()
                    Kill(strFileName)
                Next
            End If
            Dim cors_msgb = Form1.cors_dir & "_CORS_US" & "\"

            Dim nav_url As String = "https://geodesy.noaa.gov/corsdata/rinex/" & year & "/" & pc_yr_in_days & "/"
            Dim nav1, nav2 As String
            ' Broadcast navigation files for the same day: "n" is the GPS file and "g" the GLONASS
            ' file, as the extensions follow the RINEX naming convention.
            nav1 = "brdc" & pc_yr_in_days & "0." & yr_2digit & "n.gz"
            nav2 = "brdc" & pc_yr_in_days & "0." & yr_2digit & "g.gz"

            baseurl = baseurl & "/" & year & "/" & pc_yr_in_days & "/" & base_station_name & "/"
            Dim download As Object

            ' Tries the daily file first and falls back to the start-hour file; 0 means the daily
            ' file was used, 1 the hourly one, and -1 means both failed after all retries.
            download = download_https(baseurl, flnm_1, flnm_zero)
            If download = 0 Or download = 1 Then
                ' If the navigation files fail, get_nav_files has already re-enabled the button,
                ' so nothing further happens here.
                If get_nav_files(nav_url, nav1, nav2) = 0 Then
                    Try
                        ' Extra hours are fetched only when the hourly fallback was used; each
                        ' call still tries the daily name first, and any failure here is
                        ' swallowed.
                        If hr1 = True And download <> 0 Then
                            download_https(baseurl, flnm_1, flnm_2)
                        End If
                        If hr2 = True And download <> 0 Then download_https(baseurl, flnm_1, flnm_gz1)
                    Catch ex As Exception
                    End Try
                    getcors_btn.Enabled = True
                    Label1.Visible = False
                    enter_base_coords_chk.Checked = True
                    Form1.process.Enabled = True
                    N_cs.Text = lat
                    E_cs.Text = lon
                    H_cs.Text = height
                    BaseHeight.Text = "0"
                    ' The quoted paths use wildcards, so every file in the CORS folder is passed
                    ' on as the base observation and navigation input.
                    Form1.base_rinex = Chr(34) & Form1.cors_dir & "_CORS_US\CORS\*" & Chr(34)
                    Form1.nav_rinex = Chr(34) & Form1.cors_dir & "_CORS_US\CORS\*.*n" & Chr(34) & " " & Chr(34) & Form1.cors_dir & "_CORS_US\CORS\*.*g" & Chr(34)
                    Form1.is_nav = True

                    Form1.base_time_labl.Text = Form1.time_label_gps.Text
                    Form1.us_cors = True
                    MessageBox.Show("Successfully downloaded the correction data. You can now proceed with the next step.", "Success")
                    Form1.base_btn.BackgroundImage = My.Resources.gbtn

                    Try
                        Dim mycorsyear As String = Form1.t_start.Year.ToString
                        Dim mycorsyear_2digit As String = mycorsyear.Chars(2) & mycorsyear.Chars(3)
                        ' Every file whose path contains the two-digit year followed by "o" is
                        ' scanned, which includes both the unpacked observation file and its .gz
                        ' archive.
                        For Each f As String In My.Computer.FileSystem.GetFiles(Form1.cors_dir & "_CORS_US")
                            If f.Contains(mycorsyear_2digit & "o") Then
                                Using corsrnx As StreamReader = My.Computer.FileSystem.OpenTextFileReader(f)
                                    While corsrnx.Peek <> -1 'review rinex file for offsets
                                        Dim line As String
                                        line = corsrnx.ReadLine
                                        If line.Contains("ANT # / TYPE") Then
                                            ' Collapsing space runs to single spaces lets Split("
                                            ' ") yield tokens. A line starting with a blank leaves
                                            ' ant(0) empty, so ant(1) and ant(2) are the first two
                                            ' tokens after it.
                                            While (InStr(line, "  "))
                                                line = Replace(line, "  ", " ")
                                            End While
                                            Dim ant() As String = line.Split(" ")
                                            anttype = ant(1) & "," & ant(2)
                                            find_apc()
                                        End If
                                        ' RINEX header values are right-justified, so after
                                        ' collapsing spaces str(0) is empty and str(1) is the
                                        ' first value, the height. Reading of that file stops
                                        ' here, so only an ANT # / TYPE line before it is used.
                                        If line.Contains("DELTA H/E/N") Then
                                            While (InStr(line, "  "))
                                                line = Replace(line, "  ", " ")
                                            End While
                                            Dim str = line.Split(" ")
                                            Dim ant_delta_height As Double = Double.Parse(str(1))
                                            BaseHeight.Text = ant_delta_height
                                            Exit While
                                        End If
                                    End While
                                End Using
                            End If
                        Next
                    Catch ex As Exception
                        getcors_btn.Enabled = True
                        Label1.Visible = False
                        MessageBox.Show("Unable to read the antenna type and height from the station's RINEX header, please enter them before processing.", "Warning")
                        Exit Sub
                    End Try
                    ' The form closes once the header has been read; if reading it failed, the form
                    ' stays open for the antenna type and height.
                    Me.Close()
                End If
            Else
                MessageBox.Show("Unable to download corrections for this CORS station, please try another station at this time.", "Info")
                getcors_btn.Enabled = True
                Label1.Visible = False
                Exit Sub
            End If

            Dim download_directory As String = Form1.cors_dir & "_CORS_US"
        End If
    End Sub
    ''' <summary>
    ''' Opening the NOAA CORS tab lists the ten stations of NOAA's station list nearest the flight
    ''' (djI_lat/dji_long), nearest first, as getcors_btn_Click reads them: name, latitude,
    ''' longitude and height.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab IsNot TabPage2 Then Exit Sub
        CorsGridView.Rows.Clear()
        Try
            ' Forces TLS 1.2 for this process before the HTTPS request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            Dim lines As String()
            Using client As New WebClient()
                ' Splitting on both CR and LF with empty entries removed handles CRLF line endings
                ' without producing blank rows.
                lines = client.DownloadString("https://geodesy.noaa.gov/corsdata/coord/cors_stations.csv").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            End Using
            Dim rad = Math.PI / 180
            ' Skip(1) drops the CSV header. Rows are ordered by great-circle angle from the
            ' spherical law of cosines. Math.Min(1, …) keeps rounding above 1 from making Acos
            ' return NaN. The string fields convert implicitly to Double.
            Dim nearest = From line In lines.Skip(1) Let f = line.Split(",")
                          Order By Math.Acos(Math.Min(1, Math.Sin(f(1) * rad) * Math.Sin(Form1.djI_lat * rad) + Math.Cos(f(1) * rad) * Math.Cos(Form1.djI_lat * rad) * Math.Cos((f(2) - Form1.dji_long) * rad)))
                          Select f Take 10
            For Each f In nearest
                CorsGridView.Rows.Add(f(0).ToUpper, f(1), f(2), f(3))
            Next
            ' Preselecting the nearest row lets the CORS button's one-selection check pass without
            ' a click.
            If CorsGridView.Rows.Count > 0 Then CorsGridView.Rows(0).Selected = True
        Catch ex As Exception
            MessageBox.Show("Unable to list the NOAA CORS stations, please try again later.", "Info")
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 once both navigation files are downloaded and unpacked. A failure restarts both
    ''' files, up to five attempts with 3 seconds between them, then re-enables the button and
    ''' returns -1. The result is untyped, so callers compare an Object.
    ''' </summary>
    Private Function get_nav_files(baseurl As String, nav As String, gnav As String)
        Dim nav_tries = 0
CHECK_NAV_FILES:
        Try
            Dim proc As ProcessStartInfo = New ProcessStartInfo
            proc.FileName = Application.StartupPath & "\bin\7z.exe"
            proc.WindowStyle = ProcessWindowStyle.Hidden
            My.Computer.Network.DownloadFile(baseurl & nav, Form1.cors_dir & "_CORS_US\" & nav)
            ' 7z command "e" extracts without stored paths into the _CORS_US folder given by -o,
            ' and WaitForExit makes each archive finish before the next step.
            proc.Arguments = "e " & Chr(34) & Form1.cors_dir & "_CORS_US\" & nav & Chr(34) & " -o" & Chr(34) & Form1.cors_dir & "_CORS_US" & Chr(34)
            Dim x As Process = Process.Start(proc)
            x.WaitForExit()
            My.Computer.Network.DownloadFile(baseurl & gnav, Form1.cors_dir & "_CORS_US\" & gnav)
            proc.Arguments = "e " & Chr(34) & Form1.cors_dir & "_CORS_US\" & gnav & Chr(34) & " -o" & Chr(34) & Form1.cors_dir & "_CORS_US" & Chr(34)
            Dim x_g As Process = Process.Start(proc)
            x_g.WaitForExit()
            Return 0
        Catch ex As Exception
            nav_tries = nav_tries + 1
            Threading.Thread.Sleep(3000)
            If nav_tries < 5 Then GoTo CHECK_NAV_FILES
            getcors_btn.Enabled = True
            Label1.Visible = False
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Downloads name0 and, if that throws, name instead, returning 0 or 1 to say which succeeded.
    ''' A failure of both repeats the whole attempt, four attempts in total with 3-second pauses,
    ''' before re-enabling the button and returning -1.
    ''' </summary>
    Private Function download_https(baseurl As String, name0 As String, name As String)
        Dim https_tries = 0
DOWNLOAD_HTTPS:
        Try
            Dim proc As ProcessStartInfo = New ProcessStartInfo
            proc.FileName = Application.StartupPath & "\bin\7z.exe"
            proc.WindowStyle = ProcessWindowStyle.Hidden

            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Using client As New WebClient()
                    client.DownloadFile(baseurl & name0, Form1.cors_dir & "_CORS_US\" & name0)
                End Using
                ' The 2-second pause separates the completed download from the 7z extraction of
                ' the same file.
                Threading.Thread.Sleep(2000)
                proc.Arguments = "e " & Chr(34) & Form1.cors_dir & "_CORS_US\" & name0 & Chr(34) & " -o" & Chr(34) & Form1.cors_dir & "_CORS_US" & Chr(34)
                Dim x As Process = Process.Start(proc)
                x.WaitForExit()
                Return 0
            Catch ex As Exception
                Using client As New WebClient()
                    client.DownloadFile(baseurl & name, Form1.cors_dir & "_CORS_US\" & name)
                End Using
                proc.Arguments = "e " & Chr(34) & Form1.cors_dir & "_CORS_US\" & name & Chr(34) & " -o" & Chr(34) & Form1.cors_dir & "_CORS_US" & Chr(34)
                Dim x As Process = Process.Start(proc)
                x.WaitForExit()
                Return 1
            End Try
        Catch ex As Exception
            https_tries = https_tries + 1
            Threading.Thread.Sleep(3000)
            If https_tries < 4 Then GoTo DOWNLOAD_HTTPS
            getcors_btn.Enabled = True
            Label1.Visible = False
        End Try
        Return -1
    End Function

    Private Sub sign_up_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles sign_up.LinkClicked


    End Sub
    Private Sub get_vrs_btn_Click(sender As Object, e As EventArgs) Handles get_vrs_btn.Click
        ' A blank user name or password ends the click silently, with no message.
        If juser_txt.Text = "" Or jpass_txt.Text = "" Then
            Exit Sub
        Else
            ' When remembering, rem.lst is overwritten with the user name, a comma and the
            ' password. The password is encrypted with DPAPI for the current Windows user and then
            ' Base64-encoded, so only that user account can decrypt it. Otherwise any saved file
            ' is deleted.
            If j_rembox.Checked Then
                Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\rem.lst", False)
                sw.Write(juser_txt.Text & "," & Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(jpass_txt.Text), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)))
                sw.Close()
            Else
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\rem.lst") Then Kill(Application.StartupPath & "\rem.lst")
            End If
            ' Only a getftp result of 0 takes the success path; any other value just re-enables
            ' the CORS button.
            Dim vrs_retr As Integer = getftp()
            If vrs_retr = 0 Then
                Label16.Visible = False
                ' Get_cors_btn is the same control as getcors_btn, since Visual Basic identifiers
                ' ignore case.
                Get_cors_btn.Enabled = True
                enter_base_coords_chk.Checked = True
                Form1.process.Enabled = True
                BaseHeight.Text = "0"
                Form1.base_rinex = Chr(34) & Form1.cors_dir & "_VRS\vrs.18o" & Chr(34)
                Form1.nav_rinex = Chr(34) & Form1.cors_dir & "_VRS\vrs.18n" & Chr(34) & " " & Chr(34) & Form1.cors_dir & "_VRS\vrs.18g" & Chr(34)
                Form1.is_nav = True
                BaseLog.Text = Chr(34) & Form1.cors_dir & "_VRS\vrs.18o" & Chr(34)
                Try
                    Using vrsrnx As StreamReader = My.Computer.FileSystem.OpenTextFileReader(Form1.cors_dir & "_VRS\vrs.18o")
                        While vrsrnx.Peek <> -1 'review rinex file for offsets
                            Dim line As String
                            line = vrsrnx.ReadLine
                            ' Same header parsing as the CORS path: ant(1) and ant(2) become
                            ' anttype for find_apc, and str(1) of the DELTA H/E/N line becomes the
                            ' base height.
                            If line.Contains("ANT # / TYPE") Then
                                While (InStr(line, "  "))
                                    line = Replace(line, "  ", " ")
                                End While
                                Dim ant() As String = line.Split(" ")
                                anttype = ant(1) & "," & ant(2)
                                find_apc()
                            End If
                            If line.Contains("DELTA H/E/N") Then
                                While (InStr(line, "  "))
                                    line = Replace(line, "  ", " ")
                                End While
                                Dim str = line.Split(" ")
                                Dim ant_delta_height As Double = Double.Parse(str(1))
                                BaseHeight.Text = ant_delta_height
                                Exit While
                            End If
                        End While
                    End Using
                Catch ex As Exception
                    MessageBox.Show("VRSファイルのヘッダーからアンテナの種類と高さを読み取れませんでした。処理の前に入力してください。")
                    ' On a header read failure the form stays open, with BaseHeight still "0", so
                    ' the user can enter the antenna data.
                    Exit Sub
                End Try

                ' Setting False then True makes CheckedChanged fire even when the box was already
                ' checked, so its handler reruns for the new VRS file.
                rnx_hdr_projected.Checked = False
                rnx_hdr_projected.Checked = True

                Form1.base_time_labl.Text = Form1.time_label_gps.Text
                MessageBox.Show("補正データをダウンロードしたので、次のステップに進むことができます。")
                Form1.base_btn.BackgroundImage = My.Resources.gbtn
                Me.Close()
            Else
                Get_cors_btn.Enabled = True
            End If
        End If
    End Sub
End Class
