Imports System.IO.Compression
Imports System.Net
Imports System.Text
Partial Public Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requests a virtual base station for the rover through a job-folder exchange over FTP. It
    ''' writes a request file and a status file, zips them, and uploads them into a folder named
    ''' after the start time. It then polls until a qc file appears, marks the job to run, and polls
    ''' again for result.zip, which it downloads, extracts and renames. An existing result.zip in
    ''' the job folder is reused without a new request. It returns 0 on success, -2 for a too-recent
    ''' flight, a wrong password or a failed reuse, and -1 otherwise.
    ''' </summary>
    Private Function getftp() As Object


        ' The output position is taken as ellipsoidal height in WGS84, so the coordinate settings
        ' are switched to match before the request.
        CS_form.wgs84_radio.Checked = True
        CS_form.datum_text.Text = "楕円体高"
        Form1.geoid_name = "楕円体高"
        Form1.Projection = "WGS"
        Form1.Custom_CS = False
        dd.Checked = True
        Get_cors_btn.Enabled = False
        Dim files() As String = {""}
        Dim home_dir As String = ""
        Dim p_lat, p_lon, elip_h As Double
        Dim t_start As String = Format(Form1.t_start, "yyyyMMdd HHmmss")
        Dim t_end As String = Format(Form1.t_end, "yyyyMMdd HHmmss")
        ' The request is refused until at least 123 minutes have passed since t_end.
        If _
        Date.Now.Subtract(Form1.t_end).TotalMinutes < 123 Then
            MessageBox.Show("着陸後少なくとも2時間はもう一度お試しください。現時点では修正データは入手できません。")
            Return -2
        End If

        ' The start time in compact form yyyyMMddHHmmss is both the job folder name on the server
        ' and the name of the local .state file.
        t_start = t_start.Replace(" ", "")
        Dim t_end_zone As String = t_end
        t_end_zone = t_end_zone.Replace(" ", "")
        Dim adj_ecef(1) As Double
        Dim stdev(0) As Double


        Dim new_ecef(2) As Double

        Try
            ' The three values from rover_ecef are written to the request file as latitude,
            ' longitude and height in that order.
            p_lat = Form1.rover_ecef(0)
            p_lon = Form1.rover_ecef(1)
            elip_h = Form1.rover_ecef(2)
            home_dir = Form1.cors_dir + "_VRS\data"
            ' Every top-level file in _VRS is deleted; the data subfolder is left alone. This
            ' cleanup is needed because ZipFile.CreateFromDirectory fails when data.zip already
            ' exists at its target path.
            If Not My.Computer.FileSystem.DirectoryExists(Form1.cors_dir + "_VRS") Then
                System.IO.Directory.CreateDirectory(Form1.cors_dir + "_VRS")
            Else
                Get_cors_btn.Enabled = False
                Dim folder As New System.IO.DirectoryInfo(Form1.cors_dir + "_VRS")
                Dim fs As System.IO.FileInfo() = folder.GetFiles("*.*")
                Dim files1 As String() = fs.Select(Function(f) f.FullName).ToArray()

                For Each file As String In files1
                    If file.Contains("vrs.18") Then
                    End If
                Next

                For Each file As String In files1

                    Kill(file)
                Next


            End If
            If Not My.Computer.FileSystem.DirectoryExists(Form1.cors_dir + "_VRS\data") Then
                System.IO.Directory.CreateDirectory(Form1.cors_dir + "_VRS\data")

            End If

            Dim writer As System.IO.StreamWriter
            ' Builds the request as numbered key lines in ASCII, overwriting any earlier file. The
            ' keys set the output format, the constellations, the user folder, the UTC start and
            ' end, the position, the region and the mode.
            writer = My.Computer.FileSystem.OpenTextFileWriter(Form1.cors_dir + "_VRS\data\analyze.ini", False, Encoding.ASCII)
            writer.Write("01,rinex" + vbNewLine)

            writer.Write("02,gps,glo" + vbNewLine)
            writer.Write("04,USER_" + juser_txt.Text + vbNewLine)
            writer.Write("06," + t_start + ",UTC" + vbNewLine)

            writer.Write("07," + t_end_zone + ",UTC" + vbNewLine)

            writer.Write("10,geo," + p_lat.ToString + "," + p_lon.ToString + "," + elip_h.ToString + vbNewLine)
            writer.Write("11,japan" + vbNewLine)
            writer.Write("12,vrs" + vbNewLine)
            writer.Close()
            Dim writer_st As System.IO.StreamWriter
            ' The status file starts with a single "1,rupload" line, ending in LF only.
            writer_st = My.Computer.FileSystem.OpenTextFileWriter(Form1.cors_dir + "_VRS\status.csv", False, Encoding.ASCII)
            writer_st.Write("1,rupload" + vbLf)

            writer_st.Close()


            ' Only the contents of _VRS\data, which is just analyze.ini, go into data.zip.
            System.IO.Compression.ZipFile.CreateFromDirectory(home_dir, Form1.cors_dir + "_VRS\data.zip") 'end compress

            ' The password is compared with the VrsPassword app setting before any FTP work.
            If Not jpass_txt.Text = System.Configuration.ConfigurationManager.AppSettings("VrsPassword") Then
                MessageBox.Show("間違ったパスワード！")
                Label16.Visible = False
                Return -2
            End If
            Label16.Visible = True
            Application.DoEvents()


            Dim jftp As New FTPClass()
            Dim found As Object

            ' A failed change into the USER_ folder ends the request with -1 and a contact
            ' message.
            jftp.login()
            Try
                jftp.chdir("USER_" + juser_txt.Text)
            Catch ex As Exception
                MessageBox.Show("ユーザー名とパスワードを取得するにはppk@support.exampleまでご連絡ください。")
                Label16.Visible = False
                Return -1

            End Try
            Dim str As String
            Dim cors_folder As New System.IO.DirectoryInfo(Form1.cors_dir)
            str = cors_folder.Name
            Try
                ' If the user folder can be listed, every entry containing a "." is deleted there.
                ' The job folder is only opened and checked for an existing result when this
                ' listing throws.
                found = jftp.getFileList("*.*")
                For Each wild In found
                    If wild.Contains(".") Then
                        jftp.deleteRemoteFile(wild)
                    End If
                Next
            Catch ex As Exception
                Try
                    jftp.chdir(t_start)
                Catch ex2 As Exception
                    jftp.mkdir(t_start)
                    jftp.chdir(t_start)

                End Try
                Try
                    found = jftp.getFileList("*.*")
                    For Each wild In found

                        ' A result.zip already present in the job folder is downloaded and used
                        ' directly, and nothing new is submitted.
                        If wild.Contains("result.zip") Then
                            jftp.close()
                            Try
                                For Each foundFile In IO.Directory.GetFiles(Form1.cors_dir + "_VRS")
                                    My.Computer.FileSystem.DeleteFile(foundFile)
                                Next
                                Dim tries As Integer = 0
                                Do
                                    download_jftp("USER_" + juser_txt.Text + "/" + t_start + "/result.zip", Form1.cors_dir + "_VRS\result.zip")
                                    Try
                                        System.IO.Compression.ZipFile.ExtractToDirectory(Form1.cors_dir + "_VRS\result.zip", Form1.cors_dir + "_VRS\")
                                        Exit Do
                                    Catch ex1 As Exception
                                        '如果文件占用则为卸载文件
                                        For Each foundFile In IO.Directory.GetFiles(Form1.cors_dir + "_VRS")
                                            My.Computer.FileSystem.DeleteFile(foundFile)
                                        Next
                                        tries = tries + 1
                                        If tries >= 5 Then Throw
                                        System.Threading.Thread.Sleep(5000)
                                        Continue Do

                                    End Try
                                Loop
                                ' Each extracted vrs.obs, vrs.nav and vrs.glo is renamed to the
                                ' same base name with the fixed extensions 18o, 18n and 18g.
                                If My.Computer.FileSystem.FileExists(Form1.cors_dir + "_VRS\vrs.obs") Then
                                    My.Computer.FileSystem.RenameFile(Form1.cors_dir + "_VRS\vrs.obs", "vrs.18o")
                                End If
                                If My.Computer.FileSystem.FileExists(Form1.cors_dir + "_VRS\vrs.nav") Then
                                    My.Computer.FileSystem.RenameFile(Form1.cors_dir + "_VRS\vrs.nav", "vrs.18n")
                                End If
                                If My.Computer.FileSystem.FileExists(Form1.cors_dir + "_VRS\vrs.glo") Then
                                    My.Computer.FileSystem.RenameFile(Form1.cors_dir + "_VRS\vrs.glo", "vrs.18g")
                                End If

                                Return 0

                            Catch ex3 As Exception
                                Return -2
                            End Try

                        End If
                    Next
                    ' A job folder without a result is cleared of every entry so the new upload
                    ' starts from an empty folder.
                    For Each wild In found
                        jftp.deleteRemoteFile(wild)
                    Next

                Catch e As Exception

                End Try
            End Try
            ' A fresh session moves through the user folder into the job folder. If the job folder
            ' does not exist, the rethrow reaches the outer catch and the call returns -1.
            Try
                jftp.close()
                jftp.login()
                jftp.chdir("USER_" + juser_txt.Text)
                jftp.chdir(t_start)
            Catch e As Exception
                Throw
            End Try

            jftp.upload(Form1.cors_dir + "_VRS\data.zip")
            jftp.upload(Form1.cors_dir + "_VRS\status.csv")

            ' An empty <start>.state file is created locally. It is uploaded to the user folder,
            ' outside the job folder, only after data.zip and status.csv are already in the job
            ' folder.
            My.Computer.FileSystem.OpenTextFileWriter(Form1.cors_dir + "_VRS\" + t_start + ".state", False).Close()
            jftp.close()
            jftp.login()
            jftp.chdir("USER_" + juser_txt.Text)
            jftp.upload(Form1.cors_dir + "_VRS\" + t_start + ".state")
            Dim ii As Integer = 0
            Dim found_qc As Boolean = False
            ' An initial wait of 650 × 100 ms, about 65 s. DoEvents is called after each sleep so
            ' the form keeps repainting.
            For w = 1 To 650
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()
            Next
            ' Each round reconnects and lists the job folder. Any entry containing "Error" ends
            ' the call with -1. Up to 400 rounds run, 12 s apart (120 × 100 ms), which is about 80
            ' minutes at most before polling stops with or without qc.zip.
            Do
                ii = ii + 1
                jftp.close()
                jftp.login()
                jftp.chdir("USER_" + juser_txt.Text)
                jftp.chdir(t_start)
                Dim dirList = jftp.getFileList("*.*")
                For Each item As String In dirList
                    If item.Contains("qc.zip") Then found_qc = True
                    If item.Contains("Error") Then
                        MessageBox.Show("エラー!ヘルプはppk@support.exampleにお問い合わせください。")
                        Label16.Visible = False
                        Return -1
                    End If

                Next
                If found_qc OrElse (ii >= 400) Then
                    Exit Do

                Else

                    For w = 1 To 120
                        System.Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    Next

                End If

            Loop

            ' This status.csv uses a relative path, so it lives in the process's current
            ' directory, not in _VRS.
            If My.Computer.FileSystem.FileExists("status.csv") Then
                My.Computer.FileSystem.DeleteFile("status.csv")
            End If

            If (found_qc = True) Then
                jftp.download("status.csv")
            End If
            ' "4, rrun" is appended to the downloaded status file, or becomes the only line if no
            ' qc.zip was found. The remote copy is then deleted and replaced with this file.
            My.Computer.FileSystem.WriteAllText("status.csv", "4, rrun" + vbLf, True, Encoding.ASCII)
            jftp.close()
            jftp.login()
            jftp.chdir("USER_" + juser_txt.Text)
            jftp.chdir(t_start)
            jftp.deleteRemoteFile("status.csv")
            jftp.upload("status.csv")
            Dim dirList1 = jftp.getFileList("*.*")

            Dim data_dir_del As String
            data_dir_del = Form1.cors_dir + "_VRS\data"

            ' Local request files are removed before the result arrives, so only extracted result
            ' files remain in _VRS.
            If IO.Directory.Exists(data_dir_del) Then
                For Each foundFile In IO.Directory.GetFiles(data_dir_del)
                    My.Computer.FileSystem.DeleteFile(foundFile)
                Next
                System.IO.Directory.Delete(data_dir_del)
            End If

            For Each foundFile In IO.Directory.GetFiles(Form1.cors_dir + "_VRS")
                My.Computer.FileSystem.DeleteFile(foundFile)
            Next
            Dim i_1 As Integer = 0
            Do

                Dim dirList = jftp.getFileList("*.*")

                ' i_1 counts listed entries across all rounds, not rounds. Waiting therefore stops
                ' once 30 entries in total have been seen without a result.zip, with 12 s between
                ' listings.
                For Each item As String In dirList
                    If item.Contains("result.zip") Then
                        jftp.close()

                        Try

                            Dim tries As Integer = 0
                            Do
                                download_jftp("USER_" + juser_txt.Text + "/" + t_start + "/result.zip", Form1.cors_dir + "_VRS\result.zip")
                                Try
                                    ' ZipFile.ExtractToDirectory fails if an entry already exists
                                    ' in the target folder. After each failure, every file in _VRS
                                    ' is deleted, and the download is retried up to 5 times, 5 s
                                    ' apart.
                                    System.IO.Compression.ZipFile.ExtractToDirectory(Form1.cors_dir + "_VRS\result.zip", Form1.cors_dir + "_VRS\")
                                    Exit Do
                                Catch ex1 As Exception
                                    '如果文件占用则为卸载文件
                                    For Each foundFile In IO.Directory.GetFiles(Form1.cors_dir + "_VRS")
                                        My.Computer.FileSystem.DeleteFile(foundFile)
                                    Next
                                    tries = tries + 1
                                    If tries >= 5 Then Throw
                                    System.Threading.Thread.Sleep(5000)
                                    Continue Do

                                End Try
                            Loop
                            If My.Computer.FileSystem.FileExists(Form1.cors_dir + "_VRS\vrs.obs") Then
                                My.Computer.FileSystem.RenameFile(Form1.cors_dir + "_VRS\vrs.obs", "vrs.18o")
                            End If
                            If My.Computer.FileSystem.FileExists(Form1.cors_dir + "_VRS\vrs.nav") Then
                                My.Computer.FileSystem.RenameFile(Form1.cors_dir + "_VRS\vrs.nav", "vrs.18n")
                            End If
                            If My.Computer.FileSystem.FileExists(Form1.cors_dir + "_VRS\vrs.glo") Then
                                My.Computer.FileSystem.RenameFile(Form1.cors_dir + "_VRS\vrs.glo", "vrs.18g")
                            End If

                            Return 0

                        Catch ex As Exception
                            Return -2
                        End Try

                    End If
                    i_1 = i_1 + 1
                Next


                If i_1 >= 30 Then
                    Exit Do
                Else

                    For w = 1 To 120
                        System.Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    Next
                End If
            Loop
            ' No result came in time: that is an error, not a success.
            Throw New TimeoutException()


            adj_ecef(0) = p_lat
            adj_ecef(1) = p_lon

            stdev(0) = 100
        Catch ex As Exception
            Get_cors_btn.Enabled = True
            Label16.Visible = False
            MessageBox.Show("エラー!ヘルプはppk@support.exampleにお問い合わせください。")
            Return -1

        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Downloads one file from the fixed FTP root, using the VrsFtpUser and VrsFtpPassword app
    ''' settings, to downloadpath, overwriting any file there. On any error it shows the message and
    ''' rethrows, so callers can count the attempt as failed.
    ''' </summary>
    Private Sub download_jftp(f As String, downloadpath As String)
        Try
            Dim request As FtpWebRequest = WebRequest.Create("ftp://ftp.vrs-service.example/JENOBA/" + f)

            request.Credentials = New NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("VrsFtpUser"), System.Configuration.ConfigurationManager.AppSettings("VrsFtpPassword"))
            request.Method = WebRequestMethods.Ftp.DownloadFile

            Using rs As IO.Stream = request.GetResponse().GetResponseStream()
                Using fs As IO.Stream = IO.File.Create(downloadpath)
                    rs.CopyTo(fs)
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Download Error: ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw
        End Try
    End Sub


    Private Sub Get_cors_btn_Click_1(sender As Object, e As EventArgs)

    End Sub


End Class
