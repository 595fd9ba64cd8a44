Partial Class Base_station_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>The antenna type and phase centre of anttype ("name,radome").</summary>
    Private Sub find_apc()
        ant_type.Text = anttype
    End Sub
End Class
