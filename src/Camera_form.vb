''' <summary>The camera model and the heights and lever arms between the antenna, the camera and the ground.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Camera_form
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' DropDownList limits the choice to the three listed models; none is preselected.
    ''' </summary>
    Friend WithEvents cameratype As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RoverHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents groundheight As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lever_x As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lever_y As System.Windows.Forms.TextBox
    Friend WithEvents ok_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cameratype = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RoverHeight = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.groundheight = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lever_x = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lever_y = New System.Windows.Forms.TextBox()
        Me.ok_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 20)
        Me.Label1.Text = "Camera:"
        '
        'cameratype
        '
        Me.cameratype.Location = New System.Drawing.Point(200, 12)
        Me.cameratype.Name = "cameratype"
        Me.cameratype.Size = New System.Drawing.Size(200, 21)
        Me.cameratype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cameratype.Items.AddRange(New Object() {"DJI Phantom 4 RTK", "DJI Matrice 300 RTK", "Other camera"})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 20)
        Me.Label2.Text = "Antenna to camera height (m):"
        '
        'RoverHeight
        '
        Me.RoverHeight.Location = New System.Drawing.Point(200, 42)
        Me.RoverHeight.Name = "RoverHeight"
        Me.RoverHeight.Size = New System.Drawing.Size(80, 20)
        Me.RoverHeight.Text = "0.1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 20)
        Me.Label3.Text = "Camera to ground height (m):"
        '
        'groundheight
        '
        Me.groundheight.Location = New System.Drawing.Point(200, 70)
        Me.groundheight.Name = "groundheight"
        Me.groundheight.Size = New System.Drawing.Size(80, 20)
        Me.groundheight.Text = "0.1"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(180, 20)
        Me.Label4.Text = "Lever arm X (m):"
        '
        'lever_x
        '
        Me.lever_x.Location = New System.Drawing.Point(200, 98)
        Me.lever_x.Name = "lever_x"
        Me.lever_x.Size = New System.Drawing.Size(80, 20)
        Me.lever_x.Text = "0"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(180, 20)
        Me.Label5.Text = "Lever arm Y (m):"
        '
        'lever_y
        '
        Me.lever_y.Location = New System.Drawing.Point(200, 126)
        Me.lever_y.Name = "lever_y"
        Me.lever_y.Size = New System.Drawing.Size(80, 20)
        Me.lever_y.Text = "0"
        '
        'ok_btn
        '
        Me.ok_btn.Location = New System.Drawing.Point(310, 160)
        Me.ok_btn.Name = "ok_btn"
        Me.ok_btn.Size = New System.Drawing.Size(90, 26)
        Me.ok_btn.Text = "OK"
        Me.ok_btn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cameratype)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RoverHeight)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.groundheight)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lever_x)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lever_y)
        Me.Controls.Add(Me.ok_btn)
        Me.ClientSize = New System.Drawing.Size(412, 198)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Camera_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Camera Model"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' The button's OK DialogResult closes the dialog. This handler only refreshes Form1's labels
    ''' and parses none of the text boxes.
    ''' </summary>
    Private Sub ok_btn_Click(sender As Object, e As EventArgs) Handles ok_btn.Click
        Form1.update_labels()
    End Sub
End Class
