Imports System.Reflection

''' <summary>
''' Closes every dialog that opens while it runs (message boxes and the program's own dialogs),
''' recording "type|caption|message" for each, so that a modal dialog never hangs a test.
''' </summary>
Public Class DialogCloser
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    ''' <summary>Answers for the dialogs whose caption or message holds the key; the rest are closed.</summary>
    Public ReadOnly Answers As New Dictionary(Of String, DialogResult)
    ''' <summary>The dialogs left open for the test's own steps.</summary>
    Public ReadOnly Keep As New List(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray keepOpen As Form())
        Keep.AddRange(keepOpen)
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If Keep.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            Dim message = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
            Seen.Add(f.GetType().Name & "|" & f.Text & "|" & message)
            Dim answer = Answers.FirstOrDefault(Function(a) Seen.Last().Contains(a.Key))
            If answer.Key Is Nothing Then f.Close() Else f.DialogResult = answer.Value
        Next
    End Sub

    Public Function Saw(text As String) As Boolean
        Return Seen.Any(Function(s) s.Contains(text))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class

''' <summary>Starts the main window as the program does, with fresh default forms.</summary>
Public Module App
    Public ReadOnly StartupDir As String = System.Windows.Forms.Application.StartupPath

    Public Sub ResetForms()
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        MyProject.Forms.Form1 = Nothing
        MyProject.Forms.Base_station_frm = Nothing
        MyProject.Forms.CS_form = Nothing
        MyProject.Forms.Projections_form = Nothing
        MyProject.Forms.datum_form = Nothing
        MyProject.Forms.Camera_form = Nothing
        MyProject.Forms.Form2 = Nothing
        MyProject.Forms.geotg_form = Nothing
    End Sub

    ''' <summary>Shows Form1 so that Form1_Load runs, closing the dialogs it opens.</summary>
    Public Function StartForm1(closer As DialogCloser) As Form1
        ResetForms()
        Dim main = MyProject.Forms.Form1
        Try
            main.Show()
            Application.DoEvents()
        Catch ex As ObjectDisposedException
            ' Start-up closed the main window itself, as a refused licence or trial does.
        End Try
        Return main
    End Function

    Public Sub WriteLaunches(ParamArray daysAgo As Double())
        Dim now = (Date.Now - New DateTime(1980, 1, 6)).TotalSeconds
        File.WriteAllLines(Path.Combine(StartupDir, "tr.dat"), daysAgo.Select(Function(d) (now - d * 86400).ToString(Globalization.CultureInfo.InvariantCulture)))
    End Sub

    Public Sub ClearLicenceFiles()
        For Each name In {"tr.dat", "k.dat"}
            File.Delete(Path.Combine(StartupDir, name))
        Next
    End Sub

    ''' <summary>Runs the GNSS simulator into dir and returns the flight's start (GPS time).</summary>
    Public Function Simulate(dir As String, ParamArray args As String()) As Date
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(Path.GetDirectoryName(GetType(App).Assembly.Location), "GnssSim.exe") & """ """ & dir & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Diagnostics.Process.Start(psi)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Date.Parse(Text.RegularExpressions.Regex.Match(output, "start (\S+ \S+) GPST").Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function
End Module

''' <summary>
''' Under dotnet test, Application.StartupPath is the test host's folder, not the program's; the
''' files that ship beside PhotoPPK.exe are laid there for the tests and taken away after them,
''' and it is the working directory, as when the program is started from its folder.
''' </summary>
Public Class ProgramFolder
    Implements IDisposable

    Private ReadOnly laid As New List(Of String)
    Private ReadOnly workDir As String = Environment.CurrentDirectory

    Public Sub New()
        Dim source = Path.GetDirectoryName(GetType(App).Assembly.Location)
        For Each file In {"cnts.lst", "def.conf", "ag.conf", "antennas.csv", Path.Combine("Local_CS", "custom.xml"), Path.Combine("Geoids", "EGM96.zip"), "7z.exe", "wget.exe", Path.Combine("bin", "7z.exe"), Path.Combine("bin", "rnx2rtkp.exe"), Path.Combine("bin", "convbin.exe"), Path.Combine("bin", "crx2rnx.exe"), Path.Combine("bin", "exiftool.exe")}
            Dim target = Path.Combine(StartupDir, file)
            If IO.File.Exists(target) Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(Path.Combine(source, file), target)
            laid.Add(target)
        Next
        Environment.CurrentDirectory = StartupDir
        ' The program's settings file, PhotoPPK.exe.config beside it: Mono's test host has read its
        ' own config file already and takes no APP_CONFIG_FILE, so its domain is pointed at the
        ' program's and the settings it read are dropped.
        Dim setup = GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim settings = Type.GetType("System.Configuration.ConfigurationManager, System.Configuration, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")?.GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static)?.GetValue(Nothing)
        If setup IsNot Nothing AndAlso settings IsNot Nothing Then
            setup.GetValue(AppDomain.CurrentDomain).ConfigurationFile = Path.Combine(source, "PhotoPPK.exe.config")
            settings.GetType().GetField("cfg", BindingFlags.NonPublic Or BindingFlags.Instance)?.SetValue(settings, Nothing)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each file In laid.Concat({Path.Combine(StartupDir, "tr.dat"), Path.Combine(StartupDir, "k.dat")})
            IO.File.Delete(file)
        Next
        ' The geoid grid define_geoid extracts stays, as beside the program: under Mono the folder it
        ' checks for is named "Geoids\EGM96" literally, and Directory.Delete cannot reach that name.
        For Each folder In {"Local_CS", "bin"}
            If Directory.Exists(Path.Combine(StartupDir, folder)) AndAlso Not Directory.EnumerateFileSystemEntries(Path.Combine(StartupDir, folder)).Any Then
                Directory.Delete(Path.Combine(StartupDir, folder))
            End If
        Next
        Environment.CurrentDirectory = workDir
    End Sub
End Class

<CollectionDefinition("UI")>
Public Class UiCollection
    Implements ICollectionFixture(Of ProgramFolder)
End Class

''' <summary>
''' Answers the next showing of a file dialog as a user does: opens the files' folder (Mono's dialog
''' refuses a typed path while it shows a folder that does not exist, as an earlier run's folder it
''' remembers), types the file names into its name box (each quoted when there are several) and
''' presses its Open button. Form is the dialog's window, for DialogCloser to leave open.
''' </summary>
Public Class FileAnswer
    Implements IDisposable

    Public ReadOnly Form As Form
    Private ReadOnly dialog As FileDialog
    Private ReadOnly names As String
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(dialog As FileDialog, ParamArray files As String())
        Me.dialog = dialog
        dialog.InitialDirectory = Path.GetDirectoryName(files(0))
        Form = Field("form")
        names = If(files.Length = 1, files(0), String.Join(" ", files.Select(Function(f) """" & f & """")))
        timer.Start()
    End Sub

    Private Function Field(name As String) As Object
        Return GetType(FileDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)
    End Function

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        If Not Form.Visible Then Return
        timer.Stop()
        CType(Field("fileNameComboBox"), ComboBox).Text = names
        CType(Field("openSaveButton"), Button).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

''' <summary>
''' Takes a user's steps in a modal dialog once it shows (a hidden dialog's buttons do not click),
''' then closes the dialog if the steps left it open. A step that throws is kept in Failure.
''' </summary>
Public Class InDialog
    Implements IDisposable

    Public Failure As Exception
    Private ReadOnly dialog As Form
    Private ReadOnly steps As Action
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(dialog As Form, steps As Action)
        Me.dialog = dialog
        Me.steps = steps
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        If Not dialog.Visible Then Return
        timer.Stop()
        Try
            steps()
        Catch ex As Exception
            Failure = ex
        End Try
        If dialog.Visible Then dialog.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
