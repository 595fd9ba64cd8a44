Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>Coordinate systems, geoids, camera settings, and saving and loading settings.</summary>
<Collection("UI")>
Public Class CoordinateSystemTests
    Implements IDisposable

    ''' <summary>
    ''' A new instance per test gives each test its own main window; the shared settings are reset
    ''' in Dispose.
    ''' </summary>
    Private ReadOnly main As Form1

    Public Sub New()
        Using closer As New DialogCloser()
            main = StartForm1(closer)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ResetForms()
        ' The Shared Form1 settings are put back to WGS and the ellipsoid, so no chosen system
        ' leaks into the next test of the "UI" collection.
        Form1.Projection = "WGS" : Form1.geoid_name = "Ellipsoid" : Form1.dat_name = "Ellipsoid"
        Form1.Custom_CS = False : Form1.is_feet = False : Form1.projections = Nothing : Form1.local_projection = Nothing
        ' This deletes every .psf and .lcs file, which covers the settings and local-system files
        ' the tests write.
        For Each f In Directory.GetFiles(StartupDir, "*.psf").Concat(Directory.GetFiles(Path.Combine(StartupDir, "Local_CS"), "*.lcs"))
            File.Delete(f)
        Next
    End Sub

    ''' <summary>Opens a dialog of the program modally, takes the user's steps in it, and closes stray message boxes.</summary>
    Private Shared Function Run(dialog As Form, open As Action, steps As Action) As DialogCloser
        ' The secondary dialogs a step may open are kept by the closer alongside the dialog
        ' itself.
        Dim closer As New DialogCloser(dialog, MyProject.Forms.CS_form, MyProject.Forms.Projections_form, MyProject.Forms.datum_form, MyProject.Forms.GeoidDownloader)
        Using d As New InDialog(dialog, steps)
            open()
            ' Unlike the base tests' helper, the failure is rethrown as it is, not wrapped.
            If d.Failure IsNot Nothing Then Throw d.Failure
        End Using
        closer.Dispose()
        Return closer
    End Function

    ''' <summary>The base dialog's "Coordinate system..." as a user fills it in, then APPLY.</summary>
    Private Shared Function Choose(steps As Action(Of CS_form)) As DialogCloser
        Dim cs = MyProject.Forms.CS_form
        ' Steps may nest further Run calls, as FromTree and Geoid do, while CS_form is shown.
        ' APPLY is pressed only after all of them return.
        Return Run(cs, Sub() cs.ShowDialog(), Sub()
                                                 steps(cs)
                                                 cs.Button7.PerformClick()
                                             End Sub)
    End Function

    Private Shared Sub Pick(list As TreeView, ok As Button, open As Button, group As String, name As String)
        Dim dialog = list.FindForm()
        Run(dialog, Sub() open.PerformClick(), Sub()
                                                    Dim g = list.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = group)
                                                    ' With a Nothing name the group node itself is
                                                    ' chosen, as for the ellipsoid entry. First throws
                                                    ' if a node text is not found.
                                                    list.SelectedNode = If(name Is Nothing, g, g.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = name))
                                                    ok.PerformClick()
                                                End Sub)
    End Sub

    Private Shared Sub FromTree(cs As CS_form, group As String, name As String)
        Pick(MyProject.Forms.Projections_form.projected_list, MyProject.Forms.Projections_form.ok_btn, cs.select_projection_btn, group, name)
    End Sub

    Private Shared Sub Geoid(cs As CS_form, group As String, Optional name As String = Nothing)
        Pick(MyProject.Forms.datum_form.geoid_list, MyProject.Forms.datum_form.ok_btn, cs.select_geoid_btn, group, name)
    End Sub

    ''' <summary>Save Settings and Load Settings, the file named in their file dialog.</summary>
    Private Shared Function Answer(dialog As FileDialog, file As String, button As Button) As DialogCloser
        ' The closer is returned after the Using ends, so callers read Saw afterwards.
        Using ans As New FileAnswer(dialog, file), closer As New DialogCloser(ans.Form)
            button.PerformClick()
            Return closer
        End Using
    End Function

    ''' <summary>WGS84 to the chosen system and back through the program's conversions, within a millimetre.</summary>
    Private Function RoundTrip(lon As Double, lat As Double, h As Double) As Double()
        Dim grid As Double() = main.coords_to_projected(lon, lat, h)
        Dim back As Double() = main.coords_to_wgs(grid(0), grid(1), grid(2))
        ' 1e-8 degree is about 1.1 mm on the ground (1e-8 × 111 km), matching the 1 mm height
        ' limit.
        Assert.True(Math.Abs(back(0) - lon) < 0.00000001 AndAlso Math.Abs(back(1) - lat) < 0.00000001 AndAlso Math.Abs(back(2) - h) < 0.001,
                    $"{Form1.Projection}: {lon},{lat},{h} -> {grid(0)},{grid(1)},{grid(2)} -> {back(0)},{back(1)},{back(2)}")
        Return grid
    End Function

    <Fact>
    Public Sub Base_coordinates_convert_in_the_chosen_system_and_heights_use_the_chosen_geoid()
        Choose(Sub(cs)
                   cs.projected_radio.Checked = True
                   FromTree(cs, "UTM_WGS1984", "WGS1984UTMZone56S")
               End Sub)
        Assert.Equal({"Global", "WGS1984UTMZone56S", "Northing"}, {Form1.Projection, MyProject.Forms.Base_station_frm.coords_label.Text, MyProject.Forms.Base_station_frm.Label11.Text})
        ' 153° is zone 56's central meridian, so the easting is exactly the false easting of
        ' 500000.
        Assert.Equal(500000.0, RoundTrip(153.0, -27.4698, 40.25)(0), 3)

        ' Choosing from the "Australia" group sets Projection to "GDA2020" and the zone from the
        ' name.
        Choose(Sub(cs) FromTree(cs, "Australia", "GDA2020 MGA Zone 55"))
        Assert.Equal({"GDA2020", "55"}, {Form1.Projection, Form1.UTM_zone.ToString})
        RoundTrip(147.1, -33.2, 300.5)

        Choose(Sub(cs) cs.proj4_string_txt.Text = "+proj=tmerc +lat_0=0 +lon_0=151 +k=0.9996 +x_0=500000 +y_0=10000000 +ellps=GRS80 +units=m +no_defs")
        Assert.Equal("Proj4", Form1.Projection)
        RoundTrip(151.2, -33.9, 12.34)

        Choose(Sub(cs)
                   ' The proj4 text from the previous choice is cleared, so only the EPSG code is
                   ' given.
                   cs.proj4_string_txt.Text = ""
                   cs.epsg_text.Text = "32633"
               End Sub)
        Assert.Equal("EPSG:32633", MyProject.Forms.Base_station_frm.coords_label.Text)
        RoundTrip(15.5, 48.2, 200.0)

        For Each local In {"AGD84/AMG Zone56 Higgins", "BW66 BHP_Zone50 South", "Site Grid North"}
            Choose(Sub(cs)
                       cs.epsg_text.Text = ""
                       cs.local_cslist.SelectedItem = local
                   End Sub)
            ' A zone 50 system gets a point at 117.8° east; the others get one at 152.9°.
            RoundTrip(If(local.Contains("50"), 117.8, 152.9), -23.4, 500.0)
        Next
        Assert.Equal("XML", Form1.Projection)

        Choose(Sub(cs) cs.local_cslist.SelectedItem = "Wisconsin County Coordinate System (WCCS Feet)")
        Assert.True(Form1.is_feet)
        Dim feet = RoundTrip(-91.85, 45.2, 250.0)
        ' 250 m / 0.3048 = 820.210 ft, so the returned height is in feet.
        Assert.Equal(250.0 / 0.3048, feet(2), 3)

        ' A named grid from a settings file: WGS84 to the TTI grid is the inverse of its conversion back.
        MyProject.Forms.CS_form.local_cslist.Items.Add("TTI Grid")
        Choose(Sub(cs) cs.local_cslist.SelectedItem = "TTI Grid")
        Assert.Equal("TTI", Form1.Projection)
        RoundTrip(-81.9, 31.8, 20.0)

        ' Belgian Lambert 72 chosen while no system from the tree or a code has been set, as at start.
        Form1.projections = Nothing
        Choose(Sub(cs) cs.local_cslist.SelectedItem = "Belgian Lambert 72")
        Assert.Equal("BL72", Form1.Projection)
        Assert.InRange(RoundTrip(4.3517, 50.8467, 100.0)(0), 140000.0, 160000.0)

        ' EGM96 heights at the NGA test points (the program takes up to three nearest grid nodes).
        Choose(Sub(cs)
                   cs.wgs84_radio.Checked = True
                   Geoid(cs, "Global Geoid Models", "EGM96")
               End Sub)
        Assert.Equal({"EGM96", "EGM96", "EGM96"}, {Form1.geoid_name, Form1.dat_name, MyProject.Forms.Base_station_frm.Height_label.Text})
        For Each p In {({38.628155, -90.220845, -31.628}), ({46.874319, 102.448729, -43.575}), ({-14.621217, -54.978886, -2.969})}
            ' RoundTrip returns h − N, so 100 minus the result is the undulation N, compared
            ' within 0.35 m.
            Assert.InRange(100 - RoundTrip(p(1), p(0), 100)(2), p(2) - 0.35, p(2) + 0.35)
        Next
    End Sub

    <Fact>
    Public Sub Saved_settings_load_back_the_projection_geoid_camera_and_base()
        Choose(Sub(cs)
                   FromTree(cs, "Australia", "GDA2020 MGA Zone 56")
                   Geoid(cs, "Global Geoid Models", "EGM96")
               End Sub)
        Dim cam = MyProject.Forms.Camera_form
        Run(cam, Sub() main.cam_mod_btn.PerformClick(), Sub()
                                                            cam.cameratype.SelectedItem = "Other camera"
                                                            cam.RoverHeight.Text = "0.25" : cam.groundheight.Text = "1.3"
                                                            cam.lever_x.Text = "0.01" : cam.lever_y.Text = "-0.02"
                                                            cam.ok_btn.PerformClick()
                                                        End Sub)
        Dim b = MyProject.Forms.Base_station_frm
        b.E_cs.Text = "502000.123" : b.N_cs.Text = "6961000.456" : b.H_cs.Text = "45.678" : b.BaseHeight.Text = "1.5" : b.apc_text.Text = "0.1"
        ' The WGS84 position under the saved system is taken before saving, to compare after
        ' loading.
        Dim base As Double() = main.coords_to_wgs(502000.123, 6961000.456, 45.678)
        Dim psf = Path.Combine(StartupDir, "site.psf")
        Answer(main.SaveFileDialog2, psf, main.Button4)
        ' The Base line stores the northing before the easting.
        Assert.Equal({"Projection,Projected,GDA2020 MGA Zone 56", "Geoid,EGM96", "Camera,Other camera,0.25,1.3,0.01,-0.02",
                      "Base,6961000.456,502000.123,45.678,1.5,0.1"}, File.ReadAllLines(psf))

        ' Everything is changed to other values before loading, so the load is seen to restore
        ' each one.
        Choose(Sub(cs)
                   cs.wgs84_radio.Checked = True
                   Geoid(cs, "No Geoid Model - Use Ellipsoid")
               End Sub)
        cam.cameratype.SelectedIndex = 0 : cam.RoverHeight.Text = "0.1"
        b.E_cs.Text = "" : b.N_cs.Text = "" : b.H_cs.Text = ""
        Assert.Equal({"WGS", "Ellipsoid"}, {Form1.Projection, Form1.geoid_name})

        Answer(main.OpenFileDialog1, psf, main.Button3)
        Assert.Equal({"GDA2020", "56", "EGM96", "GDA2020 MGA Zone 56", "Other camera", "0.25", "1.3", "0.01", "-0.02"},
                     {Form1.Projection, Form1.UTM_zone.ToString, Form1.geoid_name, b.coords_label.Text, main.model_label.Text, cam.RoverHeight.Text, cam.groundheight.Text, cam.lever_x.Text, cam.lever_y.Text})
        Assert.Equal({"502000.123", "6961000.456", "45.678", "1.5", "0.1"}, {b.E_cs.Text, b.N_cs.Text, b.H_cs.Text, b.BaseHeight.Text, b.apc_text.Text})
        ' The conversion itself gives the same result after loading, not only the labels.
        Assert.Equal(base, main.coords_to_wgs(502000.123, 6961000.456, 45.678))

        ' A save that fails (the local system chosen before is no longer selected) says so.
        Choose(Sub(cs) cs.local_cslist.SelectedItem = "AGD84/AMG Zone56 Higgins")
        Choose(Sub(cs)
                   ' Clearing both the local selection and the global name leaves nothing for Save
                   ' to write.
                   cs.local_cslist.SelectedIndex = -1
                   cs.selected_global_proiection.Text = ""
               End Sub)
        Assert.True(Answer(main.SaveFileDialog2, Path.Combine(StartupDir, "failed.psf"), main.Button4).Saw("could not be saved"))
    End Sub

    <Fact>
    Public Sub Camera_values_reach_processings_checks()
        Dim cam = MyProject.Forms.Camera_form
        ' Processing is enabled by hand, so the click reaches the camera checks.
        main.process.Enabled = True
        For Each c In {({"0", "Please specify the antenna to camera"}), ({"25", "should be eneterd in meters and not mm"})}
            Run(cam, Sub() main.cam_mod_btn.PerformClick(), Sub()
                                                                cam.cameratype.SelectedItem = "Other camera"
                                                                cam.RoverHeight.Text = c(0)
                                                                cam.ok_btn.PerformClick()
                                                            End Sub)
            Assert.Equal("Other camera", main.model_label.Text)
            Using closer As New DialogCloser()
                main.process.PerformClick()
                Assert.True(closer.Saw(c(1)), String.Join(";", closer.Seen))
            End Using
            Assert.Equal("12", main.ShutterDelay.Text)
        Next
    End Sub

    <Fact>
    Public Sub Custom_xml_origins_are_packed_degrees_minutes_and_seconds()
        Dim xml = Path.Combine(StartupDir, "Local_CS", "custom.xml")
        ' The shipped file is kept and written back in Finally, even if starting the form throws,
        ' since the form reads it only at start.
        Dim shipped = File.ReadAllText(xml)
        Dim entry = Function(name As String, lon0 As String, lat0 As String) $"<Projection>{vbLf}<Type>TMERC</Type>{vbLf}<Name>{name}</Name>{vbLf}<Lon0>{lon0}</Lon0>{vbLf}<Lat0>{lat0}</Lat0>{vbLf}<Scale>1</Scale>{vbLf}<East0>50000</East0>{vbLf}<North0>0</North0>{vbLf}</Projection>"
        ' Origins are packed as degrees, minutes and seconds: "1475530" is 147° 55' 30", "-273000"
        ' is −27° 30' = −27.5, "-915130.5" is −(91° 51' 30.5").
        File.WriteAllText(xml, String.Join(vbLf, {"<Projections>", entry("A", "1475530", "0"), entry("B", "1470509", "-273000"), entry("C", "1470009", "0"),
                                                   entry("D", "-915130.5", "452000"), "</Projections>"}))
        Dim loaded As Form1
        Try
            Using closer As New DialogCloser()
                loaded = StartForm1(closer)
            End Using
        Finally
            File.WriteAllText(xml, shipped)
        End Try
        ' custom_xml alternates name and projection text: entry i's name is at 2i and its
        ' "+lon_0=…" text at 2i+1.
        Dim origin = Function(i As Integer, key As String) Double.Parse(Regex.Match(loaded.custom_xml(2 * i + 1), "\+" & key & "=(\S+)").Groups(1).Value, CultureInfo.InvariantCulture)
        Assert.Equal({"A", "B", "C", "D"}, {loaded.custom_xml(0), loaded.custom_xml(2), loaded.custom_xml(4), loaded.custom_xml(6)})
        Dim lons = {147 + 55 / 60 + 30 / 3600, 147 + 5 / 60 + 9 / 3600, 147 + 9 / 3600, -(91 + 51 / 60 + 30.5 / 3600)}
        Dim lats = {0, -27.5, 0, 45 + 20 / 60}
        For i = 0 To 3
            Assert.Equal(lons(i), origin(i, "lon_0"), 9)
            Assert.Equal(lats(i), origin(i, "lat_0"), 9)
        Next
        Assert.Contains("D", MyProject.Forms.CS_form.local_cslist.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub A_fitted_local_system_loads_from_settings_and_applies_its_fit_both_ways()
        ' L_G and Z_L_G undo G_L and Z_G_L, so RoundTrip's return leg closes within its tolerance.
        File.WriteAllLines(Path.Combine(StartupDir, "Local_CS", "Pit.lcs"),
            {"Proj,+proj=utm +zone=56 +south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m +no_defs", "Units,m", "Shift,500000,6960000",
             "G_L,0,-1,100,1,0,200", "Z_G_L,0,0,5", "L_G,0,1,-200,-1,0,100", "Z_L_G,0,0,-5"})
        Dim psf = Path.Combine(StartupDir, "pit.psf")
        File.WriteAllLines(psf, {"Projection,Local_CS,Pit", "Geoid,Ellipsoid", "Camera,DJI Phantom 4 RTK,0.1,0.1,0,0", "Base,6960100,500100,20,0,0"})
        Answer(main.OpenFileDialog1, psf, main.Button3)
        Assert.Equal({"Local_CS", "Pit", "Pit"}, {Form1.Projection, Form1.local_projection, MyProject.Forms.Base_station_frm.coords_label.Text})
        ' At the zone's central meridian the grid easting is 500000, so the 90 degree turn puts the
        ' local northing at the shift plus 200 and the height 5 up.
        Dim local = RoundTrip(153.0, -27.4, 30.0)
        Assert.Equal(6960200.0, local(1), 3)
        Assert.Equal(35.0, local(2), 3)
    End Sub

    <Fact>
    Public Sub Failures_give_minus_one_which_processing_and_the_dialog_refuse()
        Choose(Sub(cs) cs.local_cslist.SelectedItem = "Site Grid North")
        Form1.local_projection = "No such site"
        ' An unknown local system gives −1 for every value, both under the XML setting and under
        ' Local_CS.
        Assert.Equal({-1.0, -1, -1}, main.coords_to_wgs(50000, 7000000, 10))
        Form1.Projection = "Local_CS"
        Assert.Equal({-1.0, -1, -1}, main.coords_to_wgs(50000, 7000000, 10))
        main.process.Enabled = True
        Using closer As New DialogCloser()
            main.process.PerformClick()
            ' Processing sees the −1 result and reports it out of bounds.
            Assert.True(closer.Saw("Out of bounds!"), String.Join(";", closer.Seen))
        End Using

        Dim refused = Choose(Sub(cs)
                                 cs.local_cslist.SelectedIndex = -1
                                 cs.selected_global_proiection.Text = ""
                             End Sub)
        Assert.True(refused.Saw("The coordinate system could not be set"))
        ' A refused choice leaves the previous Projection in place.
        Assert.Equal("Local_CS", Form1.Projection)
    End Sub

    <Fact>
    Public Sub Geoid_heights_take_the_nearest_nodes_and_mark_points_off_the_grid()
        Form1.geoid_name = "EGM96"
        ' Naming the geoid alone is not enough; define_geoid loads its grid before heights are
        ' taken.
        main.define_geoid()
        ' On a node (EGM96 41.001 m at 27.5 S 153 E) and across the 180 degree meridian (52.650 m at 16.5 S).
        Dim height = Function(lon As Double, lat As Double) CDbl(main.coords_to_projected(lon, lat, 100)(2))
        Assert.Equal(100 - 41.001, height(153.0, -27.5), 3)
        ' Points either side of the 180° meridian give the same undulation at 2 decimals.
        Assert.Equal(100 - 52.65, height(179.99, -16.5), 2)
        Assert.Equal(100 - 52.65, height(-179.99, -16.5), 2)
        ' Under a comma-decimal culture the grid's dot-decimal text reads the same.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE") : main.decimal_char = ","
        Try
            Assert.Equal(100 - 41.001, height(153.0, -27.5), 3)
        Finally
            ' Restored in Finally, so a failure does not leave de-DE and the comma for later
            ' tests.
            Threading.Thread.CurrentThread.CurrentCulture = culture : main.decimal_char = "."
        End Try
        ' Exactly on the equator or the prime meridian no undulation is taken.
        Assert.Equal(100.0, height(0, 51.5))
        ' Off the grid the no-data value passes through as the height, also in feet.
        Assert.Equal(-88.889, height(10, 95))
        Form1.is_feet = True
        ' Switching to feet still returns the no-data value unchanged.
        Assert.Equal(-88.889, height(10, 95))
    End Sub

    <Fact>
    Public Sub A_geoid_not_bundled_falls_back_to_ellipsoid_heights_when_its_download_is_cancelled()
        Dim dl = MyProject.Forms.GeoidDownloader
        Using cancel As New InDialog(dl, Sub() dl.cancel_btn.PerformClick())
            Choose(Sub(cs) Geoid(cs, "Global Geoid Models", "EGM2008"))
        End Using
        Assert.Equal({"Ellipsoid", "Ellipsoid"}, {Form1.geoid_name, MyProject.Forms.CS_form.datum_text.Text})
        Using closer As New DialogCloser()
            Dim t = Date.Now.AddSeconds(1)
            ' Messages are pumped for one second under a closer before the zip is deleted.
            ' File.Delete does not throw when the file is absent.
            While Date.Now < t
                Application.DoEvents()
            End While
        End Using
        File.Delete(Path.Combine(StartupDir, "Geoids", "EGM2008.zip"))
    End Sub
End Class
