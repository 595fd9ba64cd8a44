''' <summary>
''' Grid facts of the geoid files under Geoids\, as interpolate_geoid reads them: each file holds
''' "longitude,latitude,height" lines column by column, Rows entries per longitude step, from the
''' west edge and the north edge, in chunks of 200000 lines. EGM96 is made at build from
''' proj-data's GTX grid (stubs/GeoidGrid), whose null value -88.8888 marks no data.
''' </summary>
Public Class GeoidInfo
    Public Name As String
    Public Res As Double
    Public Rows As Integer
    Public WestMostLongitude As Double
    Public EastMostLongitude As Double
    Public NorthMostLatitude As Double
    Public NoDataValue As Double?
End Class

Public Class MinDistanceResult
    Public MinDistance As Double
    Public HtsIndex As Integer
End Class

Public Module Geoids
    Public ReadOnly Known As GeoidInfo() = {
        New GeoidInfo With {.Name = "EGM96", .Res = 0.25, .Rows = 721, .WestMostLongitude = -180, .EastMostLongitude = 180, .NorthMostLatitude = 90, .NoDataValue = -88.8888}
    }

    ''' <summary>The facts FindGeoid has read from a geoid's files, by name.</summary>
    ReadOnly FromFiles As New Dictionary(Of String, GeoidInfo)

    ''' <summary>
    ''' The facts of a geoid in the table, or else read once from its files under Geoids\name\: the
    ''' first point gives the west and north edges, the latitude step Res, the points before the
    ''' longitude changes Rows, and the last point of the last file the east edge; no no-data value is
    ''' known. The path takes the system's separator, as Mono's File.Exists maps no backslashes.
    ''' </summary>
    Public Function FindGeoid(name As String) As GeoidInfo
        Dim known = Geoids.Known.FirstOrDefault(Function(g) name.Contains(g.Name))
        If known IsNot Nothing Then Return known
        If FromFiles.ContainsKey(name) Then Return FromFiles(name)
        Dim grid = IO.Path.Combine("Geoids", name, name & "_"), last = 1
        While IO.File.Exists(grid & (last + 1) & ".dat")
            last += 1
        End While
        Dim point = Function(l As String) l.Split(","c).Select(Function(v) CDec(Val(v))).ToArray()
        Dim points = IO.File.ReadLines(grid & "1.dat").Select(point)
        Dim first = points.First()
        Dim column = points.TakeWhile(Function(p) p(0) = first(0)).ToList()
        FromFiles(name) = New GeoidInfo With {.Name = name, .Res = Math.Abs(column(1)(1) - first(1)), .Rows = column.Count, .WestMostLongitude = first(0),
                                              .EastMostLongitude = point(IO.File.ReadLines(grid & last & ".dat").Last())(0), .NorthMostLatitude = first(1)}
        Return FromFiles(name)
    End Function

    ''' <summary>The squared distance between two plane points (no square root is taken).</summary>
    Public Function Dist_NoSquare(a As Double(), b As Double()) As Double
        Return (a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2
    End Function
End Module
