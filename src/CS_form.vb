''' <summary>The coordinate system dialog: the system that base coordinates are given in, and the geoid for heights.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CS_form
    Inherits System.Windows.Forms.Form

    Public geo_coords As New ArrayList

    Friend WithEvents wgs84_radio As System.Windows.Forms.RadioButton
    Friend WithEvents projected_radio As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents selected_global_proiection As System.Windows.Forms.TextBox
    Friend WithEvents select_projection_btn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents local_cslist As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents epsg_text As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents proj4_string_txt As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents datum_text As System.Windows.Forms.TextBox
    Friend WithEvents select_geoid_btn As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.wgs84_radio = New System.Windows.Forms.RadioButton()
        Me.projected_radio = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.selected_global_proiection = New System.Windows.Forms.TextBox()
        Me.select_projection_btn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.local_cslist = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.epsg_text = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.proj4_string_txt = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.datum_text = New System.Windows.Forms.TextBox()
        Me.select_geoid_btn = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'wgs84_radio
        '
        Me.wgs84_radio.Location = New System.Drawing.Point(12, 12)
        Me.wgs84_radio.Name = "wgs84_radio"
        Me.wgs84_radio.Size = New System.Drawing.Size(360, 22)
        Me.wgs84_radio.Text = "WGS84 geographic coordinates (latitude, longitude)"
        Me.wgs84_radio.Checked = True
        '
        'projected_radio
        '
        Me.projected_radio.Location = New System.Drawing.Point(12, 38)
        Me.projected_radio.Name = "projected_radio"
        Me.projected_radio.Size = New System.Drawing.Size(360, 22)
        Me.projected_radio.Text = "Projected coordinate system"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(30, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 20)
        Me.Label1.Text = "Global projection:"
        '
        'selected_global_proiection
        '
        Me.selected_global_proiection.Location = New System.Drawing.Point(165, 66)
        Me.selected_global_proiection.Name = "selected_global_proiection"
        Me.selected_global_proiection.Size = New System.Drawing.Size(250, 20)
        Me.selected_global_proiection.ReadOnly = True
        '
        'select_projection_btn
        '
        Me.select_projection_btn.Location = New System.Drawing.Point(420, 64)
        Me.select_projection_btn.Name = "select_projection_btn"
        Me.select_projection_btn.Size = New System.Drawing.Size(40, 26)
        Me.select_projection_btn.Text = "..."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(30, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 20)
        Me.Label2.Text = "Local system:"
        '
        'local_cslist
        '
        Me.local_cslist.Location = New System.Drawing.Point(165, 94)
        Me.local_cslist.Name = "local_cslist"
        Me.local_cslist.Size = New System.Drawing.Size(295, 21)
        Me.local_cslist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(30, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(130, 20)
        Me.Label3.Text = "EPSG code:"
        '
        'epsg_text
        '
        Me.epsg_text.Location = New System.Drawing.Point(165, 122)
        Me.epsg_text.Name = "epsg_text"
        Me.epsg_text.Size = New System.Drawing.Size(295, 20)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(30, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 20)
        Me.Label4.Text = "Proj4 string:"
        '
        'proj4_string_txt
        '
        Me.proj4_string_txt.Location = New System.Drawing.Point(165, 150)
        Me.proj4_string_txt.Name = "proj4_string_txt"
        Me.proj4_string_txt.Size = New System.Drawing.Size(295, 20)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 20)
        Me.Label5.Text = "Geoid:"
        '
        'datum_text
        '
        Me.datum_text.Location = New System.Drawing.Point(165, 186)
        Me.datum_text.Name = "datum_text"
        Me.datum_text.Size = New System.Drawing.Size(250, 20)
        Me.datum_text.Text = "Ellipsoid"
        Me.datum_text.ReadOnly = True
        '
        'select_geoid_btn
        '
        Me.select_geoid_btn.Location = New System.Drawing.Point(420, 184)
        Me.select_geoid_btn.Name = "select_geoid_btn"
        Me.select_geoid_btn.Size = New System.Drawing.Size(40, 26)
        Me.select_geoid_btn.Text = "..."
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(370, 224)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(90, 26)
        Me.Button7.Text = "APPLY"
        Me.Controls.Add(Me.wgs84_radio)
        Me.Controls.Add(Me.projected_radio)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.selected_global_proiection)
        Me.Controls.Add(Me.select_projection_btn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.local_cslist)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.epsg_text)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.proj4_string_txt)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.datum_text)
        Me.Controls.Add(Me.select_geoid_btn)
        Me.Controls.Add(Me.Button7)
        Me.ClientSize = New System.Drawing.Size(472, 262)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CS_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Coordinate System"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub select_projection_btn_Click(sender As Object, e As EventArgs) Handles select_projection_btn.Click
        Projections_form.ShowDialog()
    End Sub

    Private Sub select_geoid_btn_Click(sender As Object, e As EventArgs) Handles select_geoid_btn.Click
        datum_form.ShowDialog()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
