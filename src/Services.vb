Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>An error that a network service reported, shown to the user as its message.</summary>
Public Class WellarelException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' An FTP session with the VRS service, at the host and folder that download_jftp names, with the
''' credentials of the program's settings file. chdir moves into a subfolder and fails when it does
''' not exist; getFileList fails when no name matches its mask, as the server's NLST of a mask does.
''' </summary>
Public Class FTPClass
    Private Const Root As String = "ftp://ftp.vrs-service.example/JENOBA/"
    Private ReadOnly credentials As New NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("VrsFtpUser"), System.Configuration.ConfigurationManager.AppSettings("VrsFtpPassword"))
    Private folder As String = ""

    Private Function Request(path As String, method As String) As FtpWebRequest
        Dim ftp As FtpWebRequest = WebRequest.Create(Root & folder & path)
        ftp.Credentials = credentials
        ftp.Method = method
        Return ftp
    End Function

    Private Sub Send(path As String, method As String)
        Request(path, method).GetResponse().Close()
    End Sub

    Public Sub login()
        folder = ""
        Send("", WebRequestMethods.Ftp.PrintWorkingDirectory)
    End Sub

    Public Sub chdir(dir As String)
        ' The subfolder must be listed in the current folder: the server refuses to list an empty
        ' folder, so listing the subfolder itself cannot tell.
        If Not getFileList("*").Contains(dir) Then Throw New WebException("550 No such folder: " & dir)
        folder &= dir & "/"
    End Sub

    Public Function getFileList(mask As String) As String()
        Using reader As New StreamReader(Request("", WebRequestMethods.Ftp.ListDirectory).GetResponse().GetResponseStream())
            Dim pattern = "^" & Regex.Escape(mask).Replace("\*", ".*").Replace("\?", ".") & "$"
            Dim names = reader.ReadToEnd().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(n) Path.GetFileName(n)).Where(Function(n) Regex.IsMatch(n, pattern)).ToArray
            If names.Length = 0 Then Throw New WebException("550 No files found: " & mask)
            Return names
        End Using
    End Function

    Public Sub deleteRemoteFile(name As String)
        Send(name, WebRequestMethods.Ftp.DeleteFile)
    End Sub

    Public Sub mkdir(dir As String)
        Send(dir, WebRequestMethods.Ftp.MakeDirectory)
    End Sub

    Public Sub upload(file As String)
        Dim ftp = Request(Path.GetFileName(file.Replace("\", "/")), WebRequestMethods.Ftp.UploadFile)
        Dim data = IO.File.ReadAllBytes(file)
        Using stream = ftp.GetRequestStream()
            stream.Write(data, 0, data.Length)
        End Using
        ftp.GetResponse().Close()
    End Sub

    Public Sub download(name As String)
        Using remote = Request(name, WebRequestMethods.Ftp.DownloadFile).GetResponse().GetResponseStream(), local = IO.File.Create(name)
            remote.CopyTo(local)
        End Using
    End Sub

    Public Sub close()
        folder = ""
    End Sub
End Class

''' <summary>
''' The day's broadcast ephemeris, fetched when the archive's listing names no merged file: the
''' archive's RINEX 2 file brdcDDD0.YYn.gz, by wget.exe into folder\name.nav.gz. True when it came.
''' </summary>
Public Class EphemerisData
    Public Shared Function Download(startupPath As String, folder As String, year As String, day As String, name As String) As Boolean
        Dim target = folder & "\" & name & ".nav.gz"
        Dim wget As New ProcessStartInfo(startupPath & "\wget.exe", """https://igs.bkg.bund.de/root_ftp/IGS/BRDC/" & year & "/" & day & "/brdc" & day & "0." & year.Substring(2) & "n.gz"" --output-document=""" & target & """")
        wget.WorkingDirectory = startupPath
        wget.UseShellExecute = False
        wget.WindowStyle = ProcessWindowStyle.Hidden
        Using p = Process.Start(wget)
            p.WaitForExit()
            If p.ExitCode = 0 Then Return True
        End Using
        ' wget leaves an empty file behind when the fetch fails.
        If File.Exists(target) Then File.Delete(target)
        Return False
    End Function
End Class

''' <summary>Whether the photos of the last run were geotagged.</summary>
Public Module VerityCloud
    Public geotagged As Boolean
End Module

''' <summary>Files of a folder whose names match a regular expression.</summary>
Public Class FileHelper
    Public Shared Function GetFiles(folder As String, pattern As String) As String()
        Return Directory.GetFiles(folder).Where(Function(f) Regex.IsMatch(Path.GetFileName(f), pattern, RegexOptions.IgnoreCase)).ToArray
    End Function

    Public Shared Function FileExists(folder As String, pattern As String) As Boolean
        Return GetFiles(folder, pattern).Length > 0
    End Function
End Class

''' <summary>
''' Runs bin\exiftool on one file at a time: Cmd sets the arguments, Execute returns what exiftool
''' prints for the file it names.
''' </summary>
Public Module ExifToolIO
    Private arguments As String = ""

    Public Sub Initiailize()
        arguments = ""
    End Sub

    Public Sub Cmd(args As String, replace As Boolean)
        arguments = If(replace, args, arguments & " " & args)
    End Sub

    Public Function Execute(file As String, timeout As Integer) As String
        Dim info As New ProcessStartInfo(Path.Combine(Application.StartupPath, "bin", "exiftool.exe"), arguments & " """ & file & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.CreateNoWindow = True
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    Public Sub Close(wait As Boolean)
        arguments = ""
    End Sub
End Module
