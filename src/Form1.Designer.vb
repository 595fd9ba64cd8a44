<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.OpenFileDialog3 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ActivateLabel = New System.Windows.Forms.Label()
        Me.WebBrowser1 = New WebEngine.WebBrowser()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.open_mrk = New System.Windows.Forms.Button()
        Me.view_graph = New System.Windows.Forms.Label()
        Me.OpenLog = New System.Windows.Forms.Button()
        Me.base_btn = New System.Windows.Forms.Button()
        Me.cam_mod_btn = New System.Windows.Forms.Button()
        Me.process = New System.Windows.Forms.Button()
        Me.open_folder = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog4 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Latitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Longitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Interval = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Accuracy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocalTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.total_events_lbl = New System.Windows.Forms.Label()
        Me.status = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.AircraftLog = New System.Windows.Forms.TextBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Undo_point = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Insert = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.status_lbl = New System.Windows.Forms.Label()
        Me.graph_box = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.cmdtext = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.basernx_label = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ppklog_label = New System.Windows.Forms.Label()
        Me.ppp_ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.events_label = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.base_time_labl = New System.Windows.Forms.Label()
        Me.ShutterDelay = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.time_label_gps = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.model_label = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.MaskAngle = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        Me.graph_box.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.DimGray
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(235, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(608, 46)
        Me.Panel1.TabIndex = 156
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        Me.Button3.BackgroundImage = CType(resources.GetObject("Button3.BackgroundImage"), System.Drawing.Image)
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.Button3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(302, 11)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(107, 28)
        Me.Button3.TabIndex = 158
        Me.Button3.Text = "Load Settings"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button4.BackColor = System.Drawing.Color.Transparent
        Me.Button4.BackgroundImage = CType(resources.GetObject("Button4.BackgroundImage"), System.Drawing.Image)
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.Button4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(175, 11)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(122, 28)
        Me.Button4.TabIndex = 157
        Me.Button4.Text = "Save Settings"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.BackColor = System.Drawing.Color.Transparent
        Me.Button2.BackgroundImage = CType(resources.GetObject("Button2.BackgroundImage"), System.Drawing.Image)
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(415, 12)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(113, 27)
        Me.Button2.TabIndex = 156
        Me.Button2.Text = "User Guide"
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'OpenFileDialog3
        '
        Me.OpenFileDialog3.FileName = "OpenFileDialog3"
        '
        'FolderBrowserDialog2
        '
        Me.FolderBrowserDialog2.Description = "Select destination to download the new version"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.DimGray
        Me.Panel5.Controls.Add(Me.ActivateLabel)
        Me.Panel5.Controls.Add(Me.WebBrowser1)
        Me.Panel5.Controls.Add(Me.Label9)
        Me.Panel5.Controls.Add(Me.Panel3)
        Me.Panel5.Controls.Add(Me.open_mrk)
        Me.Panel5.Controls.Add(Me.view_graph)
        Me.Panel5.Controls.Add(Me.OpenLog)
        Me.Panel5.Controls.Add(Me.base_btn)
        Me.Panel5.Controls.Add(Me.cam_mod_btn)
        Me.Panel5.Controls.Add(Me.process)
        Me.Panel5.Controls.Add(Me.open_folder)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(235, 675)
        Me.Panel5.TabIndex = 157
        '
        'ActivateLabel
        '
        Me.ActivateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ActivateLabel.AutoSize = True
        Me.ActivateLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ActivateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivateLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ActivateLabel.Location = New System.Drawing.Point(68, 651)
        Me.ActivateLabel.Name = "ActivateLabel"
        Me.ActivateLabel.Size = New System.Drawing.Size(91, 13)
        Me.ActivateLabel.TabIndex = 160
        Me.ActivateLabel.Text = "Activate Software"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(11, 462)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(200, 160)
        Me.WebBrowser1.TabIndex = 159
        Me.WebBrowser1.Url = New System.Uri("", System.UriKind.Relative)
        Me.WebBrowser1.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(57, 65)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(107, 24)
        Me.Label9.TabIndex = 158
        Me.Label9.Text = "Workflow :"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.PictureBox6)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(235, 46)
        Me.Panel3.TabIndex = 158
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(61, 6)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(98, 33)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 155
        Me.PictureBox6.TabStop = False
        '
        'open_mrk
        '
        Me.open_mrk.BackColor = System.Drawing.Color.Transparent
        Me.open_mrk.BackgroundImage = CType(resources.GetObject("open_mrk.BackgroundImage"), System.Drawing.Image)
        Me.open_mrk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.open_mrk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.open_mrk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.open_mrk.FlatAppearance.BorderSize = 0
        Me.open_mrk.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.open_mrk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.open_mrk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.open_mrk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.open_mrk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.open_mrk.ForeColor = System.Drawing.Color.White
        Me.open_mrk.Location = New System.Drawing.Point(-1, 152)
        Me.open_mrk.Name = "open_mrk"
        Me.open_mrk.Size = New System.Drawing.Size(233, 32)
        Me.open_mrk.TabIndex = 88
        Me.open_mrk.Text = "2. Import Timestamp MRK file"
        Me.open_mrk.UseVisualStyleBackColor = False
        '
        'view_graph
        '
        Me.view_graph.AutoSize = True
        Me.view_graph.Cursor = System.Windows.Forms.Cursors.Hand
        Me.view_graph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.view_graph.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.view_graph.Location = New System.Drawing.Point(45, 344)
        Me.view_graph.Name = "view_graph"
        Me.view_graph.Size = New System.Drawing.Size(115, 13)
        Me.view_graph.TabIndex = 143
        Me.view_graph.Text = "View Flight Path Graph"
        Me.view_graph.Visible = False
        '
        'OpenLog
        '
        Me.OpenLog.BackColor = System.Drawing.Color.Transparent
        Me.OpenLog.BackgroundImage = CType(resources.GetObject("OpenLog.BackgroundImage"), System.Drawing.Image)
        Me.OpenLog.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.OpenLog.Cursor = System.Windows.Forms.Cursors.Hand
        Me.OpenLog.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.OpenLog.FlatAppearance.BorderSize = 0
        Me.OpenLog.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.OpenLog.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OpenLog.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OpenLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OpenLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenLog.ForeColor = System.Drawing.Color.White
        Me.OpenLog.Location = New System.Drawing.Point(0, 108)
        Me.OpenLog.Name = "OpenLog"
        Me.OpenLog.Size = New System.Drawing.Size(233, 32)
        Me.OpenLog.TabIndex = 59
        Me.OpenLog.Text = "1. Import Drone Log File"
        Me.OpenLog.UseVisualStyleBackColor = False
        '
        'base_btn
        '
        Me.base_btn.BackColor = System.Drawing.Color.Transparent
        Me.base_btn.BackgroundImage = CType(resources.GetObject("base_btn.BackgroundImage"), System.Drawing.Image)
        Me.base_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.base_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.base_btn.Enabled = False
        Me.base_btn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.base_btn.FlatAppearance.BorderSize = 0
        Me.base_btn.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.base_btn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.base_btn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.base_btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.base_btn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.base_btn.ForeColor = System.Drawing.Color.White
        Me.base_btn.Location = New System.Drawing.Point(0, 197)
        Me.base_btn.Name = "base_btn"
        Me.base_btn.Size = New System.Drawing.Size(233, 32)
        Me.base_btn.TabIndex = 146
        Me.base_btn.Text = "3. Import Base Rinex File"
        Me.base_btn.UseVisualStyleBackColor = False
        '
        'cam_mod_btn
        '
        Me.cam_mod_btn.BackColor = System.Drawing.Color.Transparent
        Me.cam_mod_btn.BackgroundImage = CType(resources.GetObject("cam_mod_btn.BackgroundImage"), System.Drawing.Image)
        Me.cam_mod_btn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cam_mod_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cam_mod_btn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cam_mod_btn.FlatAppearance.BorderSize = 0
        Me.cam_mod_btn.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cam_mod_btn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cam_mod_btn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cam_mod_btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cam_mod_btn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cam_mod_btn.ForeColor = System.Drawing.Color.White
        Me.cam_mod_btn.Location = New System.Drawing.Point(11, 410)
        Me.cam_mod_btn.Name = "cam_mod_btn"
        Me.cam_mod_btn.Size = New System.Drawing.Size(200, 32)
        Me.cam_mod_btn.TabIndex = 155
        Me.cam_mod_btn.Text = "4. Select Camera Model"
        Me.cam_mod_btn.UseVisualStyleBackColor = False
        '
        'process
        '
        Me.process.BackColor = System.Drawing.Color.Transparent
        Me.process.BackgroundImage = CType(resources.GetObject("process.BackgroundImage"), System.Drawing.Image)
        Me.process.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.process.Cursor = System.Windows.Forms.Cursors.Hand
        Me.process.Enabled = False
        Me.process.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.process.FlatAppearance.BorderSize = 0
        Me.process.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.process.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.process.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.process.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.process.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.process.ForeColor = System.Drawing.Color.White
        Me.process.Location = New System.Drawing.Point(0, 240)
        Me.process.Name = "process"
        Me.process.Size = New System.Drawing.Size(233, 32)
        Me.process.TabIndex = 71
        Me.process.Tag = "0"
        Me.process.Text = "4. Process GPS Data"
        Me.process.UseVisualStyleBackColor = False
        '
        'open_folder
        '
        Me.open_folder.BackColor = System.Drawing.Color.Transparent
        Me.open_folder.BackgroundImage = CType(resources.GetObject("open_folder.BackgroundImage"), System.Drawing.Image)
        Me.open_folder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.open_folder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.open_folder.Enabled = False
        Me.open_folder.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.open_folder.FlatAppearance.BorderSize = 0
        Me.open_folder.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.open_folder.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.open_folder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.open_folder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.open_folder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.open_folder.ForeColor = System.Drawing.Color.White
        Me.open_folder.Location = New System.Drawing.Point(-1, 284)
        Me.open_folder.Name = "open_folder"
        Me.open_folder.Size = New System.Drawing.Size(233, 32)
        Me.open_folder.TabIndex = 133
        Me.open_folder.Text = "5. Open Image Folder"
        Me.open_folder.UseVisualStyleBackColor = False
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'OpenFileDialog4
        '
        Me.OpenFileDialog4.FileName = "OpenFileDialog4"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.Multiselect = True
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.MinimumWidth = 6
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 50
        '
        'Latitude
        '
        Me.Latitude.HeaderText = "Latitude"
        Me.Latitude.MinimumWidth = 6
        Me.Latitude.Name = "Latitude"
        Me.Latitude.ReadOnly = True
        Me.Latitude.Width = 125
        '
        'Longitude
        '
        Me.Longitude.HeaderText = "Longitude"
        Me.Longitude.MinimumWidth = 6
        Me.Longitude.Name = "Longitude"
        Me.Longitude.ReadOnly = True
        Me.Longitude.Width = 125
        '
        'Z
        '
        Me.Z.HeaderText = "Height_Ellipsoid"
        Me.Z.MinimumWidth = 6
        Me.Z.Name = "Z"
        Me.Z.ReadOnly = True
        Me.Z.Width = 125
        '
        'Interval
        '
        Me.Interval.HeaderText = "Trigger Interval"
        Me.Interval.MinimumWidth = 6
        Me.Interval.Name = "Interval"
        Me.Interval.ReadOnly = True
        Me.Interval.Width = 125
        '
        'Accuracy
        '
        Me.Accuracy.HeaderText = "Accuracy(m)"
        Me.Accuracy.MinimumWidth = 6
        Me.Accuracy.Name = "Accuracy"
        Me.Accuracy.ReadOnly = True
        Me.Accuracy.Width = 125
        '
        'LocalTime
        '
        Me.LocalTime.HeaderText = "Local Trigger Time"
        Me.LocalTime.MinimumWidth = 6
        Me.LocalTime.Name = "LocalTime"
        Me.LocalTime.ReadOnly = True
        Me.LocalTime.Width = 150
        '
        'total_events_lbl
        '
        Me.total_events_lbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.total_events_lbl.BackColor = System.Drawing.Color.Transparent
        Me.total_events_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total_events_lbl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.total_events_lbl.Location = New System.Drawing.Point(250, 655)
        Me.total_events_lbl.Name = "total_events_lbl"
        Me.total_events_lbl.Size = New System.Drawing.Size(299, 19)
        Me.total_events_lbl.TabIndex = 172
        '
        'status
        '
        Me.status.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.status.AutoSize = True
        Me.status.BackColor = System.Drawing.Color.White
        Me.status.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.status.ForeColor = System.Drawing.Color.Coral
        Me.status.Location = New System.Drawing.Point(408, 206)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(256, 17)
        Me.status.TabIndex = 194
        Me.status.Text = "Reading the log file, please wait..."
        Me.status.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Image = My.Resources.Resources.prog
        Me.PictureBox1.Location = New System.Drawing.Point(504, 240)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(45, 45)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 186
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'Chart1
        '
        Me.Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chart1.BackImageTransparentColor = System.Drawing.Color.Transparent
        Me.Chart1.BackSecondaryColor = System.Drawing.Color.Transparent
        Me.Chart1.BorderlineColor = System.Drawing.Color.Silver
        Me.Chart1.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Me.Chart1.BorderSkin.PageColor = System.Drawing.Color.WhiteSmoke
        ChartArea1.AxisX.IsStartedFromZero = False
        ChartArea1.AxisX.LabelStyle.Enabled = False
        ChartArea1.AxisX.MaximumAutoSize = 90!
        ChartArea1.AxisX2.Maximum = 139.05R
        ChartArea1.AxisX2.Minimum = 139.04R
        ChartArea1.AxisY.IsStartedFromZero = False
        ChartArea1.AxisY.LabelStyle.Enabled = False
        ChartArea1.AxisY.MaximumAutoSize = 90!
        ChartArea1.BackColor = System.Drawing.Color.White
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Enabled = False
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(242, 54)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Excel
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series1.Color = System.Drawing.Color.OldLace
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(597, 395)
        Me.Chart1.TabIndex = 185
        Me.Chart1.Text = "Chart1"
        '
        'AircraftLog
        '
        Me.AircraftLog.Enabled = False
        Me.AircraftLog.Location = New System.Drawing.Point(842, 638)
        Me.AircraftLog.Margin = New System.Windows.Forms.Padding(2)
        Me.AircraftLog.Name = "AircraftLog"
        Me.AircraftLog.Size = New System.Drawing.Size(134, 22)
        Me.AircraftLog.TabIndex = 207
        Me.AircraftLog.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Latitude, Me.Longitude, Me.Z, Me.Interval, Me.Accuracy, Me.LocalTime})
        Me.DataGridView1.Location = New System.Drawing.Point(252, 510)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.Size = New System.Drawing.Size(585, 136)
        Me.DataGridView1.TabIndex = 201
        '
        'Undo_point
        '
        Me.Undo_point.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Undo_point.BackColor = System.Drawing.Color.Transparent
        Me.Undo_point.BackgroundImage = CType(resources.GetObject("Undo_point.BackgroundImage"), System.Drawing.Image)
        Me.Undo_point.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Undo_point.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Undo_point.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Undo_point.ForeColor = System.Drawing.Color.SeaShell
        Me.Undo_point.Location = New System.Drawing.Point(770, 460)
        Me.Undo_point.Name = "Undo_point"
        Me.Undo_point.Size = New System.Drawing.Size(75, 28)
        Me.Undo_point.TabIndex = 206
        Me.Undo_point.Text = "Undo"
        Me.Undo_point.UseVisualStyleBackColor = False
        Me.Undo_point.Visible = False
        '
        'Label23
        '
        Me.Label23.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label23.Image = CType(resources.GetObject("Label23.Image"), System.Drawing.Image)
        Me.Label23.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label23.Location = New System.Drawing.Point(250, 466)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 15)
        Me.Label23.TabIndex = 203
        Me.Label23.Text = "      3cm accuracy"
        '
        'Insert
        '
        Me.Insert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Insert.BackColor = System.Drawing.Color.Transparent
        Me.Insert.BackgroundImage = CType(resources.GetObject("Insert.BackgroundImage"), System.Drawing.Image)
        Me.Insert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Insert.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Insert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Insert.ForeColor = System.Drawing.Color.SeaShell
        Me.Insert.Location = New System.Drawing.Point(669, 460)
        Me.Insert.Name = "Insert"
        Me.Insert.Size = New System.Drawing.Size(95, 28)
        Me.Insert.TabIndex = 202
        Me.Insert.Text = "Insert new point"
        Me.Insert.UseVisualStyleBackColor = False
        Me.Insert.Visible = False
        '
        'Label25
        '
        Me.Label25.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label25.Image = CType(resources.GetObject("Label25.Image"), System.Drawing.Image)
        Me.Label25.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label25.Location = New System.Drawing.Point(479, 466)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(91, 15)
        Me.Label25.TabIndex = 205
        Me.Label25.Text = "     5m accuracy"
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label24.Image = CType(resources.GetObject("Label24.Image"), System.Drawing.Image)
        Me.Label24.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label24.Location = New System.Drawing.Point(356, 466)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(107, 15)
        Me.Label24.TabIndex = 204
        Me.Label24.Text = "      25cm accuracy"
        '
        'Panel7
        '
        Me.Panel7.AutoSize = True
        Me.Panel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.status_lbl)
        Me.Panel7.Controls.Add(Me.graph_box)
        Me.Panel7.Controls.Add(Me.cmdtext)
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Controls.Add(Me.basernx_label)
        Me.Panel7.Controls.Add(Me.Label7)
        Me.Panel7.Controls.Add(Me.ppklog_label)
        Me.Panel7.Controls.Add(Me.ppp_ProgressBar)
        Me.Panel7.Controls.Add(Me.Label1)
        Me.Panel7.Controls.Add(Me.Label19)
        Me.Panel7.Controls.Add(Me.Label3)
        Me.Panel7.Controls.Add(Me.events_label)
        Me.Panel7.Controls.Add(Me.Label5)
        Me.Panel7.Controls.Add(Me.base_time_labl)
        Me.Panel7.Controls.Add(Me.ShutterDelay)
        Me.Panel7.Controls.Add(Me.Label4)
        Me.Panel7.Controls.Add(Me.time_label_gps)
        Me.Panel7.Controls.Add(Me.Label16)
        Me.Panel7.Controls.Add(Me.model_label)
        Me.Panel7.Controls.Add(Me.ProgressBar1)
        Me.Panel7.Controls.Add(Me.MaskAngle)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel7.Location = New System.Drawing.Point(843, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(389, 675)
        Me.Panel7.TabIndex = 123
        '
        'status_lbl
        '
        Me.status_lbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.status_lbl.BackColor = System.Drawing.Color.Transparent
        Me.status_lbl.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.status_lbl.ForeColor = System.Drawing.Color.DimGray
        Me.status_lbl.Location = New System.Drawing.Point(8, 548)
        Me.status_lbl.Name = "status_lbl"
        Me.status_lbl.Size = New System.Drawing.Size(181, 19)
        Me.status_lbl.TabIndex = 162
        '
        'graph_box
        '
        Me.graph_box.Controls.Add(Me.Label11)
        Me.graph_box.Controls.Add(Me.Label10)
        Me.graph_box.Controls.Add(Me.Label8)
        Me.graph_box.Controls.Add(Me.PictureBox4)
        Me.graph_box.Controls.Add(Me.PictureBox2)
        Me.graph_box.Controls.Add(Me.Chart2)
        Me.graph_box.Location = New System.Drawing.Point(6, 401)
        Me.graph_box.Name = "graph_box"
        Me.graph_box.Size = New System.Drawing.Size(378, 123)
        Me.graph_box.TabIndex = 161
        Me.graph_box.TabStop = False
        Me.graph_box.Visible = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Teal
        Me.Label11.Location = New System.Drawing.Point(10, 13)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(267, 19)
        Me.Label11.TabIndex = 162
        Me.Label11.Text = "Time overlap graph of base station and PPK rinex files"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.DimGray
        Me.Label10.Location = New System.Drawing.Point(268, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(30, 19)
        Me.Label10.TabIndex = 163
        Me.Label10.Text = "PPK:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.DimGray
        Me.Label8.Location = New System.Drawing.Point(268, 51)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 19)
        Me.Label8.TabIndex = 162
        Me.Label8.Text = "Base:"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.r
        Me.PictureBox4.Location = New System.Drawing.Point(308, 33)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(12, 9)
        Me.PictureBox4.TabIndex = 162
        Me.PictureBox4.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.b
        Me.PictureBox2.Location = New System.Drawing.Point(308, 53)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(12, 9)
        Me.PictureBox2.TabIndex = 161
        Me.PictureBox2.TabStop = False
        '
        'Chart2
        '
        Me.Chart2.BackColor = System.Drawing.Color.Transparent
        Me.Chart2.BorderlineColor = System.Drawing.Color.Transparent
        ChartArea2.BackColor = System.Drawing.Color.Transparent
        ChartArea2.BorderWidth = 0
        ChartArea2.Name = "ChartArea1"
        Me.Chart2.ChartAreas.Add(ChartArea2)
        Me.Chart2.Location = New System.Drawing.Point(19, 80)
        Me.Chart2.Name = "Chart2"
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Series3.Name = "Series1"
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series4.Color = System.Drawing.Color.Teal
        Series4.Name = "Series2"
        Me.Chart2.Series.Add(Series3)
        Me.Chart2.Series.Add(Series4)
        Me.Chart2.Size = New System.Drawing.Size(289, 64)
        Me.Chart2.TabIndex = 160
        Me.Chart2.Text = "Chart2"
        '
        'cmdtext
        '
        Me.cmdtext.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdtext.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmdtext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdtext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.cmdtext.Location = New System.Drawing.Point(14, 609)
        Me.cmdtext.Name = "cmdtext"
        Me.cmdtext.Size = New System.Drawing.Size(343, 13)
        Me.cmdtext.TabIndex = 119
        Me.cmdtext.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Teal
        Me.Label2.Location = New System.Drawing.Point(137, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 20)
        Me.Label2.TabIndex = 159
        Me.Label2.Text = "Info :"
        '
        'basernx_label
        '
        Me.basernx_label.BackColor = System.Drawing.Color.Transparent
        Me.basernx_label.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.basernx_label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.basernx_label.Location = New System.Drawing.Point(10, 247)
        Me.basernx_label.Name = "basernx_label"
        Me.basernx_label.Size = New System.Drawing.Size(322, 19)
        Me.basernx_label.TabIndex = 157
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Teal
        Me.Label7.Location = New System.Drawing.Point(9, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(151, 19)
        Me.Label7.TabIndex = 156
        Me.Label7.Text = "Base Rinex file :"
        '
        'ppklog_label
        '
        Me.ppklog_label.BackColor = System.Drawing.Color.Transparent
        Me.ppklog_label.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppklog_label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.ppklog_label.Location = New System.Drawing.Point(10, 130)
        Me.ppklog_label.Name = "ppklog_label"
        Me.ppklog_label.Size = New System.Drawing.Size(322, 19)
        Me.ppklog_label.TabIndex = 155
        '
        'ppp_ProgressBar
        '
        Me.ppp_ProgressBar.Location = New System.Drawing.Point(11, 581)
        Me.ppp_ProgressBar.Name = "ppp_ProgressBar"
        Me.ppp_ProgressBar.Size = New System.Drawing.Size(320, 22)
        Me.ppp_ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ppp_ProgressBar.TabIndex = 121
        Me.ppp_ProgressBar.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Teal
        Me.Label1.Location = New System.Drawing.Point(7, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 19)
        Me.Label1.TabIndex = 154
        Me.Label1.Text = "Drone log file :"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Teal
        Me.Label19.Location = New System.Drawing.Point(7, 289)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(151, 19)
        Me.Label19.TabIndex = 97
        Me.Label19.Text = "Base start/stop (Local Time):"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Teal
        Me.Label3.Location = New System.Drawing.Point(9, 350)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 19)
        Me.Label3.TabIndex = 96
        Me.Label3.Text = "Recorded Camera Events :"
        '
        'events_label
        '
        Me.events_label.BackColor = System.Drawing.Color.Transparent
        Me.events_label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.events_label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.events_label.Location = New System.Drawing.Point(10, 372)
        Me.events_label.Name = "events_label"
        Me.events_label.Size = New System.Drawing.Size(299, 19)
        Me.events_label.TabIndex = 93
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(50, 558)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(156, 19)
        Me.Label5.TabIndex = 152
        Me.Label5.Text = "Elevation Mask Angle(degree):"
        Me.Label5.Visible = False
        '
        'base_time_labl
        '
        Me.base_time_labl.BackColor = System.Drawing.Color.Transparent
        Me.base_time_labl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.base_time_labl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.base_time_labl.Location = New System.Drawing.Point(9, 313)
        Me.base_time_labl.Name = "base_time_labl"
        Me.base_time_labl.Size = New System.Drawing.Size(295, 19)
        Me.base_time_labl.TabIndex = 98
        '
        'ShutterDelay
        '
        Me.ShutterDelay.Location = New System.Drawing.Point(40, 561)
        Me.ShutterDelay.Name = "ShutterDelay"
        Me.ShutterDelay.Size = New System.Drawing.Size(78, 22)
        Me.ShutterDelay.TabIndex = 153
        Me.ShutterDelay.Text = "12"
        Me.ShutterDelay.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Teal
        Me.Label4.Location = New System.Drawing.Point(4, 171)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(197, 19)
        Me.Label4.TabIndex = 95
        Me.Label4.Text = "Mission start/stop (Local Time):"
        '
        'time_label_gps
        '
        Me.time_label_gps.BackColor = System.Drawing.Color.Transparent
        Me.time_label_gps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.time_label_gps.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.time_label_gps.Location = New System.Drawing.Point(4, 194)
        Me.time_label_gps.Name = "time_label_gps"
        Me.time_label_gps.Size = New System.Drawing.Size(305, 19)
        Me.time_label_gps.TabIndex = 92
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Teal
        Me.Label16.Location = New System.Drawing.Point(13, 540)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(122, 20)
        Me.Label16.TabIndex = 94
        Me.Label16.Text = "Camera Model : "
        Me.Label16.Visible = False
        '
        'model_label
        '
        Me.model_label.BackColor = System.Drawing.Color.Transparent
        Me.model_label.Cursor = System.Windows.Forms.Cursors.Hand
        Me.model_label.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.model_label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.model_label.Location = New System.Drawing.Point(20, 559)
        Me.model_label.Name = "model_label"
        Me.model_label.Size = New System.Drawing.Size(295, 20)
        Me.model_label.TabIndex = 91
        Me.model_label.Text = "DJI Phantom4P RTK"
        Me.model_label.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 581)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(320, 22)
        Me.ProgressBar1.TabIndex = 118
        Me.ProgressBar1.Visible = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Image = My.Resources.Resources.prog
        Me.PictureBox3.Location = New System.Drawing.Point(594, 240)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(45, 45)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Visible = False
        '
        'MaskAngle
        '
        Me.MaskAngle.FormattingEnabled = True
        Me.MaskAngle.Location = New System.Drawing.Point(40, 587)
        Me.MaskAngle.Name = "MaskAngle"
        Me.MaskAngle.Size = New System.Drawing.Size(55, 24)
        Me.MaskAngle.TabIndex = 151
        Me.MaskAngle.Text = "15"
        Me.MaskAngle.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = False
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(1232, 675)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.AircraftLog)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Undo_point)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Insert)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.total_events_lbl)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel7)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WellarelPPK Post Processing Software for DJI RTK Drones"
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.graph_box.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
