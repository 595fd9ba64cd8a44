' Sends one plain-text alert email over SMTP on port 587 with SSL. The email reports the version
' from cversion, a serial read from k.dat beside the executable, the machine and host names, the
' current culture, the first resolved address and the UTC time. The email_sent field controls
' whether it sends, and every exception is swallowed, so a failed send leaves the flag false and a
' later call tries again.
#Region "Imports"

Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Math
Imports System.Net.Mail
Imports DotSpatial.Projections
Imports MathNet.Numerics.Statistics
Imports Newtonsoft.Json
Imports RestSharp
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Security.Permissions
Imports DotSpatial.Projections.ProjectedCategories
Imports MathNet.Numerics.LinearAlgebra
Imports System.Dynamic
Imports System.Net
Imports DotSpatial

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is set only after SmtpMail.Send returns, so it marks a completed send, not an attempt.
    ''' </summary>
    Dim email_sent As Boolean

    Private Sub usagemail()
        Dim Message As New Net.Mail.MailMessage
        Dim SmtpMail As New Net.Mail.SmtpClient("mail.example")
        Dim message_body As String = ""

        Message.Subject = "P4RTK Software Alert"

        Try

            If email_sent = False Then
                Dim ppk_key As String = "Trial"
                ' The serial stays "Trial" when k.dat is missing or empty, or when its first line
                ' has no comma; a first line "abc,XYZ,1" yields "XYZ".
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\k.dat") Then
                    Dim lines As String() = System.IO.File.ReadAllLines(Application.StartupPath & "\k.dat")
                    Try
                        ppk_key = lines(0).Split(",")(1)
                    Catch ex As Exception

                    End Try


                End If
                Dim strHostName As String = System.Net.Dns.GetHostName()
                Dim objCurrentLocalization As CultureInfo = CultureInfo.CurrentCulture
                ' The RegionInfo constructor throws for neutral cultures, which lands in the outer
                ' Catch and skips the send.
                Dim ri As New RegionInfo(objCurrentLocalization.LCID)
                ' This takes the first entry of the host's address list, which may be an IPv6
                ' address depending on resolution order.
                Dim ip As String = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(0).ToString
                message_body = "WellarelPPK P4RTK processing sofware version :" & cversion.ToString & Environment.NewLine & "Software serial number : " & ppk_key & Environment.NewLine & "Computer Name :" & Environment.MachineName & " " & strHostName & Environment.NewLine & "Language/IP: " & objCurrentLocalization.ToString & "/" & ip & Environment.NewLine & " UTC Date : " & DateTime.UtcNow

                SmtpMail.UseDefaultCredentials = False
                SmtpMail.Credentials = New System.Net.NetworkCredential("usage@mail.example", "<SMTP_PASSWORD>")
                Message.From = New Net.Mail.MailAddress("usage@mail.example")
                Message.[To].Add("alerts@mail.example")
                Message.Body = message_body
                SmtpMail.EnableSsl = True
                SmtpMail.Port = 587

                SmtpMail.Send(Message)

                email_sent = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
