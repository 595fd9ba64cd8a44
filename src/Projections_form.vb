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

    ' The chosen system goes into the coordinate system dialog, which finds it in
    ' KnownCoordinateSystems when it is applied; the other ways of giving a system are cleared.
    Private Sub ok_btn_Click(sender As Object, e As EventArgs) Handles ok_btn.Click
        ' Top-level nodes are region headings, so only a child node counts as a choice. With
        ' nothing valid chosen, the button's DialogResult still closes the dialog and nothing
        ' changes.
        If projected_list.SelectedNode Is Nothing OrElse projected_list.SelectedNode.Parent Is Nothing Then Exit Sub
        CS_form.selected_global_proiection.Text = projected_list.SelectedNode.Text
        CS_form.projected_radio.Checked = True
        ' SelectedIndex -1 leaves the local list with no selection, so only the projected system
        ' remains chosen.
        CS_form.local_cslist.SelectedIndex = -1
        CS_form.epsg_text.Text = ""
        CS_form.proj4_string_txt.Text = ""
    End Sub
End Class
