' Stand-in for a receiver's RINEX export: RINEX 3.03 and 2.11 observation and navigation files,
' and the Hatanaka compression (Compact RINEX 1.0) of a RINEX 2 observation file.
Imports System.IO
Imports System.Text
Imports System.Globalization

Public Class Epoch
    Public T As Double
    Public Obs As List(Of Ob)
End Class

Public Module Rinex
    ReadOnly IC As CultureInfo = CultureInfo.InvariantCulture
    ' The L1 phase centre above the ARP of the antenna the headers name (TRM57971.00 NONE), as
    ' src/antennas.csv gives it: base stations' observations are simulated there.
    Public Const PhaseCentreL1 As Double = 0.0669

    Public Function GpsDate(t As Double) As DateTime
        Return New DateTime(1980, 1, 6).AddTicks(CLng(Math.Round(t * 10000000.0)))
    End Function

    Function H(text As String, label As String) As String
        Return text.PadRight(60).Substring(0, 60) & label
    End Function

    Function F(x As Double, fmt As String, w As Integer) As String
        Return x.ToString(fmt, IC).PadLeft(w)
    End Function

    Function TimeLine(t As Double, label As String) As String
        Dim d = GpsDate(t)
        Return H(String.Format(IC, "{0,6}{1,6}{2,6}{3,6}{4,6}{5,13:0.0000000}     GPS", d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second + d.Millisecond / 1000.0), label)
    End Function

    ' Observation file, version 3 (3.03) or 2 (2.11); lines carry no trailing blanks.
    Public Function ObsFile(ver As Integer, marker As String, pos As Double(), antH As Double, eps As List(Of Epoch), interval As Double) As List(Of String)
        Dim L As New List(Of String)
        L.Add(H(If(ver = 3, "     3.03           OBSERVATION DATA    G (GPS)", "     2.11           OBSERVATION DATA    G (GPS)"), "RINEX VERSION / TYPE"))
        L.Add(H("GnssSim".PadRight(20) & "stubs".PadRight(20) & GpsDate(eps(0).T).ToString("yyyyMMdd HHmmss", IC) & " UTC", "PGM / RUN BY / DATE"))
        L.Add(H(marker, "MARKER NAME"))
        L.Add(H(marker, "MARKER NUMBER"))
        If ver = 3 Then L.Add(H("GEODETIC", "MARKER TYPE"))
        L.Add(H("SIM".PadRight(20) & "SIM", "OBSERVER / AGENCY"))
        L.Add(H("0001".PadRight(20) & "GNSSSIM".PadRight(20) & "1.0", "REC # / TYPE / VERS"))
        L.Add(H("0001".PadRight(20) & "TRM57971.00     NONE", "ANT # / TYPE"))
        L.Add(H(F(pos(0), "0.0000", 14) & F(pos(1), "0.0000", 14) & F(pos(2), "0.0000", 14), "APPROX POSITION XYZ"))
        L.Add(H(F(antH, "0.0000", 14) & F(0, "0.0000", 14) & F(0, "0.0000", 14), "ANTENNA: DELTA H/E/N"))
        If ver = 3 Then
            L.Add(H("G    6 C1C L1C S1C C2W L2W S2W", "SYS / # / OBS TYPES"))
        Else
            L.Add(H("     1     1", "WAVELENGTH FACT L1/2"))
            L.Add(H("     6    C1    L1    S1    P2    L2    S2", "# / TYPES OF OBSERV"))
        End If
        L.Add(H(F(interval, "0.000", 10), "INTERVAL"))
        L.Add(TimeLine(eps(0).T, "TIME OF FIRST OBS"))
        L.Add(TimeLine(eps(eps.Count - 1).T, "TIME OF LAST OBS"))
        If ver = 3 Then L.Add(H("G L2W", "SYS / PHASE SHIFT"))
        L.Add(H("", "END OF HEADER"))
        For i = 0 To L.Count - 1 : L(i) = L(i).TrimEnd() : Next
        For Each ep In eps
            Dim d = GpsDate(ep.T), sec = d.Second + d.Millisecond / 1000.0
            If ver = 3 Then
                L.Add(String.Format(IC, "> {0:0000} {1:00} {2:00} {3:00} {4:00}{5,11:0.0000000}  0{6,3}", d.Year, d.Month, d.Day, d.Hour, d.Minute, sec, ep.Obs.Count))
            Else
                Dim s = String.Format(IC, " {0:00} {1,2} {2,2} {3,2} {4,2}{5,11:0.0000000}  0{6,3}", d.Year Mod 100, d.Month, d.Day, d.Hour, d.Minute, sec, ep.Obs.Count)
                For k = 0 To ep.Obs.Count - 1
                    If k > 0 AndAlso k Mod 12 = 0 Then L.Add(s) : s = Space(32)
                    s &= "G" & ep.Obs(k).Prn.ToString("00")
                Next
                L.Add(s)
            End If
            For Each o In ep.Obs
                Dim v = {o.P1, o.L1, o.S1, o.P2, o.L2, o.S2}, s = If(ver = 3, "G" & o.Prn.ToString("00"), "")
                For k = 0 To 5
                    If ver = 2 AndAlso k = 5 Then L.Add(s.TrimEnd()) : s = ""
                    ' Every LLI is left blank, so no cycle slip is ever flagged. The SSI digit is
                    ' the frequency's S value divided by 6, kept to 1 to 9, and the S fields
                    ' themselves get no flags.
                    s &= F(v(k), "0.000", 14) & If(k = 2 Or k = 5, "  ", " " & Math.Min(9, Math.Max(1, CInt(Math.Floor(v(If(k < 3, 2, 5)) / 6)))))
                Next
                L.Add(s.TrimEnd())
            Next
        Next
        Return L
    End Function

    Function D19(x As Double) As String
        Return x.ToString("0.000000000000E+00", IC).PadLeft(19)
    End Function

    ' Navigation file, version 3 (3.03) or 2 (2.11).
    Public Function NavFile(ver As Integer, ephs As List(Of Eph)) As List(Of String)
        Dim L As New List(Of String)
        L.Add(H(If(ver = 3, "     3.03           N: GNSS NAV DATA    G: GPS", "     2.11           N: GPS NAV DATA"), "RINEX VERSION / TYPE"))
        L.Add(H("GnssSim".PadRight(20) & "stubs", "PGM / RUN BY / DATE"))
        ' Leap seconds are fixed at 18 whatever the date of the ephemerides, where a real file
        ' gives the value in force.
        L.Add(H("    18", "LEAP SECONDS"))
        L.Add(H("", "END OF HEADER"))
        Dim ind = If(ver = 3, "    ", "   ")
        For Each e In ephs
            Dim toe = e.Week * 604800.0 + e.Toe, d = GpsDate(toe)
            If ver = 3 Then
                ' The clock epoch written here is toe, where a broadcast record carries its own
                ' toc.
                L.Add(String.Format(IC, "G{0:00} {1:0000} {2:00} {3:00} {4:00} {5:00} {6:00}", e.Prn, d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second) & D19(e.Af0) & D19(e.Af1) & D19(e.Af2))
            Else
                L.Add(String.Format(IC, "{0,2} {1:00} {2,2} {3,2} {4,2} {5,2}{6,5:0.0}", e.Prn, d.Year Mod 100, d.Month, d.Day, d.Hour, d.Minute, d.Second) & D19(e.Af0) & D19(e.Af1) & D19(e.Af2))
            End If
            ' Unlike a broadcast record, codes on L2 are fixed at 1, the L2 P flag, health and TGD
            ' at 0, accuracy at 2 m and the fit interval at 4 h. IODC equals IODE, and the
            ' transmission time is always toe minus 7200 s.
            Dim rows = {{e.Iode, e.Crs, e.Dn, e.M0}, {e.Cuc, e.E, e.Cus, e.SqrtA}, {e.Toe, e.Cic, e.Omg0, e.Cis}, {e.I0, e.Crc, e.W, e.OmgD},
                        {e.Idot, 1, e.Week, 0}, {2, 0, 0, e.Iode}, {e.Toe - 7200, 4, 0, 0}}
            For r = 0 To 6
                Dim s = ind
                For k = 0 To If(r = 6, 1, 3) : s &= D19(rows(r, k)) : Next
                L.Add(s)
            Next
        Next
        Return L
    End Function

    ' Compact RINEX 1.0 (Hatanaka): epoch lines as text differences, each observable as an
    ' integer (value x 1000) in 3rd-order differences, LLI/SSI flags as text differences.
    Public Function Hatanaka(rnx As List(Of String)) As List(Of String)
        Dim o As New List(Of String), i = 0, ntype = 0
        o.Add(H("1.0".PadRight(20) & "COMPACT RINEX FORMAT", "CRINEX VERS   / TYPE"))
        o.Add(H("RNX2CRX ver.4.0.7".PadRight(40) & DateTime.UtcNow.ToString("dd-MMM-yy HH:mm", IC), "CRINEX PROG / DATE"))
        Do
            If rnx(i).Length > 60 AndAlso rnx(i).Substring(60).StartsWith("# / TYPES OF OBSERV") Then ntype = CInt(rnx(i).Substring(0, 6))
            o.Add(rnx(i)) : i += 1
        Loop Until rnx(i - 1).Length > 60 AndAlso rnx(i - 1).Substring(60).StartsWith("END OF HEADER")
        Dim oldLine = "&", arcs As New Dictionary(Of String, Long()()), flags As New Dictionary(Of String, String)
        Dim nl = (ntype + 4) \ 5
        Do While i < rnx.Count
            Dim ln = rnx(i), ns = CInt(ln.Substring(29, 3)), sats As New List(Of String)
            i += 1
            Do While ln.Length < 32 + 3 * ns : ln &= rnx(i).Substring(32) : i += 1 : Loop
            For k = 0 To ns - 1 : sats.Add(ln.Substring(32 + 3 * k, 3)) : Next
            o.Add(TextDiff(oldLine, ln)) : o.Add("")
            oldLine = ln
            Dim na As New Dictionary(Of String, Long()()), nf As New Dictionary(Of String, String)
            For Each sv In sats
                Dim rec = ""
                For k = 1 To nl : rec &= rnx(i).PadRight(80) : i += 1 : Next
                Dim sb As New StringBuilder, fl = "", prev As Long()() = Nothing
                arcs.TryGetValue(sv, prev)
                Dim cur(ntype - 1)() As Long
                For k = 0 To ntype - 1
                    Dim fld = rec.Substring(k * 16, 16)
                    fl &= fld.Substring(14, 2)
                    If k > 0 Then sb.Append(" ")
                    If fld.Substring(0, 14).Trim() = "" Then Continue For
                    Dim v = CLng(Decimal.Parse(fld.Substring(0, 14), IC) * 1000)
                    If prev Is Nothing OrElse prev(k) Is Nothing Then
                        cur(k) = {v} : sb.Append("3&" & v)
                    Else
                        Dim n = Math.Min(prev(k).Length, 3), d(n) As Long
                        d(0) = v
                        For j = 1 To n : d(j) = d(j - 1) - prev(k)(j - 1) : Next
                        cur(k) = d : sb.Append(d(n))
                    End If
                Next
                Dim oldf = If(prev Is Nothing, "", flags(sv))
                o.Add((sb.ToString() & " " & TextDiff(oldf, fl)).TrimEnd())
                na(sv) = cur : nf(sv) = fl
            Next
            arcs = na : flags = nf
        Loop
        Return o
    End Function

    Function TextDiff(a As String, b As String) As String
        Dim sb As New StringBuilder
        For k = 0 To Math.Max(a.Length, b.Length) - 1
            Dim ca = If(k < a.Length, a(k), ChrW(0)), cb = If(k < b.Length, b(k), " "c)
            If k >= a.Length Then
                sb.Append(cb)
            ElseIf k >= b.Length Then
                sb.Append(If(ca = " "c, " "c, "&"c))
            Else
                sb.Append(If(ca = cb, " "c, If(cb = " "c, "&"c, cb)))
            End If
        Next
        Return sb.ToString().TrimEnd()
    End Function
End Module
