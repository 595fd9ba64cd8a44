<Collection("UI")>
Public Class ShotTmp
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        ResetForms()
    End Sub
    <Fact>
    Public Sub Shot()
        Dim t As New PhotoTests()
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Dim flight = CType(GetType(PhotoTests).GetMethod("Processed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {main, New String() {}}), String)
            Dim dlg = MyProject.Forms.geotg_form
            AddHandler dlg.Shown, Sub()
                                      Application.DoEvents()
                                      dlg.geotag.PerformClick()
                                      Application.DoEvents()
                                      dlg.Refresh()
                                      Application.DoEvents()
                                      Process.Start("import", "-window root /tmp/i7geotag.png").WaitForExit()
                                      dlg.Close()
                                  End Sub
            Dim ff = CType(GetType(PhotoTests).GetMethod("AcceptFolder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {main}), Form)
            Using closer2 As New DialogCloser(ff, dlg)
                closer.Dispose()
                main.open_folder.PerformClick()
            End Using
        End Using
        t.Dispose()
    End Sub
End Class
