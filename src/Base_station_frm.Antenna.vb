Partial Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The antenna type and phase centre of anttype ("name,radome") from antennas.csv beside the
    ''' program: the L1 phase centre's height above the antenna reference point in metres, which
    ''' processing adds to the base height. An antenna the table does not hold stays "Unknown" with 0.
    ''' </summary>
    Private Sub find_apc()
        ant_type.Text = "Unknown"
        apc_text.Text = "0"
        For Each row In IO.File.ReadAllLines(Application.StartupPath & "\antennas.csv")
            If row.StartsWith(anttype & ",") Then
                ant_type.Text = anttype
                apc_text.Text = row.Split(","c)(2)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The coordinate fields' captions follow the system the label names: northing and easting for a
    ''' grid (the RINEX header's position in GDA2020 MGA, say), latitude and longitude for WGS84.
    ''' </summary>
    Private Sub coord_label_base_station_TextChanged(sender As Object, e As EventArgs) Handles coord_label_base_station.TextChanged
        Dim grid = Not coord_label_base_station.Text.Contains("WGS84")
        Label11.Text = If(grid, "Northing", "Latitude")
        Label10.Text = If(grid, "Easting", "Longitude")
    End Sub
End Class
