Imports System.Reflection

''' <summary>
''' The jobs that reach the network (J14, J15, J16..J19, J21) against the stand-ins that
''' stubs/netsim.sh starts, and the rules they rest on.
''' </summary>
<Collection("UI")>
Public Class NetworkTests
    Implements IDisposable

    Shared ReadOnly NetRoot As String = If(Environment.GetEnvironmentVariable("NETSIM_ROOT"), "/tmp/photoppk-netsim")
    ReadOnly work As String = Path.Combine(Path.GetTempPath(), "net-" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        ClearLicenceFiles()
        Directory.CreateDirectory(work)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClearLicenceFiles()
        ResetForms()
        Directory.Delete(work, True)
    End Sub

    ''' <summary>Runs the GNSS simulator into dir and returns the flight's start (GPS time).</summary>
    Shared Function Simulate(dir As String, ParamArray args As String()) As Date
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GnssSim.exe") & """ """ & dir & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Diagnostics.Process.Start(psi)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Date.Parse(Text.RegularExpressions.Regex.Match(output, "start (\S+ \S+) GPST").Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

    <Fact>
    Public Sub J21_the_update_page_offers_a_newer_version_and_nothing_when_current()
        Dim versions = Path.Combine(NetRoot, "dji", "versions.txt"), kept = File.ReadAllText(versions)
        Try
            File.WriteAllText(versions, "WellarelPhoto(9.99).msi" & vbLf & "WellarelPhoto(10.1).msi" & vbLf)
            Using closer As New DialogCloser()
                StartForm1(closer)
                Assert.True(closer.Saw("New Version is Available!"))
            End Using
            File.WriteAllText(versions, "WellarelPhoto(9.98).msi" & vbLf & "WellarelPhoto(9.99).msi" & vbLf)
            Using closer As New DialogCloser()
                StartForm1(closer)
                Assert.Empty(closer.Seen)
            End Using
        Finally
            File.WriteAllText(versions, kept)
        End Try
    End Sub

    <Fact>
    Public Sub J15_processing_a_flight_without_PPKRAW_bin_fetches_its_days_navigation_file_as_nav_nav()
        Dim start = Simulate(work, "--events", "3")
        Dim flight = Path.Combine(work, "flight")
        File.Delete(Directory.GetFiles(flight, "*PPKRAW.bin")(0))
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            main.folder_path = flight
            main.t_start = start
            main.t_end = start.AddMinutes(10)
            main.AircraftLog.Text = Directory.GetFiles(flight, "*PPKRAW.obs")(0)
            GetType(Form1).GetField("mrk_file", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, Directory.GetFiles(flight, "*.MRK")(0))
            ' With no camera heights set, processing stops right after its navigation step.
            MyProject.Forms.Camera_form.RoverHeight.Text = "0"
            main.process.Enabled = True
            main.process.PerformClick()
            Assert.True(closer.Saw("Please specify the antenna"))
        End Using
        ' The day's file holds the ephemerides the drone flew with.
        Dim flown = File.ReadAllLines(Directory.GetFiles(flight, "*PPKRAW.nav")(0))
        Assert.Contains(flown(4), File.ReadAllText(Path.Combine(flight, "nav.nav")))
    End Sub

    ''' <summary>Runs define_geoid for a geoid that is not bundled, with served as the server's grid folder.</summary>
    Sub DefineGeoid(name As String, closer As DialogCloser)
        Directory.CreateDirectory("Geoids")
        Dim main = StartForm1(closer)
        Form1.geoid_name = name
        main.define_geoid()
    End Sub

    Sub RemoveGeoid(name As String)
        If Directory.Exists(Path.Combine("Geoids", name)) Then Directory.Delete(Path.Combine("Geoids", name), True)
        File.Delete(Path.Combine("Geoids", name & ".zip"))
    End Sub

    <Fact>
    Public Sub J14_a_geoid_that_is_not_bundled_is_fetched_and_unpacked()
        Dim served = Path.Combine(NetRoot, "geoids", "EGM2008"), made = Not Directory.Exists(served)
        If made Then
            Directory.CreateDirectory(served)
            File.WriteAllText(Path.Combine(served, "EGM2008_0.dat"), "153.000,-27.000,40.123" & vbLf & "153.000,-27.250,40.098" & vbLf)
        End If
        Try
            Using closer As New DialogCloser(MyProject.Forms.GeoidDownloader)
                DefineGeoid("EGM2008", closer)
                Assert.Equal("EGM2008", Form1.geoid_name)
            End Using
            For Each grid In Directory.GetFiles(served)
                Assert.Equal(File.ReadAllBytes(grid), File.ReadAllBytes(Path.Combine("Geoids", "EGM2008", Path.GetFileName(grid))))
            Next
        Finally
            If made Then Directory.Delete(served, True)
            RemoveGeoid("EGM2008")
        End Try
    End Sub

    <Fact>
    Public Sub A_geoid_the_server_does_not_have_falls_back_to_ellipsoid_heights()
        Dim served = Path.Combine(NetRoot, "geoids", "Geoid99"), hidden = served & ".away"
        If Directory.Exists(served) Then Directory.Move(served, hidden)
        Try
            Using closer As New DialogCloser(MyProject.Forms.GeoidDownloader)
                DefineGeoid("Geoid99", closer)
                Assert.True(closer.Saw("could not be downloaded"))
                Assert.Equal("Ellipsoid", Form1.geoid_name)
                Assert.Equal("Ellipsoid", MyProject.Forms.CS_form.datum_text.Text)
            End Using
        Finally
            If Directory.Exists(hidden) Then Directory.Move(hidden, served)
            RemoveGeoid("Geoid99")
        End Try
    End Sub
End Class
