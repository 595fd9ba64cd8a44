' Stand-in for the SmartNet sign-in library (Leica.Program), which signs in with the user's
' SmartNet account and hands back the API user and token that the rinex requests send. The
' sign-in service cannot be had here: this stand-in hands on the account it was given.
Namespace Leica
    Public Class Program
        Public Shared XposHostname As String = ""
        Public Shared XposUsername As String = ""
        Public Shared XposPassword As String = ""
        Public Shared apit As String = ""
        Public Shared stok As String = ""

        Public Shared Sub Main(args As String())
            If XposUsername = "" Then Throw New UnauthorizedAccessException("No SmartNet account was given.")
            apit = XposUsername
            stok = XposPassword
        End Sub
    End Class
End Namespace
