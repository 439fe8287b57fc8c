Imports System.Diagnostics

''' <summary>
''' J1 Start and J2 System login / logout.
''' </summary>
Public Class StartAndLoginTests

    <Fact>
    Public Sub StartShowsMainWindowWithStandaloneDevices()
        Using App As New AppDriver
            Assert.Equal("IXTEVIO Login Manager", App.UI(Function() App.Main.Text))
            ' Before login the tree holds only the standalone devices node.
            Assert.Equal({"Standalone Devices"}, App.TreeTexts())
        End Using
    End Sub

    <Fact>
    Public Sub SecondCopyExitsAtOnce()
        ' Started the README's way, from the program's build output.
        Dim Folder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug/net48"))
        Dim Info As New ProcessStartInfo(IO.Path.Combine(Folder, "SelsaVia"), "SelsaVia.exe") With {.UseShellExecute = False, .WorkingDirectory = Folder}
        Using First As Process = Process.Start(Info)
            Try
                ' The pause gives the first copy time to start fully, so the second one finds it
                ' running.
                Threading.Thread.Sleep(4000)
                Assert.False(First.HasExited)
                Using Second As Process = Process.Start(Info)
                    ' The second copy must quit by itself within ten seconds, while the first
                    ' keeps running.
                    Assert.True(Second.WaitForExit(10000))
                End Using
                Assert.False(First.HasExited)
            Finally
                ' Kill sits in Finally, so the first copy is stopped even when an assertion fails.
                First.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AdminLogsInAndOut()
        Using App As New AppDriver
            ' The lowercase name is accepted here, while the other tests log in as "Admin".
            App.Login("admin", "")
            AppDriver.WaitFor(Function() App.TreeTexts().Contains("System Users"))
            ' The user-mode panel is hidden while an admin is logged in and shown again after
            ' logout.
            Assert.False(App.UI(Function() App.Main.UserMode_Panel.Visible))
            App.UI(Sub() App.Main.Logout_Main.PerformClick())
            Assert.Equal({"Standalone Devices"}, App.TreeTexts())
            Assert.True(App.UI(Function() App.Main.UserMode_Panel.Visible))
        End Using
    End Sub

    <Theory>
    <InlineData("Admin", "wrong")>
    <InlineData("", "")>
    Public Sub BadLoginIsRefusedInRed(ByVal UserName As String, ByVal Password As String)
        Using App As New AppDriver
            App.Login(UserName, Password)
            Dim Dialog As LoginFrm = App.WaitForm(Of LoginFrm)()
            Assert.Equal("Error Authorizing User - Invalid Login.", App.UI(Function() Dialog.Error_Msg.Text))
            Assert.Equal(Drawing.Color.Red, App.UI(Function() Dialog.Error_Msg.ForeColor))
            ' The dialog stays open after a refusal, so the user can try again.
            Assert.True(App.UI(Function() Dialog.Visible))
            App.UI(Sub() Dialog.Cancel_Cmd.PerformClick())
            ' Cancelling a refused login leaves no current user.
            Assert.Null(App.UI(Function() MainMod.CfgMgr.CurrentUser))
        End Using
    End Sub

End Class
