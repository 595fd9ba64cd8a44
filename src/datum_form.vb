''' <summary>The list of geoid models, by region.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class datum_form
    Inherits System.Windows.Forms.Form

    Friend WithEvents geoid_list As System.Windows.Forms.TreeView
    Friend WithEvents ok_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.geoid_list = New System.Windows.Forms.TreeView()
        Me.ok_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'geoid_list
        '
        Me.geoid_list.Location = New System.Drawing.Point(12, 12)
        Me.geoid_list.Name = "geoid_list"
        Me.geoid_list.Size = New System.Drawing.Size(320, 320)
        '
        'ok_btn
        '
        Me.ok_btn.Location = New System.Drawing.Point(242, 340)
        Me.ok_btn.Name = "ok_btn"
        Me.ok_btn.Size = New System.Drawing.Size(90, 26)
        Me.ok_btn.Text = "OK"
        Me.ok_btn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Controls.Add(Me.geoid_list)
        Me.Controls.Add(Me.ok_btn)
        Me.ClientSize = New System.Drawing.Size(344, 376)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "datum_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Geoid Models"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ' A geoid model is made ready (extracted, or fetched when it is not bundled) as soon as it is
    ' chosen; the first entry means ellipsoid heights.
    Private Sub ok_btn_Click(sender As Object, e As EventArgs) Handles ok_btn.Click
        Dim node = geoid_list.SelectedNode
        ' A top-level node with children is a region heading and is ignored. A top-level node
        ' without children is accepted and becomes Ellipsoid. And evaluates both sides here.
        If node Is Nothing OrElse (node.Parent Is Nothing And node.Nodes.Count > 0) Then Exit Sub
        Form1.geoid_name = If(node.Parent Is Nothing, "Ellipsoid", node.Text)
        Form1.define_geoid()
        ' dat_name takes the name only after define_geoid has run with the new geoid_name.
        Form1.dat_name = Form1.geoid_name
        Form1.update_labels()
    End Sub
End Class
