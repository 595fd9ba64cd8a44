' Stand-in for the licence server that PhotoPPK asks to check an activation key. The server
' cannot be had here, so this stand-in always refuses a key. GetSerial names this computer.
Imports System.Security.Cryptography
Imports System.Text

Namespace PhotoPPK.PPK
    Public Class SecurityManager
        Public Function GetSerial() As String
            Using sha = SHA1.Create()
                Dim hash = sha.ComputeHash(Encoding.UTF8.GetBytes(Environment.MachineName & "|" & Environment.UserName))
                Return String.Join("-", Enumerable.Range(0, 4).Select(Function(i) BitConverter.ToString(hash, i * 2, 2).Replace("-", "")))
            End Using
        End Function

        Public Function CheckKey(key As String) As Boolean
            Return False
        End Function
    End Class
End Namespace
