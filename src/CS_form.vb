Imports System.Text.RegularExpressions
Imports DotSpatial.Projections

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

    ''' <summary>
    ''' Opens Projections_form modally and reads nothing back; apply_cs later takes the projection
    ''' name from selected_global_proiection.
    ''' </summary>
    Private Sub select_projection_btn_Click(sender As Object, e As EventArgs) Handles select_projection_btn.Click
        Projections_form.ShowDialog()
    End Sub

    Private Sub select_geoid_btn_Click(sender As Object, e As EventArgs) Handles select_geoid_btn.Click
        datum_form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Picking a local system switches to projected mode. It does not clear the EPSG or proj4
    ''' boxes, and apply_cs checks those boxes first.
    ''' </summary>
    Private Sub local_cslist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles local_cslist.SelectedIndexChanged
        If local_cslist.SelectedIndex >= 0 Then projected_radio.Checked = True
    End Sub

    ''' <summary>
    ''' apply_cs throws on a non-numeric EPSG code or an unknown projection name. DialogResult is
    ''' then left unset, so the dialog stays open. Form1 fields assigned before the throw keep their
    ''' new values.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Try
            apply_cs()
            DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show("The coordinate system could not be set: " & ex.Message, "Warning!")
        End Try
    End Sub

    ''' <summary>
    ''' Sets what the conversions read from the dialog: WGS84, or else the EPSG code, the proj4
    ''' string, the local system or the projection from the list, the first of them that is filled
    ''' in; and the geoid shown.
    ''' </summary>
    Public Sub apply_cs()
        Dim name As String = selected_global_proiection.Text
        ' Both flags are cleared on every apply, so an earlier British National Grid choice cannot
        ' carry into another system.
        Form1.OSTN02 = False
        Form1.OSTN15 = False
        ' Order of precedence: the WGS radio, then EPSG, proj4, the local list, and finally the
        ' global projection name.
        If wgs84_radio.Checked Then
            Form1.Projection = "WGS"
        ElseIf epsg_text.Text <> "" Then
            Form1.projections = ProjectionInfo.FromEpsgCode(CInt(epsg_text.Text))
            Form1.Projection = "EPSG"
        ElseIf proj4_string_txt.Text <> "" Then
            name = proj4_string_txt.Text
            Form1.projections = ProjectionInfo.FromProj4String(name)
            Form1.Projection = "Proj4"
        ElseIf local_cslist.SelectedIndex >= 0 Then
            ' The named grids, as the list entries name them; custom.xml entries are XML, and any
            ' other entry is a fitted Local_CS system.
            name = local_cslist.Text
            Form1.local_projection = name
            Form1.Projection = If(Form1.custom_xml.Contains(name), "XML", "Local_CS")
            ' Matching uses Contains and the loop does not stop, so the last matching grid in this
            ' array wins.
            For Each grid In {"Higgins", "BW66", "Pcg94", "Barron", "WCCS", "Spartanburg", "Harbor", "Tezak", "TTI", "Valmy", "Ontario"}
                If name.Contains(grid) Then Form1.Projection = grid
            Next
            If name = "Belgian Lambert 72" Then Form1.Projection = "BL72"
            ' For example, "BW66 South" first becomes BW66 through the loop, then BW66s here.
            If Form1.Projection = "BW66" And name.EndsWith("South") Then Form1.Projection = "BW66s"
            ' The digits must follow "Zone" with no space, so "X Zone55" sets UTM_zone to 55.
            ' "Zone 55" does not match, and the earlier UTM_zone stays.
            Dim zone = Regex.Match(name, "Zone(\d+)")
            If zone.Success Then Form1.UTM_zone = zone.Groups(1).Value
        ElseIf name.StartsWith("GDA2020 MGA Zone ") Then
            Form1.Projection = "GDA2020"
            Form1.UTM_zone = name.Substring(17)
        ElseIf name.StartsWith("JapanZone_") Then
            ' JGD sets no projections; coords_to_projected reads precomputed values instead.
            Form1.Projection = "JGD"
        Else
            Form1.OSTN02 = name.EndsWith("National Grid 2002")
            Form1.OSTN15 = name.EndsWith("National Grid 2015")
            ' Both OSTN choices look up the BritishNationalGrid field. Any other name must equal a
            ' field name exactly, or find_projection throws.
            Form1.projections = find_projection(If(Form1.OSTN02 Or Form1.OSTN15, "BritishNationalGrid", name))
            Form1.Projection = "Global"
        End If
        Form1.Custom_CS = Not wgs84_radio.Checked
        ' Contains is case-sensitive, and is_feet can only be true for a non-WGS choice.
        Form1.is_feet = Form1.Custom_CS And (name.Contains("Feet") Or name.Contains("FTUS") Or name.Contains("ft"))
        ' With the default "Ellipsoid", coords_to_wgs keeps the input height and adds no geoid
        ' undulation.
        Form1.geoid_name = datum_text.Text
        Form1.dat_name = Form1.geoid_name
        ' Runs last, after every Form1 field has been set.
        Form1.update_labels()
    End Sub

    ''' <summary>The system of that name among the categories of KnownCoordinateSystems.Projected.</summary>
    Private Function find_projection(name As String) As ProjectionInfo
        ' Each public field of KnownCoordinateSystems.Projected is a category object, and its
        ' type's fields are the systems. The first category holding a field with that name is
        ' returned.
        For Each category In KnownCoordinateSystems.Projected.GetType().GetFields()
            Dim system = category.FieldType.GetField(name)
            If system IsNot Nothing Then Return system.GetValue(category.GetValue(KnownCoordinateSystems.Projected))
        Next
        Throw New ArgumentException("No projection is chosen.")
    End Function
End Class
