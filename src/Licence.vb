Imports System.IO
Imports Microsoft.Win32

Namespace PPK
    ''' <summary>What an earlier activation left behind: the serial and the activation code.</summary>
    Public Class LicenceDetails
        Public Serial As String = ""
        Public ActivationCode As String = ""
    End Class

    Public Module LicenceArchive
        ''' <summary>
        ''' Reads the archived licence: k.dat beside the program holds "activation code,serial" on
        ''' its first line, and the registry key RLC may hold Serial and ActivationCode values.
        ''' Missing parts stay empty.
        ''' </summary>
        Public Function GetArchivedLicenceDetails() As LicenceDetails
            Dim details As New LicenceDetails
            Try
                Dim kdat = Path.Combine(Application.StartupPath, "k.dat")
                If File.Exists(kdat) Then
                    Dim fields = File.ReadAllLines(kdat)(0).Split(",")
                    details.ActivationCode = fields(0)
                    If fields.Length > 1 Then details.Serial = fields(1)
                End If
                Using key = Registry.CurrentUser.OpenSubKey("RLC")
                    If key IsNot Nothing Then
                        details.Serial = key.GetValue("Serial", details.Serial).ToString
                        details.ActivationCode = key.GetValue("ActivationCode", details.ActivationCode).ToString
                    End If
                End Using
            Catch ex As Exception
            End Try
            Return details
        End Function
    End Module

    Public Class Helpers
        ''' <summary>
        ''' A number between min and max (max excluded) that only depends on the day of the given
        ''' date, so that a code made today can be matched against the same day.
        ''' </summary>
        Public Shared Function GenerateDateBasedKey(day As Date, min As Integer, max As Integer) As String
            Dim dayNumber As Long = CLng(day.Date.Subtract(New Date(2000, 1, 1)).TotalDays)
            Return (min + (dayNumber * 7919) Mod (max - min)).ToString
        End Function
    End Class

    ''' <summary>The trial clock checks. tr.dat gets one line per launch: seconds since 1980-01-06.</summary>
    Public Class TimeChecker
        Private Shared ReadOnly EssentialFiles As String() = {"PhotoPPK.exe", "def.conf", "ag.conf", "cnts.lst"}

        Private Shared Function LaunchTimes() As Double()
            Dim trdat = Path.Combine(Application.StartupPath, "tr.dat")
            Return File.ReadAllLines(trdat).Where(Function(l) l.Trim <> "").Select(Function(l) Double.Parse(l, Globalization.CultureInfo.InvariantCulture)).ToArray
        End Function

        ''' <summary>
        ''' False when a file that ships with the program was written after the present clock
        ''' time: the clock has then been set back before the installation.
        ''' </summary>
        Public Shared Function EssentialFileDateCheck() As Boolean
            For Each name In EssentialFiles
                Dim fullName = Path.Combine(Application.StartupPath, name)
                If File.Exists(fullName) AndAlso File.GetLastWriteTime(fullName) > Date.Now.AddDays(1) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' The whole days since the first launch in tr.dat. Throws when the clock now stands
        ''' before an earlier launch, or when tr.dat cannot be read.
        ''' </summary>
        Public Shared Function CheckTimeTamper() As Integer
            Dim times = LaunchTimes()
            Dim now = (Date.Now - New DateTime(1980, 1, 6, 0, 0, 0)).TotalSeconds
            If times.Length = 0 Then Throw New InvalidDataException("tr.dat is empty")
            If times.Max > now + 60 Then Throw New InvalidOperationException("The clock stands before an earlier launch")
            Return CInt(Math.Floor((now - times(0)) / 86400))
        End Function
    End Class
End Namespace
