' Stand-in for the SmartNet sign-in library (Leica.Program). Main signs in at the SmartNet host
' (XposHostname) with the user's account (XposUsername, XposPassword) and keeps the API client and
' token that the sign-in hands back (apit, stok), which the rinex requests send as X-SDC-Client and
' X-SDC-Auth. A refused sign-in throws the WebException it got.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace Leica
    Public Class Program
        Public Shared XposHostname As String = ""
        Public Shared XposUsername As String = ""
        Public Shared XposPassword As String = ""
        Public Shared apit As String = ""
        Public Shared stok As String = ""

        Public Shared Sub Main(args As String())
            apit = ""
            stok = ""
            Using client As New WebClient()
                client.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(XposUsername & ":" & XposPassword))
                client.Headers(HttpRequestHeader.ContentType) = "application/json"
                Dim answer = client.UploadString("https://" & XposHostname & "/xpos/api/signin", "{}")
                apit = Regex.Match(answer, """client""\s*:\s*""([^""]*)""").Groups(1).Value
                stok = Regex.Match(answer, """token""\s*:\s*""([^""]*)""").Groups(1).Value
            End Using
        End Sub
    End Class
End Namespace
