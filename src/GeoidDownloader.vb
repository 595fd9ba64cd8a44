''' <summary>Fetches a geoid model zip that the program does not bundle and unpacks it under Geoids\.</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GeoidDownloader
    Inherits System.Windows.Forms.Form

    Friend WithEvents status_label As System.Windows.Forms.Label
    Friend WithEvents download_bar As System.Windows.Forms.ProgressBar
    Friend WithEvents cancel_btn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.status_label = New System.Windows.Forms.Label()
        Me.download_bar = New System.Windows.Forms.ProgressBar()
        Me.cancel_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'status_label
        '
        Me.status_label.Location = New System.Drawing.Point(12, 12)
        Me.status_label.Name = "status_label"
        Me.status_label.Size = New System.Drawing.Size(380, 20)
        Me.status_label.Text = "Downloading the geoid model..."
        '
        'download_bar
        '
        Me.download_bar.Location = New System.Drawing.Point(12, 40)
        Me.download_bar.Name = "download_bar"
        Me.download_bar.Size = New System.Drawing.Size(380, 20)
        '
        'cancel_btn
        '
        Me.cancel_btn.Location = New System.Drawing.Point(302, 70)
        Me.cancel_btn.Name = "cancel_btn"
        Me.cancel_btn.Size = New System.Drawing.Size(90, 26)
        Me.cancel_btn.Text = "Cancel"
        Me.Controls.Add(Me.status_label)
        Me.Controls.Add(Me.download_bar)
        Me.Controls.Add(Me.cancel_btn)
        Me.ClientSize = New System.Drawing.Size(404, 106)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GeoidDownloader"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Geoid Download"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Download must set url and target_dir before ShowDialog, because the Shown handler starts the
    ''' download from them at once.
    ''' </summary>
    Private url As String
    Private target_dir As String
    Private WithEvents client As System.Net.WebClient

    ' Sets the zip to fetch and the folder to unpack it into; ShowDialog runs the download.
    Public Sub Download(zip_url As String, dir As String)
        url = zip_url
        target_dir = dir
    End Sub

    Private Sub GeoidDownloader_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        download_bar.Value = 0
        client = New System.Net.WebClient()
        ' The zip is saved beside the target folder, named as that folder's path plus ".zip", and
        ' is unpacked into the folder when the download completes.
        client.DownloadFileAsync(New Uri(url), target_dir & ".zip")
    End Sub

    Private Sub client_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles client.DownloadProgressChanged
        ' ProgressPercentage runs from 0 to 100, the bar's default range.
        download_bar.Value = e.ProgressPercentage
    End Sub

    Private Sub client_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        Try
            ' A cancel closes with no message; only a download error is shown before Abort.
            If e.Cancelled Or e.Error IsNot Nothing Then
                If e.Error IsNot Nothing Then MessageBox.Show("The geoid model could not be downloaded: " & e.Error.Message, "Geoid")
                DialogResult = System.Windows.Forms.DialogResult.Abort
            Else
                ' Unpacking throws if a file it writes already exists in the folder, and the catch
                ' below then ends the dialog with Abort.
                System.IO.Compression.ZipFile.ExtractToDirectory(target_dir & ".zip", target_dir)
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show("The geoid model could not be unpacked: " & ex.Message, "Geoid")
            DialogResult = System.Windows.Forms.DialogResult.Abort
        End Try
    End Sub

    Private Sub cancel_btn_Click(sender As Object, e As EventArgs) Handles cancel_btn.Click
        ' CancelAsync makes DownloadFileCompleted fire with Cancelled set.
        client.CancelAsync()
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
