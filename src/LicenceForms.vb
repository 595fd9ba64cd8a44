Imports System.IO
Imports PhotoPPK.PPK

''' <summary>The activation dialog: ac turns True only when the licence server accepts the key.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by TrialExpired once this dialog closes. It stays False after Cancel or a rejected key.
    ''' A True from an earlier accepted key stays on this form instance.
    ''' </summary>
    Public ac As Boolean
    Friend WithEvents serial_label As System.Windows.Forms.Label
    Friend WithEvents key_text As System.Windows.Forms.TextBox
    Friend WithEvents activate_btn As System.Windows.Forms.Button
    Friend WithEvents cancel_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.serial_label = New System.Windows.Forms.Label()
        Me.key_text = New System.Windows.Forms.TextBox()
        Me.activate_btn = New System.Windows.Forms.Button()
        Me.cancel_btn = New System.Windows.Forms.Button()
        Me.serial_label.Location = New System.Drawing.Point(12, 12)
        Me.serial_label.Size = New System.Drawing.Size(360, 20)
        Me.key_text.Location = New System.Drawing.Point(12, 40)
        Me.key_text.Size = New System.Drawing.Size(360, 20)
        Me.activate_btn.Location = New System.Drawing.Point(216, 72)
        Me.activate_btn.Text = "Activate"
        Me.cancel_btn.Location = New System.Drawing.Point(297, 72)
        Me.cancel_btn.Text = "Cancel"
        Me.cancel_btn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(384, 108)
        Me.Controls.AddRange({Me.serial_label, Me.key_text, Me.activate_btn, Me.cancel_btn})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activation"
    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The same serial is saved next to the key in k.dat when activation succeeds.
        serial_label.Text = "Serial: " & New SecurityManager().GetSerial()
    End Sub

    Private Sub activate_btn_Click(sender As Object, e As EventArgs) Handles activate_btn.Click
        Dim sm = New SecurityManager
        ' The key is trimmed before the check, and the saved text is trimmed the same way, so
        ' spaces around a pasted key change neither.
        ac = sm.CheckKey(key_text.Text.Trim)
        If ac Then
            ' k.dat in the program folder is overwritten with one line: the key, a comma, then the
            ' serial. For example, key ABC and serial 123 give ABC,123.
            File.WriteAllText(Path.Combine(Application.StartupPath, "k.dat"), key_text.Text.Trim & "," & sm.GetSerial())
            ' Setting DialogResult closes the modal dialog with OK. A rejected key leaves the
            ' dialog open for another try, and Cancel closes it through that button's
            ' DialogResult.
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show("The activation key is not valid.", "Activation")
        End If
    End Sub
End Class

''' <summary>Shown when the trial days are used up: only an accepted activation answers OK.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TrialExpired
    Inherits System.Windows.Forms.Form

    Friend WithEvents message_label As System.Windows.Forms.Label
    Friend WithEvents activate_btn As System.Windows.Forms.Button
    Friend WithEvents close_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.message_label = New System.Windows.Forms.Label()
        Me.activate_btn = New System.Windows.Forms.Button()
        Me.close_btn = New System.Windows.Forms.Button()
        Me.message_label.Location = New System.Drawing.Point(12, 12)
        Me.message_label.Size = New System.Drawing.Size(360, 40)
        Me.message_label.Text = "Your trial period has expired. Activate the software to continue."
        Me.activate_btn.Location = New System.Drawing.Point(216, 60)
        Me.activate_btn.Text = "Activate"
        Me.close_btn.Location = New System.Drawing.Point(297, 60)
        Me.close_btn.Text = "Close"
        Me.close_btn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(384, 96)
        Me.Controls.AddRange({Me.message_label, Me.activate_btn, Me.close_btn})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trial Expired"
    End Sub

    Private Sub activate_btn_Click(sender As Object, e As EventArgs) Handles activate_btn.Click
        ' Form2 is the default instance here, so the ac read on the next line is the one that this
        ' showing of the dialog just set.
        Form2.ShowDialog()
        ' Without an accepted key this dialog stays open, so the only way it answers Cancel is
        ' through the Close button.
        If Form2.ac Then DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class

''' <summary>Asks for a trial extension code for the request code shown; the licence server checks it.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExtendTrial
    Inherits System.Windows.Forms.Form

    Friend WithEvents request_text As System.Windows.Forms.TextBox
    Friend WithEvents code_text As System.Windows.Forms.TextBox
    Friend WithEvents extend_btn As System.Windows.Forms.Button
    Friend WithEvents cancel_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.request_text = New System.Windows.Forms.TextBox()
        Me.code_text = New System.Windows.Forms.TextBox()
        Me.extend_btn = New System.Windows.Forms.Button()
        Me.cancel_btn = New System.Windows.Forms.Button()
        Me.request_text.Location = New System.Drawing.Point(12, 12)
        Me.request_text.Size = New System.Drawing.Size(360, 20)
        Me.request_text.ReadOnly = True
        Me.code_text.Location = New System.Drawing.Point(12, 40)
        Me.code_text.Size = New System.Drawing.Size(360, 20)
        Me.extend_btn.Location = New System.Drawing.Point(216, 72)
        Me.extend_btn.Text = "Extend"
        Me.cancel_btn.Location = New System.Drawing.Point(297, 72)
        Me.cancel_btn.Text = "Cancel"
        Me.cancel_btn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(384, 108)
        Me.Controls.AddRange({Me.request_text, Me.code_text, Me.extend_btn, Me.cancel_btn})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Extend Trial"
    End Sub

    Private Sub ExtendTrial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The request code joins EXT, the value Helpers.GenerateDateBasedKey gives for the current
        ' date and the two fixed numbers, a dash, and this computer's serial.
        request_text.Text = "EXT" & Helpers.GenerateDateBasedKey(Date.Now, 520000, 630000) & "-" & New SecurityManager().GetSerial()
    End Sub

    Private Sub extend_btn_Click(sender As Object, e As EventArgs) Handles extend_btn.Click
        ' The extension code is checked by the same CheckKey that accepts activation keys, after
        ' trimming.
        If New SecurityManager().CheckKey(code_text.Text.Trim) Then
            ' Deleting tr.dat from the program folder is the whole effect of an accepted code
            ' here. File.Delete does nothing when the file is already gone.
            File.Delete(Path.Combine(Application.StartupPath, "tr.dat"))
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show("The extension code is not valid.", "Extend Trial")
        End If
    End Sub
End Class

''' <summary>Shows the deactivation code and the activation code of a licence moved off this computer.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DeactivationForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents message_label As System.Windows.Forms.Label
    Friend WithEvents deactivation_text As System.Windows.Forms.TextBox
    Friend WithEvents activation_text As System.Windows.Forms.TextBox
    Friend WithEvents ok_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.message_label = New System.Windows.Forms.Label()
        Me.deactivation_text = New System.Windows.Forms.TextBox()
        Me.activation_text = New System.Windows.Forms.TextBox()
        Me.ok_btn = New System.Windows.Forms.Button()
        Me.message_label.Location = New System.Drawing.Point(12, 12)
        Me.message_label.Size = New System.Drawing.Size(360, 20)
        Me.message_label.Text = "This licence has been deactivated. Send these codes to support:"
        Me.deactivation_text.Location = New System.Drawing.Point(12, 40)
        Me.deactivation_text.Size = New System.Drawing.Size(360, 20)
        Me.deactivation_text.ReadOnly = True
        Me.activation_text.Location = New System.Drawing.Point(12, 68)
        Me.activation_text.Size = New System.Drawing.Size(360, 20)
        Me.activation_text.ReadOnly = True
        Me.ok_btn.Location = New System.Drawing.Point(297, 100)
        Me.ok_btn.Text = "OK"
        Me.ok_btn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ClientSize = New System.Drawing.Size(384, 136)
        Me.Controls.AddRange({Me.message_label, Me.deactivation_text, Me.activation_text, Me.ok_btn})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Deactivation"
    End Sub

    ''' <summary>
    ''' The controls must already exist when this is called, so call it after construction and
    ''' before showing. Both boxes are read-only: their text can be selected and copied but not
    ''' edited.
    ''' </summary>
    Public Sub SetDeactivationDetails(deactivationCode As String, activationCode As String)
        deactivation_text.Text = deactivationCode
        activation_text.Text = activationCode
    End Sub
End Class
