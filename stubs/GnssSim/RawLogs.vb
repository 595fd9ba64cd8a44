' Stand-in for the receivers' raw logs: RTCM 3 (drone PPKRAW.bin, DJI base .DAT: messages 1004,
' 1005, 1006, 1019), u-blox UBX (RXM-RAWX, RXM-SFRBX) and NovAtel OEM4 binary (RANGEB, RAWEPHEMB).
Imports System.IO

Public Class Bits
    Public B As New List(Of Byte)
    Public N As Integer
    ' Appends the low n bits of v (two's complement for negatives), most significant first.
    Public Sub Add(v As Long, nb As Integer)
        For k = nb - 1 To 0 Step -1
            If N Mod 8 = 0 Then B.Add(0)
            If ((v >> k) And 1) = 1 Then B(B.Count - 1) = B(B.Count - 1) Or CByte(128 >> (N Mod 8))
            N += 1
        Next
    End Sub
    ' Appends x / scale rounded (angles given in radians when sc is set, sent in semicircles).
    Public Sub AddQ(x As Double, scale As Double, nb As Integer, Optional sc As Boolean = False)
        Add(CLng(Math.Round(If(sc, x / Gnss.SC, x) / scale)), nb)
    End Sub
End Class

Public Module RawLogs
    Public Const STAID As Integer = 1

    ' ---- RTCM 3 -------------------------------------------------------------------------------
    Function Frame(b As Bits) As Byte()
        Dim p = b.B, m As New List(Of Byte) From {&HD3, CByte(p.Count >> 8), CByte(p.Count And 255)}
        m.AddRange(p)
        Dim crc = 0
        For Each x In m
            crc = crc Xor (CInt(x) << 16)
            For k = 1 To 8
                crc <<= 1
                If (crc And &H1000000) <> 0 Then crc = crc Xor &H1864CFB
            Next
        Next
        m.AddRange({CByte((crc >> 16) And 255), CByte((crc >> 8) And 255), CByte(crc And 255)})
        Return m.ToArray()
    End Function

    Function Rtcm1004(t As Double, obs As List(Of Ob)) As Byte()
        Dim b As New Bits
        b.Add(1004, 12) : b.Add(STAID, 12) : b.Add(CLng(Math.Round((t Mod 604800.0) * 1000)), 30) : b.Add(0, 1) : b.Add(obs.Count, 5) : b.Add(0, 4)
        For Each o In obs
            Dim amb = Math.Floor(o.P1 / 299792.458), pr = CLng(Math.Round((o.P1 - amb * 299792.458) / 0.02)), prq = pr * 0.02 + amb * 299792.458
            ' The lock time indicator is fixed at 127 (lock of 937 s or more) on both frequencies,
            ' so no loss of lock is ever shown, unlike a receiver, whose indicator restarts after
            ' a slip.
            b.Add(o.Prn, 6) : b.Add(0, 1) : b.Add(pr, 24) : b.AddQ(o.L1 * LAM1 - prq, 0.0005, 20) : b.Add(127, 7) : b.Add(CLng(amb), 8) : b.AddQ(o.S1, 0.25, 8)
            b.Add(3, 2) : b.AddQ(o.P2 - prq, 0.02, 14) : b.AddQ(o.L2 * LAM2 - prq, 0.0005, 20) : b.Add(127, 7) : b.AddQ(o.S2, 0.25, 8)
        Next
        Return Frame(b)
    End Function

    Function Rtcm1006(pos As Double(), antH As Double) As Byte()
        Dim b As New Bits
        b.Add(1006, 12) : b.Add(STAID, 12) : b.Add(0, 6) : b.Add(1, 1) : b.Add(0, 3)
        b.AddQ(pos(0), 0.0001, 38) : b.Add(0, 2) : b.AddQ(pos(1), 0.0001, 38) : b.Add(0, 2) : b.AddQ(pos(2), 0.0001, 38) : b.AddQ(antH, 0.0001, 16)
        Return Frame(b)
    End Function

    Function Rtcm1019(e As Eph) As Byte()
        Dim b As New Bits
        b.Add(1019, 12) : b.Add(e.Prn, 6) : b.Add(e.Week Mod 1024, 10) : b.Add(0, 4) : b.Add(1, 2) : b.AddQ(e.Idot, 2 ^ -43, 14, True)
        ' Unlike a broadcast 1019, toc repeats toe, IODC repeats IODE, and af2, TGD, health and
        ' URA go out as zero.
        b.Add(e.Iode, 8) : b.AddQ(e.Toe, 16, 16) : b.Add(0, 8) : b.AddQ(e.Af1, 2 ^ -43, 16) : b.AddQ(e.Af0, 2 ^ -31, 22) : b.Add(e.Iode, 10)
        b.AddQ(e.Crs, 2 ^ -5, 16) : b.AddQ(e.Dn, 2 ^ -43, 16, True) : b.AddQ(e.M0, 2 ^ -31, 32, True) : b.AddQ(e.Cuc, 2 ^ -29, 16)
        b.AddQ(e.E, 2 ^ -33, 32) : b.AddQ(e.Cus, 2 ^ -29, 16) : b.AddQ(e.SqrtA, 2 ^ -19, 32) : b.AddQ(e.Toe, 16, 16) : b.AddQ(e.Cic, 2 ^ -29, 16)
        b.AddQ(e.Omg0, 2 ^ -31, 32, True) : b.AddQ(e.Cis, 2 ^ -29, 16) : b.AddQ(e.I0, 2 ^ -31, 32, True) : b.AddQ(e.Crc, 2 ^ -5, 16)
        b.AddQ(e.W, 2 ^ -31, 32, True) : b.AddQ(e.OmgD, 2 ^ -43, 24, True) : b.Add(0, 8) : b.Add(0, 6) : b.Add(0, 1) : b.Add(0, 1)
        Return Frame(b)
    End Function

    ' Log with a station message and all ephemerides every 10 s, one 1004 per epoch.
    Public Sub WriteRtcm(path As String, eps As List(Of Epoch), ephs As List(Of Eph), pos As Double(), antH As Double)
        Using f As New FileStream(path, FileMode.Create)
            For Each ep In eps
                Dim m = Rtcm1004(ep.T, ep.Obs) : f.Write(m, 0, m.Length)
                If Math.Abs(ep.T / 10 - Math.Round(ep.T / 10)) < 0.001 Then
                    m = Rtcm1006(pos, antH) : f.Write(m, 0, m.Length)
                    For Each e In ephs : m = Rtcm1019(e) : f.Write(m, 0, m.Length) : Next
                End If
            Next
        End Using
    End Sub

    ' ---- GPS LNAV subframes 1-3 (30 bytes each: ten 24-bit words without parity) ---------------
    Public Function Subframes(e As Eph, tow As Double) As Byte()()
        Dim s(2)() As Byte
        For id = 1 To 3
            Dim b As New Bits
            b.Add(&H8B, 8) : b.Add(0, 16) : b.Add(CLng(Math.Floor(tow / 6)) + id, 17) : b.Add(0, 2) : b.Add(id, 3) : b.Add(0, 2)
            Select Case id
                Case 1
                    ' As in the 1019 message, URA, health, TGD and af2 are zero and toc repeats
                    ' toe, where a satellite broadcasts its own values.
                    b.Add(e.Week Mod 1024, 10) : b.Add(1, 2) : b.Add(0, 4) : b.Add(0, 6) : b.Add(e.Iode >> 8, 2) : b.Add(0, 24) : b.Add(0, 48) : b.Add(0, 16) : b.Add(0, 8)
                    b.Add(e.Iode And 255, 8) : b.AddQ(e.Toe, 16, 16) : b.Add(0, 8) : b.AddQ(e.Af1, 2 ^ -43, 16) : b.AddQ(e.Af0, 2 ^ -31, 22) : b.Add(0, 2)
                Case 2
                    b.Add(e.Iode, 8) : b.AddQ(e.Crs, 2 ^ -5, 16) : b.AddQ(e.Dn, 2 ^ -43, 16, True) : b.AddQ(e.M0, 2 ^ -31, 32, True) : b.AddQ(e.Cuc, 2 ^ -29, 16)
                    b.AddQ(e.E, 2 ^ -33, 32) : b.AddQ(e.Cus, 2 ^ -29, 16) : b.AddQ(e.SqrtA, 2 ^ -19, 32) : b.AddQ(e.Toe, 16, 16) : b.Add(0, 8)
                Case 3
                    b.AddQ(e.Cic, 2 ^ -29, 16) : b.AddQ(e.Omg0, 2 ^ -31, 32, True) : b.AddQ(e.Cis, 2 ^ -29, 16) : b.AddQ(e.I0, 2 ^ -31, 32, True)
                    b.AddQ(e.Crc, 2 ^ -5, 16) : b.AddQ(e.W, 2 ^ -31, 32, True) : b.AddQ(e.OmgD, 2 ^ -43, 24, True) : b.Add(e.Iode, 8) : b.AddQ(e.Idot, 2 ^ -43, 14, True) : b.Add(0, 2)
            End Select
            s(id - 1) = b.B.ToArray()
        Next
        Return s
    End Function

    Function Le(ParamArray parts() As Object) As Byte()
        Dim m As New List(Of Byte)
        For Each p In parts
            If TypeOf p Is Byte() Then
                m.AddRange(p)
            ElseIf TypeOf p Is Byte Then
                m.Add(p)
            Else
                m.AddRange(BitConverter.GetBytes(p))
            End If
        Next
        Return m.ToArray()
    End Function

    ' ---- u-blox UBX ------------------------------------------------------------------------------
    Function Ubx(id As Byte, payload As Byte()) As Byte()
        Dim m As New List(Of Byte) From {&HB5, &H62, 2, id, CByte(payload.Length And 255), CByte(payload.Length >> 8)}
        m.AddRange(payload)
        Dim a = 0, b = 0
        For k = 2 To m.Count - 1 : a = (a + m(k)) And 255 : b = (b + a) And 255 : Next
        m.Add(CByte(a)) : m.Add(CByte(b))
        Return m.ToArray()
    End Function

    Public Sub WriteUbx(path As String, eps As List(Of Epoch), ephs As List(Of Eph))
        Using f As New FileStream(path, FileMode.Create)
            Dim t0 = eps(0).T
            For Each ep In eps
                If Math.Abs(ep.T / 30 - Math.Round(ep.T / 30)) < 0.001 Or ep Is eps(0) Then
                    For Each e In ephs
                        Dim sf = Subframes(e, (ep.T Mod 604800.0) - 6)
                        For Each s In sf
                            Dim w As New List(Of Byte) From {0, CByte(e.Prn), 0, 0, 10, 0, 2, 0}
                            For k = 0 To 9
                                ' Each 24-bit word sits in bits 29 to 6 with the six parity bits
                                ' left zero, where a receiver's SFRBX words carry the broadcast
                                ' parity.
                                w.AddRange(BitConverter.GetBytes(((CUInt(s(3 * k)) << 16) Or (CUInt(s(3 * k + 1)) << 8) Or s(3 * k + 2)) << 6))
                            Next
                            Dim m = Ubx(&H13, w.ToArray()) : f.Write(m, 0, m.Length)
                        Next
                    Next
                End If
                Dim p As New List(Of Byte)(Le(ep.T Mod 604800.0, CUShort(Math.Floor(ep.T / 604800)), CByte(LEAP), CByte(ep.Obs.Count * 2), CByte(1), CByte(1), CUShort(0)))
                Dim lk = CUShort(Math.Min(64500, (ep.T - t0) * 1000 + 1000))
                For Each o In ep.Obs
                    For fq = 0 To 1
                        ' Doppler is always written as 0, the deviation fields are fixed, and lock
                        ' time counts from the first epoch with no slip ever shown, unlike a
                        ' receiver's measured values.
                        p.AddRange(Le(If(fq = 0, o.P1, o.P2), If(fq = 0, o.L1, o.L2), 0.0F, CByte(0), CByte(o.Prn), CByte(If(fq = 0, 0, 3)), CByte(0),
                                      lk, CByte(If(fq = 0, o.S1, o.S2)), CByte(4), CByte(1), CByte(4), CByte(7), CByte(0)))
                    Next
                Next
                Dim r = Ubx(&H15, p.ToArray()) : f.Write(r, 0, r.Length)
            Next
        End Using
    End Sub

    ' ---- NovAtel OEM4 binary -------------------------------------------------------------------
    Function Oem4(id As UShort, t As Double, body As Byte()) As Byte()
        Dim m As New List(Of Byte) From {&HAA, &H44, &H12, 28}
        m.AddRange(Le(id, CByte(0), CByte(&H20), CUShort(body.Length), CUShort(0), CByte(0), CByte(180), CUShort(Math.Floor(t / 604800)),
                      CUInt(Math.Round((t Mod 604800.0) * 1000)), CUInt(0), CUShort(0), CUShort(0)))
        m.AddRange(body)
        Dim crc = 0UI
        For Each x In m
            crc = crc Xor x
            For k = 1 To 8 : crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1) : Next
        Next
        m.AddRange(BitConverter.GetBytes(crc))
        Return m.ToArray()
    End Function

    Public Sub WriteNovatel(path As String, eps As List(Of Epoch), ephs As List(Of Eph))
        Using f As New FileStream(path, FileMode.Create)
            Dim t0 = eps(0).T
            For Each ep In eps
                If Math.Abs(ep.T / 30 - Math.Round(ep.T / 30)) < 0.001 Or ep Is eps(0) Then
                    For Each e In ephs
                        Dim sf = Subframes(e, (ep.T Mod 604800.0) - 6)
                        Dim m = Oem4(41, ep.T, Le(CUInt(e.Prn), CUInt(e.Week), CUInt(ep.T Mod 604800.0), sf(0), sf(1), sf(2)))
                        f.Write(m, 0, m.Length)
                    Next
                End If
                Dim p As New List(Of Byte)(BitConverter.GetBytes(CUInt(ep.Obs.Count * 2)))
                For ch = 0 To ep.Obs.Count - 1
                    Dim o = ep.Obs(ch)
                    For fq = 0 To 1
                        Dim st = 4UI Or (CUInt(ch) << 5) Or (7UI << 10) Or (1UI << 20) Or (If(fq = 0, 0UI, 9UI) << 21) Or (If(fq = 0, 1UI, 0UI) << 27)
                        ' Doppler is written as 0, the deviations are fixed at 0.05 m and 0.005
                        ' cycles, and lock time counts from 10 s before the first epoch, where a
                        ' receiver reports measured values.
                        p.AddRange(Le(CUShort(o.Prn), CUShort(0), If(fq = 0, o.P1, o.P2), 0.05F, -If(fq = 0, o.L1, o.L2), 0.005F, 0.0F,
                                      CSng(If(fq = 0, o.S1, o.S2)), CSng(ep.T - t0 + 10), st))
                    Next
                Next
                Dim r = Oem4(43, ep.T, p.ToArray()) : f.Write(r, 0, r.Length)
            Next
        End Using
    End Sub
End Module
