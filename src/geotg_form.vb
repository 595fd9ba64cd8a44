''' <summary>The geotag dialog: one row per photo with its computed position.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class geotg_form
    Inherits System.Windows.Forms.Form

    Public geo_coords As New ArrayList
    Public tsg As New ArrayList
    Public jgdlst As New ArrayList

    Friend WithEvents geotag_label As System.Windows.Forms.Label
    Public WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents SortGridView As System.Windows.Forms.DataGridView
    Friend WithEvents geotag_lbl2 As System.Windows.Forms.Label
    Friend WithEvents geotag As System.Windows.Forms.Button
    Friend WithEvents export As System.Windows.Forms.Button
    Friend WithEvents exportgroundphotos As System.Windows.Forms.Button
    Friend WithEvents imu_panel As System.Windows.Forms.Panel
    Friend WithEvents IMU_Button As System.Windows.Forms.Button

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
        Me.DataGridView2.ColumnCount = 11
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
End Class
