''' <summary>The start in trial mode, and the trial rules that start-up rests on.</summary>
<Collection("UI")>
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance per test, so ClearLicenceFiles runs before and after each test.
    ''' </summary>
    Public Sub New()
        ClearLicenceFiles()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClearLicenceFiles()
        ResetForms()
    End Sub

    <Fact>
    Public Sub Start_in_trial_mode_fills_the_lists_and_counts_the_days()
        ' Starting from cleared licence files, the title shows the trial and 7 days remaining.
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Assert.Contains("Trial", main.Text)
            Assert.Contains("(7 days remaining)", main.Text)
            ' The datum tree has 10 top-level nodes, with EGM96 under the second.
            Assert.Equal(10, MyProject.Forms.datum_form.geoid_list.Nodes.Count)
            Assert.Contains(MyProject.Forms.datum_form.geoid_list.Nodes(1).Nodes.Cast(Of TreeNode), Function(n) n.Text = "EGM96")
            Assert.True(MyProject.Forms.Projections_form.projected_list.Nodes.Count >= 18)
            Assert.Contains(MyProject.Forms.Projections_form.projected_list.Nodes.Cast(Of TreeNode), Function(n) n.Nodes.Count > 0 AndAlso n.Nodes(0).Text.Contains("UTM"))
            Assert.Contains("Belgian Lambert 72", MyProject.Forms.CS_form.local_cslist.Items.Cast(Of String))
            Assert.Contains("Site Grid North", MyProject.Forms.CS_form.local_cslist.Items.Cast(Of String))
            Assert.Contains(MyProject.Forms.Base_station_frm.Country_lst.Items.Cast(Of String), Function(c) c.Contains("Australia"))
            Assert.False(main.IsDisposed)
            Assert.DoesNotContain(closer.Seen, Function(s) s.Contains("Exception"))
        End Using
    End Sub

    <Fact>
    Public Sub Days_used_shorten_the_title_and_expired_days_refuse_the_trial()
        ' With WriteLaunches(5) the title shows 7 − 5 = 2 days. With 8, past the 7, start-up shows
        ' the expiry message and the title shows no days left.
        WriteLaunches(5)
        Using closer As New DialogCloser()
            Assert.Contains("(2 days remaining)", StartForm1(closer).Text)
        End Using
        WriteLaunches(8)
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Assert.True(closer.Saw("TrialExpired|"))
            Assert.DoesNotContain("remaining", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub More_launches_than_max_usage_end_the_trial()
        ' With 350 launches, the form is already disposed when StartForm1 returns.
        WriteLaunches(Enumerable.Repeat(0.0, 350).ToArray)
        Using closer As New DialogCloser()
            Assert.True(StartForm1(closer).IsDisposed)
            Assert.True(closer.Saw("Your trial license has expired"))
        End Using
    End Sub

    <Fact>
    Public Sub A_clock_wound_back_is_an_invalid_licence()
        ' Launches of 0 and -3 give the invalid licence message.
        WriteLaunches(0, -3)
        Using closer As New DialogCloser()
            StartForm1(closer)
            Assert.True(closer.Saw("Invalid License."))
        End Using
    End Sub

    <Fact>
    Public Sub A_clock_behind_the_last_launch_asks_for_a_trial_extension()
        ' Launches of 0 and -0.5 give the system time message instead, and no remaining days in
        ' the title.
        WriteLaunches(0, -0.5)
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Assert.True(closer.Saw("The system time is incorrect"))
            Assert.DoesNotContain("remaining", main.Text)
        End Using
    End Sub

    <Fact>
    Public Sub A_key_in_k_dat_that_does_not_check_shows_activation_and_closes()
        ' A k.dat key that does not check opens the activation form, leaves ac false and the title
        ' without Trial, and disposes the main form.
        File.WriteAllText(Path.Combine(StartupDir, "k.dat"), "123456789,ABCD")
        Using closer As New DialogCloser()
            Dim main = StartForm1(closer)
            Assert.True(closer.Saw("Form2|"))
            Assert.False(MyProject.Forms.Form2.ac)
            Assert.DoesNotContain("Trial", main.Text)
            Assert.True(main.IsDisposed)
        End Using
    End Sub
End Class
