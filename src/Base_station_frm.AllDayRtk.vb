' Lets the user pick a base station from a RINEX web API, download its correction data, and
' convert GNSS logs locally. The list button posts the token typed in allday_api and ranks the
' returned sites by great-circle distance from Form1.rover_cords. It does this through the hidden
' SortGridView, then fills Allday_gridview with the nearest ones. The download button reads the
' selected row and requests an hour-aligned window from Form1.t_start and t_end. It extracts and
' decompresses the archive, prunes the folder, and hands coordinates and file wildcards to Form1.
' Listing has to run first, because the download reads the row it filled.
Imports RestSharp
Imports System.Net
Imports Newtonsoft.Json
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization


Partial Public Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hidden helper grid that is bound to the distance table only so its column sort can put the
    ''' stations in distance order for getst_list to copy.
    ''' </summary>
    Friend WithEvents SortGridView As DataGridView
    Friend WithEvents show_allday_lst As Button
    Friend WithEvents download_allday As Button
    Friend WithEvents Allday_gridview As DataGridView
    Friend WithEvents Button1 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ubx2rnx As Button
    Friend WithEvents lng As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Works in Form1.cors_dir &amp; "_AlldayRTK", deleting every file there first, so a run leaves
    ''' only the chosen station's files. Any exception in the download or conversion is caught
    ''' below, re-enables the button and reports failure, and leaves the form open.
    ''' </summary>
    Private Sub get_alldayfile()

        Dim t1Str = Format(Form1.t_start, "yyyyMMdd")

        Dim t1hour As Integer = Form1.t_start.Hour
        Dim t2Str = Format(Form1.t_end, "yyyyMMdd")
        ' TimeSpan.Hours is only the hour part (0 to 23) of the flight length, so whole days are
        ' ignored; 0 maps to a 2 h window, 1 or 2 to 3 h, and more than 2 to 4 h. These checks
        ' must stay in this order, or a value set by one could be caught by the next. A window that
        ' would end before the flight does is stretched to the hour the flight ends in.
        Dim hrDiff = (Form1.t_end - Form1.t_start).Hours
        If hrDiff > 2 Then hrDiff = 4
        If hrDiff >= 1 And hrDiff <= 2 Then hrDiff = 3
        If hrDiff = 0 Then hrDiff = 2
        ' Example: the flight starts on day 1 at 10:40 and ends on day 2 at 11:50, so Hours is 1
        ' and hrDiff becomes 3. Day 1 at 13:00 is still before the end, so hrDiff becomes
        ' Ceiling(25.83) = 26.
        If Form1.t_start.Date.AddHours(Form1.t_start.Hour + hrDiff) < Form1.t_end Then hrDiff = Math.Ceiling((Form1.t_end - Form1.t_start.Date.AddHours(Form1.t_start.Hour)).TotalHours)


        ' Both times use t_start's date and hour with minutes and seconds dropped, so 10:40 gives
        ' a start of 10:00:00. Marking the kind as Utc does not convert the value.
        Dim datetime1 = Format(New Date(Form1.t_start.Year, Form1.t_start.Month, Form1.t_start.Day, Form1.t_start.Hour, 0, 0, DateTimeKind.Utc), "yyyy-MM-dd HH:mm:ss")
        Dim datetime2 = Format(New Date(Form1.t_start.Year, Form1.t_start.Month, Form1.t_start.Day, Form1.t_start.Hour, 0, 0, DateTimeKind.Utc).AddHours(hrDiff), "yyyy-MM-dd HH:mm:ss")
        Dim selected_count As Integer = Allday_gridview.Rows.GetRowCount(DataGridViewElementStates.Selected)
        If selected_count <> 1 Then
            MessageBox.Show("Please select one record to download.")
            Exit Sub
        End If


        If selected_count = 1 Then
            Label1.Visible = True
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
            download_allday.Enabled = False
            Dim selecedindex As Integer = Allday_gridview.SelectedRows(0).Index


            ' Columns 0 to 3 hold id, lat, lng and height in the order getst_list added them.
            ' These conversions sit outside the Try, so a cell that is not numeric throws from
            ' here.
            Dim stname As String = Allday_gridview(0, selecedindex).Value
            Dim Nlat As Double = Allday_gridview(1, selecedindex).Value
            Dim Elon As Double = Allday_gridview(2, selecedindex).Value
            Dim Hgt As Double = Allday_gridview(3, selecedindex).Value

            Dim apiurl As String = "https://rinex-api.alldayrtk.com.au/Get.Files"
            Dim yearstr = Form1.t_start.Year.ToString
            ' Two-digit year used to match RINEX 2 extensions: 2024 gives "24", so names like
            ' .24O, .24n and .24g.
            Dim yearY = yearstr.Chars(2) & yearstr.Chars(3)

            Try
                Dim startinfo As ProcessStartInfo = New ProcessStartInfo
                startinfo.FileName = Application.StartupPath & "\bin\7z.exe"
                startinfo.WindowStyle = ProcessWindowStyle.Hidden

                If Not My.Computer.FileSystem.DirectoryExists(Form1.cors_dir & "_AlldayRTK") Then
                    System.IO.Directory.CreateDirectory(Form1.cors_dir & "_AlldayRTK")
                Else
                    Dim di As New IO.DirectoryInfo(Form1.cors_dir & "_AlldayRTK")
                    Dim aryfis() As IO.FileInfo = di.GetFiles("*.*")
                    Dim fi As String
                    Dim fList As String()
                    fList = (From f In aryfis
                         Select f.FullName).ToArray
                    For Each fi In fList
                        Kill(fi)
                    Next
                End If
                ' The hourly product is tried first, and the daily one only when the hourly
                ' request returns a status other than OK. The daily result is not checked. If both
                ' fail, no cors.zip exists because the folder was emptied, and the "*.*D" check
                ' below reports that no observation file was found.
                If Not DownloadAllDayFile(apiurl, Form1.cors_dir & "_AlldayRTK\cors.zip", "Hourly", stname, datetime1, datetime2) Then
                    DownloadAllDayFile(apiurl, Form1.cors_dir & "_AlldayRTK\cors.zip", "Daily", stname, datetime1, datetime2)
                End If
                ' 7z's "e" command extracts without folder paths, so every file lands flat in the
                ' same folder that the wildcards below search. The -o switch takes the quoted path
                ' with no space.
                startinfo.Arguments = "e " & Chr(34) & (Form1.cors_dir & "_AlldayRTK\cors.zip") & Chr(34) & " -o" & Chr(34) & (Form1.cors_dir & "_AlldayRTK") & Chr(34)
                Process.Start(startinfo).WaitForExit()
                Dim dirInfo As System.IO.DirectoryInfo
                Dim fleInfo() As System.IO.FileInfo
                Dim Info As System.IO.FileInfo
                dirInfo = New IO.DirectoryInfo(Form1.cors_dir & "_AlldayRTK")
                ' Hatanaka-compressed observation files end in D, such as ".24D". If there are
                ' none, the function stops before any Form1 state is changed.
                fleInfo = dirInfo.GetFiles("*.*D")
                If fleInfo.Count = 0 Then
                    MessageBox.Show("There is no observation file in the selected station.", "Warning")
                    download_allday.Enabled = True
                    Exit Sub
                End If
                For Each Info In fleInfo

                    Dim crx As String = "bin\crx2rnx.exe " & Chr(34) & Info.FullName & Chr(34)

                    ' A window style of 0 hides the console and True waits for it to finish, so
                    ' each decompressed O file exists before the cleanup loop runs.
                    CreateObject("Wscript.shell").Run(crx, 0, True)
                Next

                fleInfo = dirInfo.GetFiles("*.*")

                For Each Info In fleInfo
                    ' Keeps only the zip, files containing ".yyO" and names containing "brdc";
                    ' everything else is deleted, including the D sources. String.Contains is
                    ' case-sensitive, so only the upper-case O matches here.
                    If (Info.Name.Contains(".zip") Or Info.Name.Contains("." & yearY & "O") Or Info.Name.Contains("brdc")) = False Then
                        Kill(Info.FullName)
                    End If

                Next
                Label1.Visible = False

                enter_base_coords_chk.Checked = True
                Form1.process.Enabled = True

                N_cs.Text = Nlat
                E_cs.Text = Elon
                H_cs.Text = Hgt
                BaseHeight.Text = "0"
                ' Base input is a quoted wildcard over the whole folder, and navigation input is
                ' two quoted wildcards for the yy n and yy g files.
                Form1.base_rinex = Chr(34) & Form1.cors_dir & "_AlldayRTK\*" & Chr(34)
                Form1.nav_rinex = Chr(34) & Form1.cors_dir & "_AlldayRTK\*." & yearY & "n" & Chr(34) & " " & Chr(34) & Form1.cors_dir & "_AlldayRTK\*." & yearY & "g" & Chr(34)
                Form1.is_nav = True
                Form1.base_time_labl.Text = Form1.time_label_gps.Text

                MessageBox.Show("Successfully downloaded the correction data. You can now proceed with the next step.", "Success")
                Form1.base_btn.BackgroundImage = My.Resources.gbtn
                Try
                    Dim foundrnxh As Boolean = False
                    ' Observation files are read after the success message. Each matching file
                    ' that has an antenna line sets anttype and calls find_apc, so the last such
                    ' file wins, while rnx_header_wgs runs once for the first matching file.
                    For Each foundFile As String In My.Computer.FileSystem.GetFiles(Form1.cors_dir & "_AlldayRTK")
                        If foundFile.Contains(yearY & "O") Then
                            Dim lineread As StreamReader
                            Dim line As String
                            lineread = My.Computer.FileSystem.OpenTextFileReader(foundFile)
                            While lineread.Peek <> -1
                                line = lineread.ReadLine
                                If line.Contains("ANT # / TYPE") Then
                                    While InStr(line, "  ") <> 0
                                        line = Replace(line, "  ", " ")
                                    End While
                                    ' After runs of spaces collapse to one, a line "12345 ABC123
                                    ' NONE ANT # / TYPE" splits into "12345", "ABC123", "NONE" and
                                    ' so on, giving anttype "ABC123,NONE".
                                    Dim anttyp As String() = line.Split(" ")
                                    anttype = anttyp(1) & "," & anttyp(2)
                                    find_apc()
                                    Exit While
                                End If
                            End While
                            lineread.Close()

                            If foundrnxh = False Then
                                rnx_header_wgs(foundFile)
                                foundrnxh = True
                            End If

                        End If
                    Next
                Catch ex As Exception
                    getcors_btn.Enabled = True
                    Label1.Visible = False
                    download_allday.Enabled = True
                End Try

                Me.Close()
            Catch ex As Exception
                download_allday.Enabled = True
                Label1.Visible = False
                MessageBox.Show("Unable to download corrections for this station, please try again later.", "Info")
            End Try
        End If

        download_allday.Enabled = True

    End Sub
    ''' <summary>
    ''' Returns True only when .NET reported no SSL policy errors. ServicePointManager is
    ''' process-wide, so this callback applies to every later HTTPS request in the process.
    ''' </summary>
    Function AcceptValidCertificates(ByVal sender As Object, ByVal certification As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Returns 0 on success and -1 on any exception. With a non-OK status, stationslist stays
    ''' empty, the copy loop runs 0 to -1 and does nothing, and Rows(0) on the empty grid throws.
    ''' That is how a rejected token becomes -1.
    ''' </summary>
    Function getst_list(ByVal url As String)
        Dim client = New RestClient(url)
        Dim request = New RestRequest(Method.POST)
        request.Timeout = 10000
        request.AddHeader("Content-Type", "application/json")
        request.AddHeader("cache-control", "no-cache")

        request.AddHeader("Authorization", "Bearer " & allday_api.Text)
        ' The site-list request sends an empty sites array as its JSON body.
        request.AddJsonBody(New With {.sites = New Object() {}}) 'empty list for sending post request

        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf AcceptValidCertificates

        Dim stationslist As New ArrayList
        Try
            Dim response = client.Execute(request)
            Dim temp = response.Content 'raw content as string

            If response.StatusCode = HttpStatusCode.OK Then
                Dim json_serializer As JavaScriptSerializer = New JavaScriptSerializer()
                Dim sites = json_serializer.Deserialize(Of Object())(temp)

                For i = 0 To sites.length - 1
                    ' JavaScriptSerializer yields each site as a dictionary, so a missing id, lat,
                    ' lng or height key throws and the whole call returns -1.
                    Dim station_info As String() = {sites(i)("id").ToString, sites(i)("lat").ToString, sites(i)("lng").ToString, sites(i)("height").ToString}
                    stationslist.Add(station_info)
                Next
            End If

            Dim dist_km As New Double
            Dim rover_lat_rad As New Double
            Dim rover_lng_rad As New Double
            ' rover_cords holds longitude at index 0 and latitude at index 1. Degrees become
            ' radians by multiplying by 3.1415 and dividing by 180.
            rover_lat_rad = (Form1.rover_cords(1) * 3.1415) / 180
            rover_lng_rad = (Form1.rover_cords(0) * 3.1415) / 180

            Dim statdis As New System.Data.DataTable
            statdis.Columns.Add("C1", GetType(String))
            statdis.Columns.Add("C2", GetType(Double))
            statdis.Columns.Add("C3", GetType(Double))
            statdis.Columns.Add("C4", GetType(Double))
            statdis.Columns.Add("C5", GetType(Double))
            If Allday_gridview.Rows.Count <> 0 Then
                Allday_gridview.Rows.Clear()
            End If
            For n = 0 To stationslist.Count - 1
                Dim st_lat As New Double
                Try
                    ' A latitude that fails to parse ends the whole loop, so it and every later
                    ' station are left out, not just this one.
                    st_lat = Double.Parse(stationslist(n)(1))
                Catch ex As Exception
                    Exit For
                End Try

                Dim st_lat_rad As New Double
                st_lat_rad = (st_lat * 3.1415) / 180
                Dim st_lng_rad As New Double
                Dim st_lng As New Double
                st_lng = Double.Parse(stationslist(n)(2))
                st_lng_rad = (st_lng * 3.1415) / 180

                ' Spherical law of cosines with a radius of 6371000 m, divided by 1000 to give
                ' kilometres. The same point gives Acos(1) = 0 km, and two points one degree apart
                ' on one meridian give about 111.2 km.
                dist_km = 6371000 * Math.Acos(Math.Sin(st_lat_rad) * Math.Sin(rover_lat_rad) + Math.Cos(st_lat_rad) * Math.Cos(rover_lat_rad) * Math.Cos(st_lng_rad - rover_lng_rad)) / 1000


                dist_km = Math.Round(dist_km, 2, MidpointRounding.AwayFromZero)
                Dim c1 As String = stationslist(n)(0)
                Dim c2 As String = stationslist(n)(1)
                Dim c3 As String = stationslist(n)(2)
                Dim c4 As String = stationslist(n)(3)

                ' The string coordinates go into Double columns and are converted by the
                ' DataTable; the distance sits in C5, the column sorted below.
                statdis.Rows.Add(c1, c2, c3, c4, dist_km)


            Next

            SortGridView.DataSource = statdis


            ' Sorting on column index 4 reorders the grid's rows by distance, and reading by row
            ' index afterwards returns them nearest first.
            SortGridView.Sort(SortGridView.Columns(4), System.ComponentModel.ListSortDirection.Ascending)
            SortGridView.Update()
            'read the nearest base stations
            Dim rownb As Integer
            ' Copies rows 0 to 10, which are the 11 nearest stations after the sort, or all of them when
            ' there are fewer.
            For rownb = 0 To Math.Min(10, statdis.Rows.Count - 1)
                Allday_gridview.Rows.Add(New String() {SortGridView(0, rownb).Value, SortGridView(1, rownb).Value, SortGridView(2, rownb).Value, SortGridView(3, rownb).Value, SortGridView(4, rownb).Value})
            Next
            Allday_gridview.Rows(0).Selected = True

            download_allday.Enabled = True

        Catch ex As Exception
            Return -1

        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Posts the product type, the RINEX version string, the start and end times and a one-site
    ''' array. On OK, the raw response bytes overwrite cors.zip in the folder get_alldayfile
    ''' extracts from. Returns True only for status OK.
    ''' </summary>
    Function DownloadAllDayFile(ByVal url As String, ByVal path As String, ByVal type As String, ByVal site As String, ByVal startTime As String, ByVal endTime As String)

        Dim client = New RestClient(url)
        Dim request = New RestRequest(Method.POST)
        request.Timeout = 10000
        request.AddHeader("Content-Type", "application/json")
        request.AddHeader("cache-control", "no-cache")

        request.AddHeader("Authorization", "Bearer " & allday_api.Text)
        request.AddJsonBody(New With {.type = type, .version = "v2.11", .start_time = startTime, .end_time = endTime, .sites = New String() {site}})

        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf AcceptValidCertificates

        Dim response = client.Execute(request)


        If response.StatusCode = HttpStatusCode.OK Then
            File.WriteAllBytes(Form1.cors_dir & "_AlldayRTK\cors.zip", response.RawBytes)

            Return True
        Else
            Return False
        End If

    End Function

    Private Sub download_allday_Click(sender As Object, e As EventArgs) Handles download_allday.Click
        Call get_alldayfile()


    End Sub

    ''' <summary>
    ''' Lists stations and then saves the token. A -1 result shows a message chosen by the trimmed
    ''' token's length: exactly 64 characters gets the longer text.
    ''' </summary>
    Private Sub show_allday_lst_Click(sender As Object, e As EventArgs) Handles show_allday_lst.Click
        Try
            show_allday_lst.Enabled = False
            Dim apiurl As String = "https://rinex-api.alldayrtk.com.au/List.Sites"

            If getst_list(apiurl) = -1 Then
                If allday_api.Text.Trim.Length = 64 Then
                    MessageBox.Show("Invalid API token. It looks like you are using a legacy AllDayRTK API Key. Please contact Position Partners and request an API Token to continue using this service.", "Warning")
                Else
                    MessageBox.Show("Invalid API token.", "Warning")
                End If

                show_allday_lst.Enabled = True
                download_allday.Enabled = True

                Exit Sub
            End If

            Dim AllDayfile As StreamWriter
            ' Opened with append False, so api.lst is overwritten and holds only the last token
            ' that produced a list.
            AllDayfile = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\api.lst", False)
            AllDayfile.Write(allday_api.Text) 'this the api key
            AllDayfile.Close()


            show_allday_lst.Enabled = True
            download_allday.Enabled = True

            Allday_gridview.Rows(0).Selected = True
        Catch ex As Exception
            show_allday_lst.Enabled = True
            MessageBox.Show(ex.Message, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Converts one chosen Hatanaka file with crx2rnx, unless its folder already has an observation
    ''' file with the same base name.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        OpenFileDialog1.Filter = "Compressed Rinex Files|*.*d"
        Form1.graph_box.Visible = False
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Try

                Dim rnxfile = OpenFileDialog1.FileName
                Dim rnxfName = Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName)
                Dim rnxpath = Path.GetDirectoryName(Path.GetFullPath(OpenFileDialog1.FileName))
                Dim crx = "bin\crx2rnx.exe " & Chr(34) & rnxfile & Chr(34)
                ' The doubled braces give a literal {2}, so a file named site1230.24d yields the
                ' pattern "site1230\.\d{2}o", which matches site1230.24o. Regex.Escape keeps dots
                ' or other symbols in the name literal.
                If FileHelper.FileExists(rnxpath, $"{Regex.Escape(rnxfName)}\.\d{{2}}o") = False Then
                    Button1.Text = "Converting..."
                    Button1.Enabled = False
                    CreateObject("Wscript.shell").Run(crx, 0, True)
                    MessageBox.Show("Successfully converted to rinex file", "Success")

                    Button1.Text = "Compressed rinex to rinex"

                    Button1.Enabled = True
                Else
                    MessageBox.Show("This file already converted to rinex")
                End If

            Catch ex As Exception
                MessageBox.Show("Unable to convert this file", "Error")
                Button1.Text = "Compressed rinex to rinex"
                Button1.Enabled = True

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Converts a chosen UBX log with convbin, skipping it when a matching two-digit-year
    ''' observation file already exists.
    ''' </summary>
    Private Sub ubx2rnx_Click(sender As Object, e As EventArgs) Handles ubx2rnx.Click
        OpenFileDialog1.Filter = "UBX File|*.UBX"
        Form1.graph_box.Visible = False

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Try

                Dim rnxfile = OpenFileDialog1.FileName
                Dim rnxfName = Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName)
                Dim rnxpath = Path.GetDirectoryName(Path.GetFullPath(OpenFileDialog1.FileName))
                ' convbin's options set RINEX version 3.03 and UBX input, and add leap seconds,
                ' SNR, Doppler and ionosphere data to the output.
                Dim ubx = "bin\convbin.exe " & Chr(34) & rnxfile & Chr(34) & " -v 3.03 -r ubx -ol -os -od -oi"
                If FileHelper.FileExists(rnxpath, $"{Regex.Escape(rnxfName)}\.\d{{2}}o") = False Then
                    ubx2rnx.Text = "Converting..."
                    ubx2rnx.Enabled = False
                    CreateObject("Wscript.shell").Run(ubx, 0, True)

                    Dim di As New IO.DirectoryInfo(rnxpath)
                    Dim aryfis() As IO.FileInfo = di.GetFiles("*.*")
                    Dim fi As String
                    Dim fList As String()
                    fList = (From f In aryfis
                         Select f.FullName).ToArray
                    For Each fi In fList
                    Next
                    MessageBox.Show("Successfully converted to rinex file", "Success")

                    ubx2rnx.Text = "UBX to rinex"

                    ubx2rnx.Enabled = True
                Else
                    MessageBox.Show("This file already converted to rinex")
                End If

            Catch ex As Exception
                MessageBox.Show("Unable to convert this file", "Error")
                ubx2rnx.Text = "UBX to rinex"
                ubx2rnx.Enabled = True

            End Try
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens a fixed web address with the system's default handler for links.
        System.Diagnostics.Process.Start("https://app.makeitaccurate.com/app")
    End Sub
End Class
