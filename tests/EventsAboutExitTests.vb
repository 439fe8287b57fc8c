Imports System.Diagnostics

''' <summary>
''' J13 Events and Event Viewer, J14 About, Help and Exit.
''' </summary>
Public Class EventsAboutExitTests

    ''' <summary>
    ''' A failed upload must show as the newest entry in the message list, in red, and go to the
    ''' event log; after exit and restart the list stays empty until login brings the error back,
    ''' and Clear empties it again.
    ''' </summary>
    <Fact>
    Public Sub ErrorsGoToListAndLogAndComeBackAfterLogin()
        Using App As New AppDriver
            App.Login("Admin", "")
            AppDriver.WaitFor(Function() App.TreeTexts().Contains("System Users"))
            ' Clearing first means the later Last() is the upload's error, not a message left from
            ' login.
            App.UI(Sub() App.Main.Clear_Btn.PerformClick())
            ' Nothing listens on this port, so the upload fails.
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.9", "34299")
            App.Click(Sub() App.Main.Upload_Main.PerformClick())
            App.WaitProgress()
            Dim ErrorText As String = App.EventTexts().Last()
            Assert.StartsWith("Error - ", ErrorText)
            ' The item at Count - 1 is the newest one, the same entry that EventTexts().Last()
            ' returned.
            Assert.Equal(Drawing.Color.Red, App.UI(Function() App.Main.Msg_List.Items(App.Main.Msg_List.Items.Count - 1).ForeColor))
            Using Log As New EventLog("SelsaViaLog")
                ' The log message must match exactly: the device name and user name prefix,
                ' followed by the full text from the list.
                Assert.Contains(Log.Entries.Cast(Of EventLogEntry)(), Function(E) E.Message = "DEVICE: Dev1, SYSTEM USER: Admin, EVENT: " & ErrorText)
            End Using
            App.ExitProgram()
            App.Start()
            ' Before login the restarted program shows no events, even though the error was saved.
            Assert.Empty(App.EventTexts())
            App.Login("Admin", "")
            ' The error comes back only some time after login, so the test polls rather than
            ' asserting at once.
            AppDriver.WaitFor(Function() App.EventTexts().Contains(ErrorText))
            App.UI(Sub() App.Main.Clear_Btn.PerformClick())
            Assert.Empty(App.EventTexts())
        End Using
    End Sub

    <Fact>
    Public Sub EventViewerStartsTheViewer()
        Using App As New AppDriver
            App.Login("Admin", "")
            App.Click(Sub() App.Main.EventViewer_Main.PerformClick())
            Dim Found As Boolean
            AppDriver.WaitFor(Function()
                                  Using Search As Process = Process.Start(New ProcessStartInfo("pgrep", "-f EventViewerStandIn.exe") With {.UseShellExecute = False})
                                      Search.WaitForExit()
                                      Return Search.ExitCode = 0
                                  End Using
                              End Function)
            ' The viewer runs outside the app, so it is killed here or it would outlive the test.
            Process.Start("pkill", "-f EventViewerStandIn.exe").WaitForExit()
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsVersionAndExitKeepsWhatWasSaved()
        Using App As New AppDriver
            App.Login("Admin", "")
            App.Click(Sub() App.Main.About_Main.PerformClick())
            Dim About As AboutFrm = App.WaitForm(Of AboutFrm)()
            ' The program's version in full, with no "+" part of a source revision.
            Assert.Equal("Ver: " & GetType(MainFrm).Assembly.GetName().Version.ToString(3), App.UI(Function() About.VersionLabel.Text))
            App.UI(Sub() About.CloseCmd.PerformClick())
            App.WaitClosed(About)
            ' No help file ships: Help does nothing.
            App.UI(Sub() App.Main.Help_Main.PerformClick())
            ' Waiting for idle lets the Help click finish before the area is added.
            App.WaitIdle()
            App.AddArea("Kept")
            ' The area added before exiting must still be in the tree after a fresh start.
            Assert.True(App.ExitFromMenu())
            App.Start()
            Assert.Contains("Kept", App.TreeTexts())
        End Using
    End Sub

End Class
