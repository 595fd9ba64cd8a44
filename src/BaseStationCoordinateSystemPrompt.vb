''' <summary>Asks whether base coordinates inside Australia are GDA2020; the answer sets Base_station_frm.gda20.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BaseStationCoordinateSystemPrompt
    Inherits System.Windows.Forms.Form

    Friend WithEvents message_label As System.Windows.Forms.Label
    Friend WithEvents yes_btn As System.Windows.Forms.Button
    Friend WithEvents no_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.message_label = New System.Windows.Forms.Label()
        Me.yes_btn = New System.Windows.Forms.Button()
        Me.no_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'message_label
        '
        Me.message_label.Location = New System.Drawing.Point(12, 12)
        Me.message_label.Name = "message_label"
        Me.message_label.Size = New System.Drawing.Size(400, 48)
        '
        'yes_btn
        '
        Me.yes_btn.Location = New System.Drawing.Point(226, 66)
        Me.yes_btn.Name = "yes_btn"
        Me.yes_btn.Size = New System.Drawing.Size(90, 26)
        Me.yes_btn.Text = "GDA2020"
        Me.yes_btn.DialogResult = System.Windows.Forms.DialogResult.Yes
        '
        'no_btn
        '
        Me.no_btn.Location = New System.Drawing.Point(322, 66)
        Me.no_btn.Name = "no_btn"
        Me.no_btn.Size = New System.Drawing.Size(90, 26)
        Me.no_btn.Text = "GDA94"
        Me.no_btn.DialogResult = System.Windows.Forms.DialogResult.No
        Me.Controls.Add(Me.message_label)
        Me.Controls.Add(Me.yes_btn)
        Me.Controls.Add(Me.no_btn)
        Me.ClientSize = New System.Drawing.Size(424, 104)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BaseStationCoordinateSystemPrompt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Base Station Datum"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ' Where rnx_header_wgs found the base; rnx_hdr_projected asks without them, so the message
    ' does not show them.
    Public Latitude As Double
    Public Longitude As Double

    Private Sub BaseStationCoordinateSystemPrompt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        message_label.Text = "The base station is in Australia. Are the RINEX header coordinates in GDA2020 or GDA94?"
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, and each also carries a DialogResult, so ShowDialog closes
    ''' the dialog after the click and the caller reads gda20 next.
    ''' </summary>
    Private Sub answer_Click(sender As Object, e As EventArgs) Handles yes_btn.Click, no_btn.Click
        ' Only yes_btn (GDA2020) sets the flag True. Closing the dialog from its title bar skips
        ' this handler and leaves gda20 unchanged.
        Base_station_frm.gda20 = sender Is yes_btn
    End Sub
End Class
