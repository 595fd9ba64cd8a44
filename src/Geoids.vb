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

    Public Function FindGeoid(name As String) As GeoidInfo
        Return Known.FirstOrDefault(Function(g) name.Contains(g.Name))
    End Function

    ''' <summary>The squared distance between two plane points (no square root is taken).</summary>
    Public Function Dist_NoSquare(a As Double(), b As Double()) As Double
        Return (a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2
    End Function
End Module
