Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports RestSharp
Imports DotSpatial.Projections.Geographic
Imports Newtonsoft.Json
Partial Public Class Base_station_frm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Antenna type string taken from tokens 1 and 2 of an observation header's "ANT # / TYPE"
    ''' line, joined with a comma, and set just before each call to find_apc.
    ''' </summary>
    Dim anttype As String
    ''' <summary>
    ''' URL scheme used to build every service request in this form. It is Public Shared, so code
    ''' outside this form can change the scheme for all requests.
    ''' </summary>
    Public Shared htp As String = "https"

    ''' <summary>
    ''' Fetches base-station corrections for the rover's time window in four steps: log in, find the
    ''' nearest station, list its data files, then download and unzip each file into cors_dir &amp;
    ''' "_CORS". Afterwards it fills the base-coordinate boxes and reads the antenna height from the
    ''' downloaded observation headers. It returns Nothing if login fails, -1 on cancel, empty
    ''' results or any caught error, and 0 on success; only the success path closes the form.
    ''' Get_cors_btn is disabled for the whole run and re-enabled on every exit except success.
    ''' </summary>
    Private Function get_cors()
        ' The station position later written into N_cs/E_cs/H_cs is geographic with an ellipsoidal
        ' height, so the coordinate settings are switched to WGS84 and "Ellipsoid" before anything
        ' is fetched.
        CS_form.wgs84_radio.Checked = True
        CS_form.datum_text.Text = "Ellipsoid"
        Form1.geoid_name = "Ellipsoid"
        Form1.Projection = "WGS"
        Form1.Custom_CS = False
        dd.Checked = True
        Get_cors_btn.Enabled = False
        Dim args As String() = {""}
        Dim zipPath = ""
        Dim uname As String
        Dim pword As String
        Dim site_id As Integer
        Try
            Leica.Program.Main(args)
        Catch ex As WellarelException
            MessageBox.Show(ex.Message)
            Get_cors_btn.Enabled = True
            Return Nothing
        Catch ex As Exception
            MessageBox.Show("Sorry, an unexpected error occurred. Please try again later.")
            Get_cors_btn.Enabled = True
            Return Nothing
        End Try
        uname = Leica.Program.apit
        pword = Leica.Program.stok
        Dim zulu_tz As String
        Dim station As String()
        ' Both bounds are formatted as "yyyy-MM-dd HH:mm:ss", then the space becomes "T" and a "Z"
        ' is appended. The times are not converted, so t_start and t_end are sent as if they were
        ' already UTC.
        zulu_tz = Format(Form1.t_start, "yyyy-MM-dd HH:mm:ss")
        zulu_tz = zulu_tz & "Z"
        Dim stop_zulu As String = Format(Form1.t_end, "yyyy-MM-dd HH:mm:ss")
        zulu_tz = zulu_tz.Replace(" ", "T")
        Dim ew_zulu = stop_zulu
        Dim utmzne = " "
        ew_zulu = ew_zulu.Replace(" ", "T")
        Dim source(1) As Double
        Dim target(0) As Double
        Dim new_s(2) As Double
        Dim site_name As String = ""
        ew_zulu = ew_zulu + "Z"
        Dim lon As Double = Form1.rover_cords(0)
        Dim lat As Double = Form1.rover_cords(1)
        Dim slon, slat, sheight As Double
        Try
            ' Asks for sites that hold data over the whole window, searching around the rover's
            ' latitude and longitude with radiusOfInterest=300000.
            Dim xposurl As String = htp & "://" & Leica.Program.XposHostname & "/xpos/api/Sites/nearest/withData?startTime=" & zulu_tz & "&endTime=" & ew_zulu & "&latitude=" & lat.ToString & "&Longitude=" & lon.ToString & "&radiusOfInterest=300000"
            Try
                station = getsite(xposurl, uname, pword)
            Catch ex As WellarelException
                MessageBox.Show(ex.Message)
                Get_cors_btn.Enabled = True
                Return -1
            End Try
            ' getsite returns an empty array when the service answers "[]", which is reported here
            ' as no available station.
            If station Is Nothing Or station.Length = 0 Then
                MessageBox.Show("There is no base station data available for this site at this moment.", "Info")
                Get_cors_btn.Enabled = True
                Return -1
            End If
            ' getsite fixes the order of the fields: 0 is the site id, 1 the name, 2 the
            ' longitude, 3 the latitude and 4 the height.
            Integer.TryParse(station(0), site_id)
            site_name = station(1)
            Double.TryParse(station(2), slon)
            Double.TryParse(station(3), slat)
            Integer.TryParse(station(0), site_id)
            Double.TryParse(station(4), sheight)
            If Country_lst.SelectedItem.ToString.Contains("Australia") Then
                Dim zns, prjs, zne As String
                Dim point(0) As Double
                source(1) = slat
                source(0) = slon
                point(0) = sheight
                zns = Form1.get_utm_zone(slat, slon)
                prjs = "+proj=utm +zone=" & zns & " +south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
                Dim res = Form1.to_projected(prjs, source, point)
                source(0) = res(0)
                source(1) = res(1)
                zne = "+proj=utm +zone=" & zns & " +south +ellps=GRS80 +towgs84=-0.06155,0.01087,0.04019,-0.0394924,-0.0327221,-0.0328979,9.994e-3 +units=m +no_defs"
                res = Form1.to_geographic(zne, source, point)
                source(0) = res(0)
                source(1) = res(1)
                point(0) = res(2)

                station(2) = source(0).ToString
                station(3) = source(1).ToString
                station(4) = point(0).ToString
            End If
            If slat < 0 Then
                utmzne = " +south "
            Else
                utmzne = " "
            End If
            Dim zn = Form1.get_utm_zone(lat, lon)
            Dim prj = "+proj=utm +zone=" & zn & utmzne & "+ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs"
            source(0) = lon
            source(1) = lat
            ' This height is passed to the projection but never read back; only the easting and
            ' northing are used.
            target(0) = 100
            Dim res1 As Double() = Form1.to_projected(prj, source, target)
            lon = res1(0)
            lat = res1(1)
            source(0) = slon
            source(1) = slat
            Dim res2 As Double() = Form1.to_projected(prj, source, target)
            slon = res2(0)
            slat = res2(1)
            ' Plain Euclidean distance in UTM metres, divided by 1000 to get km. For example, 3000
            ' m east and 4000 m north give sqrt(9e6+1.6e7)=5000 m, which is 5 km. The ".##" format
            ' has no forced leading digit, so 0.25 km shows as ".25".
            Dim dist As Double = Math.Sqrt(((slon - lon) * (slon - lon)) + ((slat - lat) * (slat - lat))) / 1000.0
            Dim dist_str As String = dist.ToString(".##")
            Dim xposurlid As String = htp & "://" & Leica.Program.XposHostname & String.Format("/xpos/api/rinex/zulu/{0}?startTime=", site_id) & zulu_tz & "&endTime=" & ew_zulu
            Dim file_ids As New ArrayList
            ' The user sees the station name and distance. Cancel aborts with -1, and only OK goes
            ' on to request the file list.
            Dim messd As Integer = MessageBox.Show("Nearest base station is " & site_name & " and located at " & dist_str & " km range. Press Ok to receive the correction data.", "Info", MessageBoxButtons.OKCancel)
            If messd = DialogResult.Cancel Then
                Get_cors_btn.Enabled = True
                Return -1
            ElseIf messd = DialogResult.OK Then
                Label1.Visible = True
                Try
                    ' Errors are only reported here. file_ids then stays an empty list, so the
                    ' Count check below turns any failure into a -1 return.
                    file_ids = getfileid(xposurlid, uname, pword)
                Catch ex As WellarelException
                    MessageBox.Show(String.Format("Sorry, SmartNet reported the following error when requesting the correction data: ""{0}""", ex.Message))
                Catch ex As Exception
                    MessageBox.Show("Sorry, an error occurred when requesting the correction data. Please try again later.")
                End Try
                If file_ids.Count = 0 Then
                    Label1.Visible = False
                    Get_cors_btn.Enabled = True
                    Return -1
                End If
                ' Each file id is downloaded to a zip named after its index (0.zip, 1.zip, ...) in
                ' the shared _CORS folder. getfile then extracts it into that same folder.
                For fls As Integer = 0 To file_ids.Count - 1
                    Dim xposurlfl As String = htp & "://" & Leica.Program.XposHostname & String.Format("/xpos/api/downloads/rinex/zulu/{0}", file_ids(fls))
                    zipPath = Form1.cors_dir & "_CORS\" & fls.ToString() & ".zip"
                    If Not My.Computer.FileSystem.DirectoryExists(Form1.cors_dir & "_CORS") Then
                        Directory.CreateDirectory(Form1.cors_dir & "_CORS")
                    End If
                    ' A zip that already exists at this index counts as an earlier download.
                    ' Choosing OK deletes every file in _CORS before downloading again, so the
                    ' folder holds only data from this run.
                    If My.Computer.FileSystem.FileExists(zipPath) Then
                        Dim messd1 As Integer = MessageBox.Show("Corrections already downloaded, would you like to receive them again?", "Info", MessageBoxButtons.OKCancel)
                        If messd1 = DialogResult.Cancel Then
                            Label1.Visible = False
                            Get_cors_btn.Enabled = True
                            Return -1
                        ElseIf messd1 = DialogResult.OK Then
                            Get_cors_btn.Enabled = False
                            Dim di As New IO.DirectoryInfo(Form1.cors_dir & "_CORS")
                            Dim aryFi As IO.FileInfo() = di.GetFiles("*.*")
                            Dim arrFiles = (From fi1 In aryFi Select fi1.FullName).ToArray
                            For Each FoundFile As String In arrFiles
                                Kill(FoundFile)
                            Next FoundFile
                            getfile(xposurlfl, uname, pword, zipPath)
                        End If
                    Else
                        getfile(xposurlfl, uname, pword, zipPath)
                    End If
                Next
            End If
        Catch ex As Exception
            Label1.Visible = False
            Get_cors_btn.Enabled = True
            Return -1
        End Try
        Label1.Visible = False
        Get_cors_btn.Enabled = True

        ' The service's site coordinates become the base position: station(3) as north, station(2)
        ' as east and station(4) as height. The antenna height is reset to 0 until a DELTA H/E/N
        ' header line supplies one below.
        enter_base_coords_chk.Checked = True
        Form1.process.Enabled = True
        N_cs.Text = station(3)
        E_cs.Text = station(2)
        H_cs.Text = station(4)
        BaseHeight.Text = "0"
        ' The base input is a quoted wildcard over the whole _CORS folder. The navigation input is
        ' two quoted wildcards, for files ending in n and in g.
        Form1.base_rinex = Chr(34) & Form1.cors_dir & "_CORS\*" & Chr(34)
        Form1.nav_rinex = Chr(34) & Form1.cors_dir & "_CORS\*.*n" & Chr(34) & " " & Chr(34) & Form1.cors_dir & "_CORS\*.*g" & Chr(34)
        Form1.is_nav = True

        Form1.base_time_labl.Text = Form1.time_label_gps.Text
        MessageBox.Show("Successfully downloaded the correction data. You can now proceed with the next step.", "Success")

        Form1.base_btn.BackgroundImage = My.Resources.gbtn
        ' Only files whose names match "." followed by two digits and "o" are scanned, which
        ' selects RINEX-style observation files.
        For Each foundFile As String In FileHelper.GetFiles(String.Format("{0}_CORS", Form1.cors_dir), "\.\d{2}o")
            Dim reader = My.Computer.FileSystem.OpenTextFileReader(foundFile)
            Do While reader.Peek <> -1
                Dim line As String = reader.ReadLine()
                If line.Contains("ANT # / TYPE") Then
                    ' Runs of spaces are collapsed one pair at a time until none remain. After
                    ' that, a split on a single space yields one token per header field.
                    Do While InStr(line, "  ")
                        line = Replace(line, "  ", " ")
                    Loop
                    Dim tk() As String = line.Split(" ")
                    anttype = tk(1) & "," & tk(2)
                    find_apc()
                End If
                If line.Contains("DELTA H/E/N") Then
                    Do While InStr(line, "  ")
                        line = Replace(line, "  ", " ")
                    Loop
                    ' The first token after the split becomes the base antenna height. Exit Do
                    ' then stops reading this file, so header lines after the first DELTA H/E/N
                    ' line are not examined.
                    Dim hh = Double.Parse(line.Split(" ")(1))
                    BaseHeight.Text = hh
                    Exit Do
                End If
            Loop
            reader.Close()
        Next
        Me.Close()
        Return 0
    End Function
    ''' <summary>
    ''' Sends an authenticated GET with the client value in X-SDC-Client and the auth value in
    ''' X-SDC-Auth, then reads the JSON site list. It returns {id, name, longitude, latitude,
    ''' height} as strings from the first array element only, or a zero-length array when the body
    ''' is exactly "[]". Any failure, including a missing key, is rethrown as a WellarelException
    ''' with a fixed message.
    ''' </summary>
    Public Function getsite(ByVal url As String, ap As String, st As String)
        Dim results(-1) As String
        Dim myHttpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
        myHttpWebRequest.Headers.Add("X-SDC-Client", ap)
        myHttpWebRequest.Headers.Add("X-SDC-Auth", st)
        myHttpWebRequest.ServicePoint.SetTcpKeepAlive(True, 1000, 5000)
        myHttpWebRequest.ContentType = "application/json"
        myHttpWebRequest.Method = "GET"
        myHttpWebRequest.KeepAlive = True
        ' The timeout is 30000 ms, so a request with no answer after 30 seconds fails into the
        ' catch below.
        myHttpWebRequest.Timeout = 30000
        Dim id As Integer = 0
        Try
            Dim response As WebResponse = myHttpWebRequest.GetResponse()
            Using receiveStream As Stream = response.GetResponseStream()
                Dim readStream As New StreamReader(receiveStream)
                Dim myjson As String = readStream.ReadToEnd
                readStream.Close()
                response.Close()
                If Not myjson = "[]" Then
                    Dim Jss As New System.Web.Script.Serialization.JavaScriptSerializer
                    Dim dic As Object = Jss.Deserialize(Of Object)(myjson)
                    id = dic(0)("siteId")
                    Dim sitename As Object = dic(0)("siteName")
                    Dim longi As Object = dic(0)("longitude")
                    Dim lati As Object = dic(0)("latitude")
                    Dim height As Object = dic(0)("height")
                    results = {id.ToString, sitename.ToString, longi.ToString, lati.ToString, height.ToString}
                End If
                Return results
            End Using
        Catch xe As Exception
            Throw New WellarelException("An error occurred locating SmartNet stations")
        End Try
    End Function
    ''' <summary>
    ''' Requests the data files for one site and time window. The JSON body must be an object whose
    ''' "files" array holds elements with a "fileId", and the ids are returned in the service's
    ''' order. A 403 is rethrown as a WellarelException carrying the HTTP status description, which
    ''' get_cors shows to the user. Other web errors propagate unchanged.
    ''' </summary>
    Public Function getfileid(ByVal url As String, ap As String, st As String)
        Dim myHttpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
        myHttpWebRequest.Headers.Add("X-SDC-Client", ap)
        myHttpWebRequest.Headers.Add("X-SDC-Auth", st)
        myHttpWebRequest.ServicePoint.SetTcpKeepAlive(True, 1000, 5000)
        myHttpWebRequest.ContentType = "application/json"
        myHttpWebRequest.Method = "GET"
        myHttpWebRequest.KeepAlive = True
        myHttpWebRequest.Timeout = 30000
        Dim results As New ArrayList

        Try
            Using response As WebResponse = myHttpWebRequest.GetResponse()
                Using receiveStream As Stream = response.GetResponseStream()
                    Dim readStream As New StreamReader(receiveStream)
                    Dim myjson As String = readStream.ReadToEnd
                    readStream.Close()
                    response.Close()
                    Dim Jss As New System.Web.Script.Serialization.JavaScriptSerializer
                    Dim files As Object = Jss.Deserialize(Of Dictionary(Of String, Object()))(myjson)("files")
                    For i2 As Integer = 0 To files.length - 1
                        Dim f_id As Object = files(i2)("fileId")
                        results.Add(f_id)
                    Next i2
                End Using
            End Using

        Catch ex As WebException

            Dim httpRes As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
            If httpRes IsNot Nothing AndAlso httpRes.StatusCode = HttpStatusCode.Forbidden Then
                Throw New WellarelException(httpRes.StatusDescription)
            Else
                Throw ex
            End If
        End Try
        Return results
    End Function
    ''' <summary>
    ''' Streams one download into the file saveas in 4096-byte chunks, overwriting any file of that
    ''' name, then extracts the zip into the _CORS folder. On any failure it shows a generic message
    ''' and rethrows. The ArrayList it returns is always empty.
    ''' </summary>
    Public Function getfile(ByVal url As String, ap As String, st As String, saveas As String)
        Dim myHttpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
        myHttpWebRequest.Headers.Add("X-SDC-Client", ap)
        myHttpWebRequest.Headers.Add("X-SDC-Auth", st)
        myHttpWebRequest.ServicePoint.SetTcpKeepAlive(True, 1000, 5000)
        myHttpWebRequest.ContentType = "application/json"
        myHttpWebRequest.Method = "GET"
        myHttpWebRequest.KeepAlive = True
        myHttpWebRequest.Timeout = 30000
        Dim results As New ArrayList
        Dim totalSize As Int32
        Try
            Dim length As Int64 = myHttpWebRequest.GetResponse().ContentLength

            Using response As WebResponse = myHttpWebRequest.GetResponse(), WriteStream As New FileStream(saveas, FileMode.Create)
                Do
                    ' Read data (up to 4k) from the stream
                    Dim bytes As Byte()
                    ReDim bytes(4095)
                    Dim nSize As Int32 = response.GetResponseStream().Read(bytes, 0, bytes.Length)
                    totalSize += nSize

                    ' Read returns 0 only at the end of the stream, which ends the copy loop.
                    If nSize = 0 Then
                        Exit Do
                    End If

                    WriteStream.Write(bytes, 0, nSize)
                Loop
                response.GetResponseStream().Close()
                WriteStream.Close()
            End Using
            ' The zip is extracted into the same folder that holds the other downloads. If an
            ' entry name already exists there, this call throws, and the error goes to the catch
            ' below.
            ZipFile.ExtractToDirectory(saveas, Form1.cors_dir & "_CORS\")
        Catch ex As Exception
            MessageBox.Show("Sorry, an error occurred when downloading the correction data. Please try again later.")
            Throw
        End Try
        Return results
    End Function
    ''' <summary>
    ''' Checks the inputs, resolves the service host for the chosen country, optionally remembers
    ''' the credentials, and then runs get_cors. Nothing happens if either the user name or the
    ''' password is empty.
    ''' </summary>
    Private Sub Get_cors_btn_Click(sender As Object, e As EventArgs) Handles Get_cors_btn.Click
        Dim countries As String() = IO.File.ReadAllLines(Application.StartupPath & "\cnts.lst")
        If Country_lst.SelectedIndex < 0 Then
            MessageBox.Show("Please select your country.")
            Exit Sub
        End If
        ' The phase-centre value must be numeric and no more than 0.5 (metres). For example, 0.12
        ' passes and 12 is rejected.
        If Not IsNumeric(apc_text.Text) OrElse apc_text.Text > 0.5 Then
            MessageBox.Show("Invalid phase center, the phase center must be entered in meters.")
            Exit Sub
        End If
        If Not Country_lst.SelectedItem Is Nothing Then
            ' The host is taken from the line two above the first line of cnts.lst that contains
            ' the country name. It is the text after the first ":" with commas, quotes and spaces
            ' removed, so a line like  "host": "abc", gives abc.
            For i = 0 To countries.Count - 1
                If countries(i).Contains(Country_lst.SelectedItem.ToString) Then
                    Leica.Program.XposHostname = countries(i - 2).Split(":")(1).Replace(",", "").Replace("""", "").Replace(Chr(34), "").Replace(" ", "")
                    Exit For
                End If
            Next
            If Not net_usr.Text = "" And Not net_pass.Text = "" Then
                ' When "remember" is checked, rem.lst is overwritten with "user,base64" where the
                ' base64 holds the password protected for the current Windows user. When it is
                ' unchecked, any saved file is deleted.
                If remem_chk.Checked Then
                    Dim remem As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\rem.lst", False)
                    remem.Write(net_usr.Text & "," & Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(net_pass.Text), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)))
                    remem.Close()
                Else
                    If My.Computer.FileSystem.FileExists(Application.StartupPath & "\rem.lst") Then
                        Kill(Application.StartupPath & "\rem.lst")
                    End If
                End If
                Leica.Program.XposUsername = net_usr.Text
                Leica.Program.XposPassword = net_pass.Text
                get_cors()
            End If
        End If
    End Sub
    Private Sub sign_up_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    End Sub
    ''' <summary>
    ''' Typing into N_cs, E_cs or H_cs clears rnx_hdr_projected, so hand-entered coordinates are no
    ''' longer marked as coming from the header. The two handlers below do the same.
    ''' </summary>
    Private Sub N_cs_KeyPress(sender As Object, e As KeyPressEventArgs) Handles N_cs.KeyPress
        If rnx_hdr_projected.Checked Then
            rnx_hdr_projected.Checked = False
        End If
    End Sub
    Private Sub E_cs_KeyPress(sender As Object, e As KeyPressEventArgs) Handles E_cs.KeyPress
        If rnx_hdr_projected.Checked Then
            rnx_hdr_projected.Checked = False
        End If
    End Sub
    Private Sub H_cs_KeyPress(sender As Object, e As KeyPressEventArgs) Handles H_cs.KeyPress
        If rnx_hdr_projected.Checked Then
            rnx_hdr_projected.Checked = False
        End If
    End Sub
    Private Sub Country_lst_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Maps an hour from 0 to 23 to the letters "a" through "x"; for example "13" gives "n". Any
    ''' other value returns "0".
    ''' </summary>
    Public Function findhour(ByVal hr As String)
        Dim hour_letter As String = "0"
        Select Case hr
            Case 0
                hour_letter = "a"
            Case 1
                hour_letter = "b"
            Case 2
                hour_letter = "c"
            Case 3
                hour_letter = "d"
            Case 4
                hour_letter = "e"
            Case 5
                hour_letter = "f"
            Case 6
                hour_letter = "g"
            Case 7
                hour_letter = "h"
            Case 8
                hour_letter = "i"
            Case 9
                hour_letter = "j"
            Case 10
                hour_letter = "k"
            Case 11
                hour_letter = "l"
            Case 12
                hour_letter = "m"
            Case 13
                hour_letter = "n"
            Case 14
                hour_letter = "o"
            Case 15
                hour_letter = "p"
            Case 16
                hour_letter = "q"
            Case 17
                hour_letter = "r"
            Case 18
                hour_letter = "s"
            Case 19
                hour_letter = "t"
            Case 20
                hour_letter = "u"
            Case 21
                hour_letter = "v"
            Case 22
                hour_letter = "w"
            Case 23
                hour_letter = "x"
        End Select
        Return hour_letter
    End Function
End Class
