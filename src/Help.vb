''' <summary>The program's help window: the steps of the workflow.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Help
    Inherits System.Windows.Forms.Form

    Friend WithEvents help_text As System.Windows.Forms.Label
    ''' <summary>
    ''' Its DialogResult of OK closes the modal window without a click handler.
    ''' </summary>
    Friend WithEvents ok_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.help_text = New System.Windows.Forms.Label()
        Me.ok_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'help_text
        '
        Me.help_text.Location = New System.Drawing.Point(12, 12)
        Me.help_text.Name = "help_text"
        Me.help_text.Size = New System.Drawing.Size(460, 200)
        Me.help_text.Text = "1. Import the drone log file (rover RINEX observations)." & vbCrLf & "2. Import the timestamp MRK file." & vbCrLf & "3. Import the base station file and set its coordinates." & vbCrLf & "4. Select the camera model and process the GPS data." & vbCrLf & "5. Open the image folder and geotag the photos."
        '
        'ok_btn
        '
        Me.ok_btn.Location = New System.Drawing.Point(382, 220)
        Me.ok_btn.Name = "ok_btn"
        Me.ok_btn.Size = New System.Drawing.Size(90, 26)
        Me.ok_btn.Text = "OK"
        Me.ok_btn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Controls.Add(Me.help_text)
        Me.Controls.Add(Me.ok_btn)
        Me.ClientSize = New System.Drawing.Size(484, 258)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Help"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Help"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
