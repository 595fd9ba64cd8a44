<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Base_station_frm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.single_radio = New System.Windows.Forms.RadioButton()
        Me.rinex_radio = New System.Windows.Forms.RadioButton()
        Me.network_radio = New System.Windows.Forms.RadioButton()
        Me.base_info = New System.Windows.Forms.PictureBox()
        Me.base_panel = New System.Windows.Forms.GroupBox()
        Me.BaseLog = New System.Windows.Forms.TextBox()
        Me.OpenBase = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ant_type = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BaseHeight = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.apc_text = New System.Windows.Forms.TextBox()
        Me.rnx_hdr_projected = New System.Windows.Forms.CheckBox()
        Me.enter_base_coords_chk = New System.Windows.Forms.CheckBox()
        Me.load_st_box = New System.Windows.Forms.CheckBox()
        Me.dd = New System.Windows.Forms.RadioButton()
        Me.DMS = New System.Windows.Forms.RadioButton()
        Me.set_prjs_btn = New System.Windows.Forms.Button()
        Me.coords_label = New System.Windows.Forms.Label()
        Me.coord_label_base_station = New System.Windows.Forms.Label()
        Me.base_station_cs_change_button = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.N_cs = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.E_cs = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.H_cs = New System.Windows.Forms.TextBox()
        Me.Height_label = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.calculated_cs = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ubx2rnx = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.net_box = New System.Windows.Forms.GroupBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Country_lst = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.net_usr = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.net_pass = New System.Windows.Forms.TextBox()
        Me.remem_chk = New System.Windows.Forms.CheckBox()
        Me.sign_up = New System.Windows.Forms.LinkLabel()
        Me.Get_cors_btn = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.CorsGridView = New System.Windows.Forms.DataGridView()
        Me.getcors_btn = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.allday_api = New System.Windows.Forms.TextBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cID = New System.Windows.Forms.TextBox()
        Me.Secret = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.show_allday_lst = New System.Windows.Forms.Button()
        Me.download_allday = New System.Windows.Forms.Button()
        Me.Allday_gridview = New System.Windows.Forms.DataGridView()
        Me.lng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.juser_txt = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.jpass_txt = New System.Windows.Forms.TextBox()
        Me.j_rembox = New System.Windows.Forms.CheckBox()
        Me.get_vrs_btn = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ok_btn = New System.Windows.Forms.Button()
        Me.SortGridView = New System.Windows.Forms.DataGridView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1.SuspendLayout()
        CType(Me.base_info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.base_panel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.net_box.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.CorsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.Allday_gridview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.SortGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.single_radio)
        Me.GroupBox1.Controls.Add(Me.rinex_radio)
        Me.GroupBox1.Controls.Add(Me.network_radio)
        Me.GroupBox1.Controls.Add(Me.base_info)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(420, 58)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Base station source"
        '
        'single_radio
        '
        Me.single_radio.Location = New System.Drawing.Point(8, 22)
        Me.single_radio.Name = "single_radio"
        Me.single_radio.Size = New System.Drawing.Size(120, 26)
        Me.single_radio.TabIndex = 0
        Me.single_radio.Text = "Single (no base)"
        Me.single_radio.UseVisualStyleBackColor = True
        '
        'rinex_radio
        '
        Me.rinex_radio.Location = New System.Drawing.Point(134, 22)
        Me.rinex_radio.Name = "rinex_radio"
        Me.rinex_radio.Size = New System.Drawing.Size(120, 26)
        Me.rinex_radio.TabIndex = 1
        Me.rinex_radio.Text = "Base log / RINEX"
        Me.rinex_radio.UseVisualStyleBackColor = True
        Me.rinex_radio.Checked = True
        '
        'network_radio
        '
        Me.network_radio.Location = New System.Drawing.Point(260, 22)
        Me.network_radio.Name = "network_radio"
        Me.network_radio.Size = New System.Drawing.Size(120, 26)
        Me.network_radio.TabIndex = 2
        Me.network_radio.Text = "Network (CORS)"
        Me.network_radio.UseVisualStyleBackColor = True
        '
        'base_info
        '
        Me.base_info.Cursor = System.Windows.Forms.Cursors.Hand
        Me.base_info.Image = My.Resources.btn
        Me.base_info.Location = New System.Drawing.Point(392, 27)
        Me.base_info.Name = "base_info"
        Me.base_info.Size = New System.Drawing.Size(16, 16)
        Me.base_info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.base_info.TabIndex = 3
        Me.base_info.TabStop = False
        '
        'base_panel
        '
        Me.base_panel.Controls.Add(Me.BaseLog)
        Me.base_panel.Controls.Add(Me.OpenBase)
        Me.base_panel.Controls.Add(Me.PictureBox1)
        Me.base_panel.Controls.Add(Me.Label8)
        Me.base_panel.Controls.Add(Me.ant_type)
        Me.base_panel.Controls.Add(Me.Label7)
        Me.base_panel.Controls.Add(Me.BaseHeight)
        Me.base_panel.Controls.Add(Me.Label60)
        Me.base_panel.Controls.Add(Me.apc_text)
        Me.base_panel.Controls.Add(Me.rnx_hdr_projected)
        Me.base_panel.Controls.Add(Me.enter_base_coords_chk)
        Me.base_panel.Controls.Add(Me.load_st_box)
        Me.base_panel.Controls.Add(Me.dd)
        Me.base_panel.Controls.Add(Me.DMS)
        Me.base_panel.Controls.Add(Me.set_prjs_btn)
        Me.base_panel.Controls.Add(Me.coords_label)
        Me.base_panel.Controls.Add(Me.coord_label_base_station)
        Me.base_panel.Controls.Add(Me.base_station_cs_change_button)
        Me.base_panel.Controls.Add(Me.Label11)
        Me.base_panel.Controls.Add(Me.N_cs)
        Me.base_panel.Controls.Add(Me.TextBox1)
        Me.base_panel.Controls.Add(Me.TextBox2)
        Me.base_panel.Controls.Add(Me.TextBox3)
        Me.base_panel.Controls.Add(Me.Label10)
        Me.base_panel.Controls.Add(Me.E_cs)
        Me.base_panel.Controls.Add(Me.TextBox6)
        Me.base_panel.Controls.Add(Me.TextBox5)
        Me.base_panel.Controls.Add(Me.TextBox4)
        Me.base_panel.Controls.Add(Me.Label14)
        Me.base_panel.Controls.Add(Me.H_cs)
        Me.base_panel.Controls.Add(Me.Height_label)
        Me.base_panel.Controls.Add(Me.PictureBox5)
        Me.base_panel.Controls.Add(Me.Label15)
        Me.base_panel.Controls.Add(Me.calculated_cs)
        Me.base_panel.Location = New System.Drawing.Point(12, 78)
        Me.base_panel.Name = "base_panel"
        Me.base_panel.Size = New System.Drawing.Size(420, 446)
        Me.base_panel.TabIndex = 1
        Me.base_panel.TabStop = False
        Me.base_panel.Text = "Base station log and coordinates"
        '
        'BaseLog
        '
        Me.BaseLog.Location = New System.Drawing.Point(10, 24)
        Me.BaseLog.Name = "BaseLog"
        Me.BaseLog.Size = New System.Drawing.Size(262, 20)
        Me.BaseLog.TabIndex = 0
        '
        'OpenBase
        '
        Me.OpenBase.Location = New System.Drawing.Point(278, 21)
        Me.OpenBase.Name = "OpenBase"
        Me.OpenBase.Size = New System.Drawing.Size(104, 26)
        Me.OpenBase.TabIndex = 1
        Me.OpenBase.Text = "Open base log..."
        Me.OpenBase.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(388, 23)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(22, 22)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 60)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Antenna type:"
        '
        'ant_type
        '
        Me.ant_type.Location = New System.Drawing.Point(130, 57)
        Me.ant_type.Name = "ant_type"
        Me.ant_type.Size = New System.Drawing.Size(280, 20)
        Me.ant_type.TabIndex = 4
        Me.ant_type.Text = "Unknown"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Antenna height (m):"
        '
        'BaseHeight
        '
        Me.BaseHeight.Location = New System.Drawing.Point(130, 85)
        Me.BaseHeight.Name = "BaseHeight"
        Me.BaseHeight.Size = New System.Drawing.Size(80, 20)
        Me.BaseHeight.TabIndex = 6
        Me.BaseHeight.Text = "0"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(224, 88)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(100, 13)
        Me.Label60.TabIndex = 7
        Me.Label60.Text = "Phase centre (m):"
        '
        'apc_text
        '
        Me.apc_text.Location = New System.Drawing.Point(330, 85)
        Me.apc_text.Name = "apc_text"
        Me.apc_text.Size = New System.Drawing.Size(80, 20)
        Me.apc_text.TabIndex = 8
        Me.apc_text.Text = "0"
        '
        'rnx_hdr_projected
        '
        Me.rnx_hdr_projected.AutoSize = True
        Me.rnx_hdr_projected.Location = New System.Drawing.Point(10, 120)
        Me.rnx_hdr_projected.Name = "rnx_hdr_projected"
        Me.rnx_hdr_projected.Size = New System.Drawing.Size(222, 17)
        Me.rnx_hdr_projected.TabIndex = 9
        Me.rnx_hdr_projected.Text = "Use the position in the RINEX header"
        Me.rnx_hdr_projected.UseVisualStyleBackColor = True
        '
        'enter_base_coords_chk
        '
        Me.enter_base_coords_chk.AutoSize = True
        Me.enter_base_coords_chk.Location = New System.Drawing.Point(10, 144)
        Me.enter_base_coords_chk.Name = "enter_base_coords_chk"
        Me.enter_base_coords_chk.Size = New System.Drawing.Size(180, 17)
        Me.enter_base_coords_chk.TabIndex = 10
        Me.enter_base_coords_chk.Text = "Enter base station coordinates"
        Me.enter_base_coords_chk.UseVisualStyleBackColor = True
        '
        'load_st_box
        '
        Me.load_st_box.AutoSize = True
        Me.load_st_box.Location = New System.Drawing.Point(10, 168)
        Me.load_st_box.Name = "load_st_box"
        Me.load_st_box.Size = New System.Drawing.Size(186, 17)
        Me.load_st_box.TabIndex = 11
        Me.load_st_box.Text = "Load saved base station settings"
        Me.load_st_box.UseVisualStyleBackColor = True
        '
        'dd
        '
        Me.dd.AutoSize = True
        Me.dd.Checked = True
        Me.dd.Location = New System.Drawing.Point(10, 198)
        Me.dd.Name = "dd"
        Me.dd.Size = New System.Drawing.Size(103, 17)
        Me.dd.TabIndex = 12
        Me.dd.TabStop = True
        Me.dd.Text = "Decimal degrees"
        Me.dd.UseVisualStyleBackColor = True
        '
        'DMS
        '
        Me.DMS.AutoSize = True
        Me.DMS.Location = New System.Drawing.Point(130, 198)
        Me.DMS.Name = "DMS"
        Me.DMS.Size = New System.Drawing.Size(126, 17)
        Me.DMS.TabIndex = 13
        Me.DMS.Text = "Deg / Min / Sec"
        Me.DMS.UseVisualStyleBackColor = True
        '
        'set_prjs_btn
        '
        Me.set_prjs_btn.Location = New System.Drawing.Point(270, 193)
        Me.set_prjs_btn.Name = "set_prjs_btn"
        Me.set_prjs_btn.Size = New System.Drawing.Size(140, 26)
        Me.set_prjs_btn.TabIndex = 14
        Me.set_prjs_btn.Text = "Coordinate system..."
        Me.set_prjs_btn.UseVisualStyleBackColor = True
        '
        'coords_label
        '
        Me.coords_label.Location = New System.Drawing.Point(10, 228)
        Me.coords_label.Name = "coords_label"
        Me.coords_label.Size = New System.Drawing.Size(400, 18)
        Me.coords_label.TabIndex = 15
        Me.coords_label.Text = "WGS84"
        '
        'coord_label_base_station
        '
        Me.coord_label_base_station.Location = New System.Drawing.Point(10, 252)
        Me.coord_label_base_station.Name = "coord_label_base_station"
        Me.coord_label_base_station.Size = New System.Drawing.Size(254, 30)
        Me.coord_label_base_station.TabIndex = 16
        Me.coord_label_base_station.Text = "(Coordinates are in WGS84)"
        Me.coord_label_base_station.Visible = False
        '
        'base_station_cs_change_button
        '
        Me.base_station_cs_change_button.Location = New System.Drawing.Point(270, 249)
        Me.base_station_cs_change_button.Name = "base_station_cs_change_button"
        Me.base_station_cs_change_button.Size = New System.Drawing.Size(140, 26)
        Me.base_station_cs_change_button.TabIndex = 17
        Me.base_station_cs_change_button.Text = "Change..."
        Me.base_station_cs_change_button.UseVisualStyleBackColor = True
        Me.base_station_cs_change_button.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 295)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(45, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Latitude"
        '
        'N_cs
        '
        Me.N_cs.Location = New System.Drawing.Point(100, 292)
        Me.N_cs.Name = "N_cs"
        Me.N_cs.Size = New System.Drawing.Size(200, 20)
        Me.N_cs.TabIndex = 19
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(100, 292)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(50, 20)
        Me.TextBox1.TabIndex = 20
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(156, 292)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(40, 20)
        Me.TextBox2.TabIndex = 21
        Me.TextBox2.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(202, 292)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(98, 20)
        Me.TextBox3.TabIndex = 22
        Me.TextBox3.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 323)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(54, 13)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Longitude"
        '
        'E_cs
        '
        Me.E_cs.Location = New System.Drawing.Point(100, 320)
        Me.E_cs.Name = "E_cs"
        Me.E_cs.Size = New System.Drawing.Size(200, 20)
        Me.E_cs.TabIndex = 24
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(100, 320)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(50, 20)
        Me.TextBox6.TabIndex = 25
        Me.TextBox6.Visible = False
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(156, 320)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(40, 20)
        Me.TextBox5.TabIndex = 26
        Me.TextBox5.Visible = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(202, 320)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(98, 20)
        Me.TextBox4.TabIndex = 27
        Me.TextBox4.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 351)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Height (m)"
        '
        'H_cs
        '
        Me.H_cs.Location = New System.Drawing.Point(100, 348)
        Me.H_cs.Name = "H_cs"
        Me.H_cs.Size = New System.Drawing.Size(200, 20)
        Me.H_cs.TabIndex = 29
        '
        'Height_label
        '
        Me.Height_label.AutoSize = True
        Me.Height_label.Location = New System.Drawing.Point(306, 351)
        Me.Height_label.Name = "Height_label"
        Me.Height_label.Size = New System.Drawing.Size(48, 13)
        Me.Height_label.TabIndex = 30
        Me.Height_label.Text = "Ellipsoid"
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(10, 384)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabIndex = 31
        Me.PictureBox5.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label15.Location = New System.Drawing.Point(30, 386)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(192, 13)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "Check coordinates (show as WGS84)"
        '
        'calculated_cs
        '
        Me.calculated_cs.Location = New System.Drawing.Point(10, 410)
        Me.calculated_cs.Name = "calculated_cs"
        Me.calculated_cs.Size = New System.Drawing.Size(400, 26)
        Me.calculated_cs.TabIndex = 33
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 534)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(190, 30)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Compressed rinex to rinex"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ubx2rnx
        '
        Me.ubx2rnx.Location = New System.Drawing.Point(210, 534)
        Me.ubx2rnx.Name = "ubx2rnx"
        Me.ubx2rnx.Size = New System.Drawing.Size(150, 30)
        Me.ubx2rnx.TabIndex = 3
        Me.ubx2rnx.Text = "UBX to rinex"
        Me.ubx2rnx.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(444, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(428, 512)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.net_box)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(420, 486)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "SmartNet"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'net_box
        '
        Me.net_box.Controls.Add(Me.PictureBox3)
        Me.net_box.Controls.Add(Me.Label3)
        Me.net_box.Controls.Add(Me.Country_lst)
        Me.net_box.Controls.Add(Me.Label4)
        Me.net_box.Controls.Add(Me.net_usr)
        Me.net_box.Controls.Add(Me.Label5)
        Me.net_box.Controls.Add(Me.net_pass)
        Me.net_box.Controls.Add(Me.remem_chk)
        Me.net_box.Controls.Add(Me.sign_up)
        Me.net_box.Controls.Add(Me.Get_cors_btn)
        Me.net_box.Location = New System.Drawing.Point(6, 6)
        Me.net_box.Name = "net_box"
        Me.net_box.Size = New System.Drawing.Size(408, 474)
        Me.net_box.TabIndex = 0
        Me.net_box.TabStop = False
        Me.net_box.Text = "SmartNet correction data"
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(382, 16)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Country:"
        '
        'Country_lst
        '
        Me.Country_lst.FormattingEnabled = True
        Me.Country_lst.Location = New System.Drawing.Point(10, 42)
        Me.Country_lst.Name = "Country_lst"
        Me.Country_lst.Size = New System.Drawing.Size(388, 238)
        Me.Country_lst.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 299)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Username:"
        '
        'net_usr
        '
        Me.net_usr.Location = New System.Drawing.Point(100, 296)
        Me.net_usr.Name = "net_usr"
        Me.net_usr.Size = New System.Drawing.Size(298, 20)
        Me.net_usr.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 327)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Password:"
        '
        'net_pass
        '
        Me.net_pass.Location = New System.Drawing.Point(100, 324)
        Me.net_pass.Name = "net_pass"
        Me.net_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.net_pass.Size = New System.Drawing.Size(298, 20)
        Me.net_pass.TabIndex = 6
        '
        'remem_chk
        '
        Me.remem_chk.AutoSize = True
        Me.remem_chk.Location = New System.Drawing.Point(100, 352)
        Me.remem_chk.Name = "remem_chk"
        Me.remem_chk.Size = New System.Drawing.Size(94, 17)
        Me.remem_chk.TabIndex = 7
        Me.remem_chk.Text = "Remember me"
        Me.remem_chk.UseVisualStyleBackColor = True
        '
        'sign_up
        '
        Me.sign_up.AutoSize = True
        Me.sign_up.Location = New System.Drawing.Point(10, 390)
        Me.sign_up.Name = "sign_up"
        Me.sign_up.Size = New System.Drawing.Size(160, 13)
        Me.sign_up.TabIndex = 8
        Me.sign_up.TabStop = True
        Me.sign_up.Text = "Sign up for a SmartNet account"
        '
        'Get_cors_btn
        '
        Me.Get_cors_btn.Location = New System.Drawing.Point(248, 430)
        Me.Get_cors_btn.Name = "Get_cors_btn"
        Me.Get_cors_btn.Size = New System.Drawing.Size(150, 30)
        Me.Get_cors_btn.TabIndex = 9
        Me.Get_cors_btn.Text = "Get correction data"
        Me.Get_cors_btn.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CorsGridView)
        Me.TabPage2.Controls.Add(Me.getcors_btn)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(420, 486)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "NOAA CORS"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'CorsGridView
        '
        Me.CorsGridView.AllowUserToAddRows = False
        Me.CorsGridView.AllowUserToDeleteRows = False
        Me.CorsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CorsGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {DataGridViewTextBoxColumn1, DataGridViewTextBoxColumn2, DataGridViewTextBoxColumn3, DataGridViewTextBoxColumn4})
        Me.CorsGridView.Location = New System.Drawing.Point(6, 6)
        Me.CorsGridView.MultiSelect = False
        Me.CorsGridView.Name = "CorsGridView"
        Me.CorsGridView.ReadOnly = True
        Me.CorsGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CorsGridView.Size = New System.Drawing.Size(408, 424)
        Me.CorsGridView.TabIndex = 0
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewTextBoxColumn1.HeaderText = "Station"
        DataGridViewTextBoxColumn1.Name = "cors_station"
        DataGridViewTextBoxColumn1.ReadOnly = True
        DataGridViewTextBoxColumn1.Width = 300
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewTextBoxColumn2.HeaderText = "Latitude"
        DataGridViewTextBoxColumn2.Name = "cors_lat"
        DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewTextBoxColumn3.HeaderText = "Longitude"
        DataGridViewTextBoxColumn3.Name = "cors_lon"
        DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewTextBoxColumn4.HeaderText = "Height"
        DataGridViewTextBoxColumn4.Name = "cors_height"
        DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'getcors_btn
        '
        Me.getcors_btn.Location = New System.Drawing.Point(264, 442)
        Me.getcors_btn.Name = "getcors_btn"
        Me.getcors_btn.Size = New System.Drawing.Size(150, 30)
        Me.getcors_btn.TabIndex = 1
        Me.getcors_btn.Text = "Download CORS data"
        Me.getcors_btn.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.allday_api)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Controls.Add(Me.cID)
        Me.TabPage3.Controls.Add(Me.Secret)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.LinkLabel1)
        Me.TabPage3.Controls.Add(Me.show_allday_lst)
        Me.TabPage3.Controls.Add(Me.download_allday)
        Me.TabPage3.Controls.Add(Me.Allday_gridview)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(420, 486)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "AllDayRTK"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "API token:"
        '
        'allday_api
        '
        Me.allday_api.Location = New System.Drawing.Point(8, 30)
        Me.allday_api.Name = "allday_api"
        Me.allday_api.Size = New System.Drawing.Size(404, 20)
        Me.allday_api.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(112, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Client ID and secret:"
        '
        'cID
        '
        Me.cID.Location = New System.Drawing.Point(8, 78)
        Me.cID.Name = "cID"
        Me.cID.Size = New System.Drawing.Size(198, 20)
        Me.cID.TabIndex = 3
        '
        'Secret
        '
        Me.Secret.Location = New System.Drawing.Point(214, 78)
        Me.Secret.Name = "Secret"
        Me.Secret.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Secret.Size = New System.Drawing.Size(198, 20)
        Me.Secret.TabIndex = 4
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(8, 106)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(94, 17)
        Me.CheckBox1.TabIndex = 5
        Me.CheckBox1.Text = "Remember me"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(214, 108)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Get a client ID and secret"
        '
        'show_allday_lst
        '
        Me.show_allday_lst.Location = New System.Drawing.Point(8, 134)
        Me.show_allday_lst.Name = "show_allday_lst"
        Me.show_allday_lst.Size = New System.Drawing.Size(160, 30)
        Me.show_allday_lst.TabIndex = 6
        Me.show_allday_lst.Text = "Show nearest stations"
        Me.show_allday_lst.UseVisualStyleBackColor = True
        '
        'download_allday
        '
        Me.download_allday.Location = New System.Drawing.Point(252, 134)
        Me.download_allday.Name = "download_allday"
        Me.download_allday.Size = New System.Drawing.Size(160, 30)
        Me.download_allday.TabIndex = 7
        Me.download_allday.Text = "Download station data"
        Me.download_allday.UseVisualStyleBackColor = True
        '
        'Allday_gridview
        '
        Me.Allday_gridview.AllowUserToAddRows = False
        Me.Allday_gridview.AllowUserToDeleteRows = False
        Me.Allday_gridview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Allday_gridview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {DataGridViewTextBoxColumn5, DataGridViewTextBoxColumn6, Me.lng, DataGridViewTextBoxColumn7, DataGridViewTextBoxColumn8})
        Me.Allday_gridview.Location = New System.Drawing.Point(8, 172)
        Me.Allday_gridview.MultiSelect = False
        Me.Allday_gridview.Name = "Allday_gridview"
        Me.Allday_gridview.ReadOnly = True
        Me.Allday_gridview.RowHeadersVisible = False
        Me.Allday_gridview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Allday_gridview.Size = New System.Drawing.Size(404, 306)
        Me.Allday_gridview.TabIndex = 8
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewTextBoxColumn5.HeaderText = "Station"
        DataGridViewTextBoxColumn5.Name = "allday_station"
        DataGridViewTextBoxColumn5.ReadOnly = True
        DataGridViewTextBoxColumn5.Width = 80
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewTextBoxColumn6.HeaderText = "Latitude"
        DataGridViewTextBoxColumn6.Name = "allday_lat"
        DataGridViewTextBoxColumn6.ReadOnly = True
        DataGridViewTextBoxColumn6.Width = 80
        '
        'lng
        '
        Me.lng.HeaderText = "Longitude"
        Me.lng.Name = "lng"
        Me.lng.ReadOnly = True
        Me.lng.Width = 80
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewTextBoxColumn7.HeaderText = "Height"
        DataGridViewTextBoxColumn7.Name = "allday_height"
        DataGridViewTextBoxColumn7.ReadOnly = True
        DataGridViewTextBoxColumn7.Width = 70
        '
        'DataGridViewTextBoxColumn8
        '
        DataGridViewTextBoxColumn8.HeaderText = "Distance (km)"
        DataGridViewTextBoxColumn8.Name = "allday_distance"
        DataGridViewTextBoxColumn8.ReadOnly = True
        DataGridViewTextBoxColumn8.Width = 90
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label2)
        Me.TabPage4.Controls.Add(Me.juser_txt)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.jpass_txt)
        Me.TabPage4.Controls.Add(Me.j_rembox)
        Me.TabPage4.Controls.Add(Me.get_vrs_btn)
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(420, 486)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "VRS"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Username:"
        '
        'juser_txt
        '
        Me.juser_txt.Location = New System.Drawing.Point(100, 14)
        Me.juser_txt.Name = "juser_txt"
        Me.juser_txt.Size = New System.Drawing.Size(220, 20)
        Me.juser_txt.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Password:"
        '
        'jpass_txt
        '
        Me.jpass_txt.Location = New System.Drawing.Point(100, 42)
        Me.jpass_txt.Name = "jpass_txt"
        Me.jpass_txt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.jpass_txt.Size = New System.Drawing.Size(220, 20)
        Me.jpass_txt.TabIndex = 3
        '
        'j_rembox
        '
        Me.j_rembox.AutoSize = True
        Me.j_rembox.Location = New System.Drawing.Point(100, 70)
        Me.j_rembox.Name = "j_rembox"
        Me.j_rembox.Size = New System.Drawing.Size(94, 17)
        Me.j_rembox.TabIndex = 4
        Me.j_rembox.Text = "Remember me"
        Me.j_rembox.UseVisualStyleBackColor = True
        '
        'get_vrs_btn
        '
        Me.get_vrs_btn.Location = New System.Drawing.Point(100, 98)
        Me.get_vrs_btn.Name = "get_vrs_btn"
        Me.get_vrs_btn.Size = New System.Drawing.Size(160, 30)
        Me.get_vrs_btn.TabIndex = 5
        Me.get_vrs_btn.Text = "Request VRS data"
        Me.get_vrs_btn.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label16.Location = New System.Drawing.Point(8, 142)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(250, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Processing the VRS request, please wait..."
        Me.Label16.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label1.Location = New System.Drawing.Point(448, 543)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Downloading correction data, please wait..."
        Me.Label1.Visible = False
        '
        'Ok_btn
        '
        Me.Ok_btn.Location = New System.Drawing.Point(792, 534)
        Me.Ok_btn.Name = "Ok_btn"
        Me.Ok_btn.Size = New System.Drawing.Size(80, 30)
        Me.Ok_btn.TabIndex = 6
        Me.Ok_btn.Text = "OK"
        Me.Ok_btn.UseVisualStyleBackColor = True
        '
        'SortGridView
        '
        Me.SortGridView.AllowUserToAddRows = False
        Me.SortGridView.Location = New System.Drawing.Point(12, 12)
        Me.SortGridView.Name = "SortGridView"
        Me.SortGridView.Size = New System.Drawing.Size(100, 100)
        Me.SortGridView.TabIndex = 7
        Me.SortGridView.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = ""
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = ""
        Me.OpenFileDialog2.Multiselect = True
        '
        'Base_station_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(884, 576)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.base_panel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ubx2rnx)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Ok_btn)
        Me.Controls.Add(Me.SortGridView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Base_station_frm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Base Station"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.base_info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.base_panel.ResumeLayout(False)
        Me.base_panel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.net_box.ResumeLayout(False)
        Me.net_box.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.CorsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.Allday_gridview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.SortGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents load_st_box As CheckBox
    Friend WithEvents calculated_cs As Label
    Friend WithEvents coord_label_base_station As Label
    Friend WithEvents enter_base_coords_chk As CheckBox
    Friend WithEvents DMS As RadioButton
    Friend WithEvents dd As RadioButton
    Friend WithEvents Label60 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents BaseLog As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Height_label As Label
    Friend WithEvents OpenBase As Button
    Friend WithEvents coords_label As Label
    Friend WithEvents rnx_hdr_projected As CheckBox
    Friend WithEvents E_cs As TextBox
    Friend WithEvents N_cs As TextBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents Label7 As Label
    Friend WithEvents BaseHeight As TextBox
    Friend WithEvents H_cs As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents OpenFileDialog2 As OpenFileDialog
    Friend WithEvents base_info As PictureBox
    Friend WithEvents single_radio As RadioButton
    Friend WithEvents rinex_radio As RadioButton
    Friend WithEvents Ok_btn As Button
    Friend WithEvents set_prjs_btn As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents network_radio As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents base_panel As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents apc_text As TextBox
    Friend WithEvents ant_type As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents net_box As GroupBox
    Friend WithEvents sign_up As LinkLabel
    Friend WithEvents remem_chk As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents net_usr As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Country_lst As ListBox
    Friend WithEvents Get_cors_btn As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents net_pass As TextBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents CorsGridView As DataGridView
    Friend WithEvents get_vrs_btn As Button
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents cID As TextBox
    Friend WithEvents Secret As TextBox
    Friend WithEvents Label12 As Label
End Class
