' Setup tool, run by GeoidGrid.targets when PhotoPPK builds: GeoidGrid GTX ZIP NAME reads a GTX
' grid (40-byte big-endian header: lat0, lon0, dlat, dlon as doubles, rows, cols as int32, then
' float32 heights row by row from the south) and writes ZIP holding NAME_1.dat, NAME_2.dat, ... in
' the layout interpolate_geoid reads: "longitude,latitude,height" lines column by column from the
' west edge, each column from the north edge down, 200000 lines a file. A grid that goes round the
' globe gets its first column again at the east edge (+180).
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression

Module GeoidGrid
    Function Main(args As String()) As Integer
        Dim data = File.ReadAllBytes(args(0))
        Dim num = Function(offset As Integer, size As Integer) As Byte()
                      Dim b(size - 1) As Byte
                      Array.Copy(data, offset, b, 0, size)
                      Array.Reverse(b)
                      Return b
                  End Function
        Dim lat0 = BitConverter.ToDouble(num(0, 8), 0), lon0 = BitConverter.ToDouble(num(8, 8), 0)
        Dim dlat = BitConverter.ToDouble(num(16, 8), 0), dlon = BitConverter.ToDouble(num(24, 8), 0)
        Dim rows = BitConverter.ToInt32(num(32, 4), 0), cols = BitConverter.ToInt32(num(36, 4), 0)
        Dim columns = If(Math.Abs(cols * dlon - 360) < 0.000000001, cols + 1, cols)
        Dim inv = CultureInfo.InvariantCulture, name = args(2)
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(args(1))))
        File.Delete(args(1))
        Dim line = 0
        Using zip = ZipFile.Open(args(1), ZipArchiveMode.Create)
            Dim writer As StreamWriter = Nothing
            For c = 0 To columns - 1
                For r = rows - 1 To 0 Step -1
                    If line Mod 200000 = 0 Then
                        If writer IsNot Nothing Then writer.Dispose()
                        writer = New StreamWriter(zip.CreateEntry(name & "_" & (line \ 200000 + 1) & ".dat").Open())
                    End If
                    Dim h = BitConverter.ToSingle(num(40 + 4 * (r * cols + c Mod cols), 4), 0)
                    writer.Write((lon0 + c * dlon).ToString(inv) & "," & (lat0 + r * dlat).ToString(inv) & "," & h.ToString("0.000", inv) & vbLf)
                    line += 1
                Next
            Next
            writer.Dispose()
        End Using
        Console.WriteLine(name & ": " & line & " grid points written to " & args(1))
        Return 0
    End Function
End Module
