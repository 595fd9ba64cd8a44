''' <summary>The list of projected coordinate systems, by region.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Projections_form
    Inherits System.Windows.Forms.Form

    Friend WithEvents projected_list As System.Windows.Forms.TreeView
    Friend WithEvents ok_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.projected_list = New System.Windows.Forms.TreeView()
        Me.ok_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'projected_list
        '
        Me.projected_list.Location = New System.Drawing.Point(12, 12)
        Me.projected_list.Name = "projected_list"
        Me.projected_list.Size = New System.Drawing.Size(420, 380)
        '
        'ok_btn
        '
        Me.ok_btn.Location = New System.Drawing.Point(342, 400)
        Me.ok_btn.Name = "ok_btn"
        Me.ok_btn.Size = New System.Drawing.Size(90, 26)
        Me.ok_btn.Text = "OK"
        Me.ok_btn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Controls.Add(Me.projected_list)
        Me.Controls.Add(Me.ok_btn)
        Me.ClientSize = New System.Drawing.Size(444, 436)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Projections_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Projected Coordinate Systems"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
