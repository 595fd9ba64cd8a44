''' <summary>The geotag dialog: one row per photo with its computed position.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class geotg_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds three values per photo: grid row k uses items 3k, 3k+1 and 3k+2, so row 2 reads items
    ''' 6, 7 and 8. The third is the ellipsoid height, and the list needs three items for every row.
    ''' </summary>
    Public geo_coords As New ArrayList
    ''' <summary>
    ''' One GPS time per grid row, by row index, written to the GPS Time column.
    ''' </summary>
    Public tsg As New ArrayList
    Public jgdlst As New ArrayList

    Friend WithEvents geotag_label As System.Windows.Forms.Label
    ''' <summary>
    ''' The column order fixes the indexes used below: 2 easting, 3 northing, 4 ellipsoid height, 5
    ''' altitude, 7 GPS time.
    ''' </summary>
    Public WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents SortGridView As System.Windows.Forms.DataGridView
    Friend WithEvents geotag_lbl2 As System.Windows.Forms.Label
    Friend WithEvents geotag As System.Windows.Forms.Button
    Friend WithEvents export As System.Windows.Forms.Button
    Friend WithEvents exportgroundphotos As System.Windows.Forms.Button
    Friend WithEvents imu_panel As System.Windows.Forms.Panel
    Friend WithEvents IMU_Button As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Accu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Sub InitializeComponent()
        Me.geotag_label = New System.Windows.Forms.Label()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.SortGridView = New System.Windows.Forms.DataGridView()
        Me.geotag_lbl2 = New System.Windows.Forms.Label()
        Me.geotag = New System.Windows.Forms.Button()
        Me.export = New System.Windows.Forms.Button()
        Me.exportgroundphotos = New System.Windows.Forms.Button()
        Me.imu_panel = New System.Windows.Forms.Panel()
        Me.IMU_Button = New System.Windows.Forms.Button()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Accu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SuspendLayout()
        '
        'geotag_label
        '
        Me.geotag_label.Location = New System.Drawing.Point(12, 12)
        Me.geotag_label.Name = "geotag_label"
        Me.geotag_label.Size = New System.Drawing.Size(500, 20)
        Me.geotag_label.Text = "Photos"
        '
        'DataGridView2
        '
        Me.DataGridView2.Location = New System.Drawing.Point(12, 36)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(860, 380)
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column6, Me.Column3, Me.Column4, Me.Column5, Me.Accu, Me.Column9, Me.Column10, Me.Column12, Me.Column11})
        '
        'Column1
        '
        Me.Column1.HeaderText = "Image"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 95
        '
        'Column2
        '
        Me.Column2.HeaderText = "Time"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 75
        '
        'Column6
        '
        Me.Column6.HeaderText = "Easting / Lon"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 95
        '
        'Column3
        '
        Me.Column3.HeaderText = "Northing / Lat"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 95
        '
        'Column4
        '
        Me.Column4.HeaderText = "Ell. Height"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 75
        '
        'Column5
        '
        Me.Column5.HeaderText = "Altitude"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 70
        '
        'Accu
        '
        Me.Accu.HeaderText = "Accuracy"
        Me.Accu.Name = "Accu"
        Me.Accu.Width = 60
        '
        'Column9
        '
        Me.Column9.HeaderText = "GPS Time"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 80
        '
        'Column10
        '
        Me.Column10.HeaderText = "Yaw"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 55
        '
        'Column12
        '
        Me.Column12.HeaderText = "Pitch"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 55
        '
        'Column11
        '
        Me.Column11.HeaderText = "Roll"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 55
        '
        'SortGridView
        '
        Me.SortGridView.Location = New System.Drawing.Point(12, 36)
        Me.SortGridView.Name = "SortGridView"
        Me.SortGridView.Size = New System.Drawing.Size(100, 100)
        Me.SortGridView.Visible = False
        Me.SortGridView.AllowUserToAddRows = False
        '
        'geotag_lbl2
        '
        Me.geotag_lbl2.Location = New System.Drawing.Point(12, 424)
        Me.geotag_lbl2.Name = "geotag_lbl2"
        Me.geotag_lbl2.Size = New System.Drawing.Size(500, 20)
        '
        'geotag
        '
        Me.geotag.Location = New System.Drawing.Point(500, 450)
        Me.geotag.Name = "geotag"
        Me.geotag.Size = New System.Drawing.Size(110, 26)
        Me.geotag.Text = "Geotag"
        '
        'export
        '
        Me.export.Location = New System.Drawing.Point(616, 450)
        Me.export.Name = "export"
        Me.export.Size = New System.Drawing.Size(110, 26)
        Me.export.Text = "Export CSV"
        '
        'exportgroundphotos
        '
        Me.exportgroundphotos.Location = New System.Drawing.Point(732, 450)
        Me.exportgroundphotos.Name = "exportgroundphotos"
        Me.exportgroundphotos.Size = New System.Drawing.Size(140, 26)
        Me.exportgroundphotos.Text = "Export ground"
        '
        'imu_panel
        '
        Me.imu_panel.Location = New System.Drawing.Point(12, 450)
        Me.imu_panel.Name = "imu_panel"
        Me.imu_panel.Size = New System.Drawing.Size(300, 30)
        Me.imu_panel.Visible = False
        '
        'IMU_Button
        '
        Me.IMU_Button.Location = New System.Drawing.Point(0, 2)
        Me.IMU_Button.Name = "IMU_Button"
        Me.IMU_Button.Size = New System.Drawing.Size(110, 26)
        Me.IMU_Button.Text = "Apply IMU"
        Me.Controls.Add(Me.geotag_label)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.SortGridView)
        Me.Controls.Add(Me.geotag_lbl2)
        Me.Controls.Add(Me.geotag)
        Me.Controls.Add(Me.export)
        Me.Controls.Add(Me.exportgroundphotos)
        Me.Controls.Add(Me.imu_panel)
        Me.imu_panel.Controls.Add(Me.IMU_Button)
        Me.ClientSize = New System.Drawing.Size(884, 492)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "geotg_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Geotag Photos"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ' Each showing fills the position columns from geo_coords and tsg, which Form1 hands over
    ' just before: x and y and the height in the chosen coordinate system and height reference.
    Private Sub geotg_form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Hiding the form also raises VisibleChanged, so only a showing refills the columns.
        If Not Visible Then Exit Sub
        For k = 0 To DataGridView2.RowCount - 1
            Dim p = Form1.coords_to_projected(geo_coords(3 * k), geo_coords(3 * k + 1), geo_coords(3 * k + 2))
            DataGridView2(2, k).Value = p(0) : DataGridView2(3, k).Value = p(1)
            ' Column 4 keeps the raw third value, while column 5 takes the third value that
            ' coords_to_projected returns.
            DataGridView2(4, k).Value = geo_coords(3 * k + 2) : DataGridView2(5, k).Value = p(2)
            DataGridView2(7, k).Value = tsg(k)
        Next
    End Sub

    Private Sub geotag_Click(sender As Object, e As EventArgs) Handles geotag.Click
        ' Both flags are set only after geotag_with_wgs returns, so an exception there leaves them
        ' unchanged.
        Form1.geotag_with_wgs()
        Form1.is_geotagged = True
        VerityCloud.geotagged = True
    End Sub
End Class
