''' <summary>
''' J6 Test connection, J9 Upload, J10 Download, J11 Change password, J12 Acknowledge Locked, against
''' the device stand-in.
''' </summary>
Public Class DeviceJobTests

    Private Function TestConnection(ByVal App As AppDriver, ByVal Address As String, ByVal Port As String, ByVal Password As String) As String
        ' Fills the device dialog with the admin name and ID that StandInDevice uses, plus the
        ' given password, and leaves it open.
        Dim Dialog As DeviceFrm = App.FillDevice(App.Main.AddDev_Main, "Dev", Address, Port, StandInDevice.AdminName, StandInDevice.AdminID, Password)
        App.UI(Sub() Dialog.btn_Test.PerformClick())
        ' The status is read straight after the click, so the test result must already be in the
        ' status box by then.
        Dim Status As String = App.UI(Function() Dialog.txt_Status.Text)
        ' The dialog is closed without adding a device, so every call starts from a new dialog.
        App.UI(Sub() Dialog.DevClose_Cmd.PerformClick())
        App.WaitClosed(Dialog)
        Return Status
    End Function

    Private Sub Upload(ByVal App As AppDriver)
        App.Click(Sub() App.Main.Upload_Main.PerformClick())
        App.WaitProgress()
    End Sub

    ''' <summary>
    ''' All picks radio_UpdateType2; Admin1 ticks cb_admin, which raises a warning box that must be
    ''' taken before the progress wait.
    ''' </summary>
    Private Sub Download(ByVal App As AppDriver, ByVal All As Boolean, Optional ByVal Admin1 As Boolean = False)
        App.Click(Sub() App.Main.Download_Main.PerformClick())
        Dim Dialog As DownloadTypeFrm = App.WaitForm(Of DownloadTypeFrm)()
        App.Click(Sub()
                      Dialog.radio_UpdateType2.Checked = All
                      Dialog.cb_admin.Checked = Admin1
                      Dialog.btn_Continue.PerformClick()
                  End Sub)
        If Admin1 Then Assert.StartsWith("Downloading Admin 1 will reset its password", App.TakeMessageBox())
        App.WaitProgress()
    End Sub

    Private Sub ChangePassword(ByVal App As AppDriver, ByVal UserName As String, ByVal UserID As String, ByVal OldPassword As String, ByVal NewPassword As String)
        App.Click(Sub() App.Main.Password_Main.PerformClick())
        Dim Dialog As ChangePasswordFrm = App.WaitForm(Of ChangePasswordFrm)()
        App.Click(Sub()
                      Dialog.UserName_Text.Text = UserName
                      Dialog.UserID_Text.Text = UserID
                      Dialog.OldPassword_Text.Text = OldPassword
                      Dialog.NewPassword_Text.Text = NewPassword
                      ' The confirmation always repeats the new password, so the mismatch check
                      ' passes here.
                      Dialog.ConfirmPassword_Text.Text = NewPassword
                      Dialog.OK_Cmd.PerformClick()
                  End Sub)
        App.WaitProgress()
    End Sub

    Private Sub Acknowledge(ByVal App As AppDriver)
        App.Click(Sub() App.Main.Acknowledge_Main.PerformClick())
        App.WaitProgress()
    End Sub

    Private Sub SetAutoLogout(ByVal App As AppDriver, ByVal Value As String)
        ' FindStringExact returns -1 when no item matches, which sets the combo to no selection.
        App.UI(Sub() App.Main.cb_AutoLogout.SelectedIndex = App.Main.cb_AutoLogout.FindStringExact(Value))
    End Sub

    ''' <summary>
    ''' Sets up user 1 of the selected area or device in its User tab (Com, user1, U1).
    ''' </summary>
    Private Sub SetUpUser1(ByVal App As AppDriver)
        App.UI(Sub() App.Main.Main_Tab.SelectedTab = App.Main.User_Tab)
        AppDriver.WaitFor(Function() App.UI(Function() App.Main.User_List.Items.Count = 90))
        ' Row 0 is user 1 of the 90 listed rows.
        App.UI(Sub() App.Main.User_List.Items(0).Selected = True)
        App.DoubleClick(App.Main.User_List)
        Dim Editor As UserEditFrm = App.WaitForm(Of UserEditFrm)()
        App.UI(Sub()
                   Editor.LoginMethodCombo.Text = "Com"
                   Editor.UserName.Text = "user1"
                   Editor.UserID.Text = "U1"
                   Editor.btnSave.PerformClick()
               End Sub)
        ' Waits for the editor to close and then for column 2 of row 0 to show the new name.
        App.WaitIdle()
        AppDriver.WaitFor(Function() App.Cell(App.Main.User_List, 0, 2) = "user1")
    End Sub

    Private Sub LoginAndClear(ByVal App As AppDriver)
        App.Login("Admin", "")
        AppDriver.WaitFor(Function() App.TreeTexts().Contains("System Users"))
        App.UI(Sub() App.Main.Clear_Btn.PerformClick())
    End Sub

    <Fact>
    Public Sub TestConnectionReportsAdminOk()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            App.Login("Admin", "")
            ' Port 34260 with the right password gets both lines in the status.
            Dim Status As String = TestConnection(App, "127.1.1.1", "34260", StandInDevice.AdminPassword)
            Assert.Contains("Admin User is OK.", Status)
            Assert.Contains("Test complete.", Status)
        End Using
    End Sub

    <Fact>
    Public Sub TestConnectionReportsWrongPasswordAndClosedPort()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            App.Login("Admin", "")
            ' A wrong password puts E1 450 in the status; port 34261 differs from 34260 and gets
            ' an "Error - " status.
            Assert.Contains("E1 450", TestConnection(App, "127.1.1.1", "34260", "wrongpw"))
            Assert.Contains("Error - ", TestConnection(App, "127.1.1.1", "34261", StandInDevice.AdminPassword))
        End Using
    End Sub

    <Fact>
    Public Sub UploadFillsTabsFromDeviceAndSaveKeepsThem()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            LoginAndClear(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            ' Before the upload the setting is Use; the later Not shows that the upload replaced
            ' it with the device's value.
            Assert.Equal("Use", App.UI(Function() App.Main.cb_UseUserID.Text))
            Upload(App)
            ' The event follows the progress window's close.
            AppDriver.WaitFor(Function() App.EventTexts().Contains("Upload complete."))
            Assert.Equal("Not", App.UI(Function() App.Main.cb_UseUserID.Text))
            Assert.Equal(StandInDevice.AdminName, App.Cell(App.Main.Admin_List, 0, 2))
            ' Saves the uploaded values so the restart below can read them back.
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            ' The device's admin 1 logs in by Com; its Properties offer Key+Com alone, which is then kept.
            Assert.Equal("Com", App.Cell(App.Main.Admin_List, 0, 1))
            ' Dev1 is still selected, so the double-click opens its dialog.
            App.DoubleClick(App.Main.Main_Tree)
            Dim Dialog As DeviceFrm = App.WaitForm(Of DeviceFrm)()
            App.UI(Sub()
                       ' The first click moves to page two, where admin 1 is switched to Key+Com,
                       ' and the following clicks finish the dialog.
                       Dialog.DevAdd_Cmd.PerformClick()
                       Dialog.LoginMethodCombo.Text = "Key+Com"
                       Dialog.DevAdd_Cmd.PerformClick()
                       Dialog.DevAdd_Cmd.PerformClick()
                   End Sub)
            App.WaitClosed(Dialog)
            App.ExitProgram()
            App.Start()
            App.Login("Admin", "")
            App.SelectNode("Dev1")
            Assert.Equal("Not", App.UI(Function() App.Main.cb_UseUserID.Text))
            ' After the restart admin 1 still uses Key+Com, so the dialog's choice replaced the
            ' uploaded Com.
            Assert.Equal("Key+Com", App.Cell(App.Main.Admin_List, 0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub AreaAndAreaDeviceUploadsAreSavedAtOnce()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            LoginAndClear(App)
            App.AddArea("Area1")
            App.AddDevice(App.Main.AddDevArea_Main, "AreaDev1", "127.1.1.1")
            App.SelectNode("Area1")
            App.Click(Sub() App.Main.Upload_Main.PerformClick())
            Dim Picker As UploadAreaFrm = App.WaitForm(Of UploadAreaFrm)()
            App.Click(Sub()
                          ' Picks the first area device as the source of the upload.
                          Picker.AreaDevice_List.Items(0).Selected = True
                          Picker.Continue_Cmd.PerformClick()
                      End Sub)
            App.WaitProgress()
            ' Save complete. appears without any Save_Main click, so the upload saved by itself;
            ' the wait allows up to 60.
            AppDriver.WaitFor(Function() App.EventTexts().Contains("Save complete."), 60)
            App.SelectNode("AreaDev1")
            Upload(App)
            ' A second Save complete. shows that the device upload saved as well.
            AppDriver.WaitFor(Function() App.EventTexts().Where(Function(T) T = "Save complete.").Count() = 2, 60)
            App.ExitProgram()
            App.Start()
            App.Login("Admin", "")
            App.SelectNode("Area1")
            Assert.Equal("Not", App.UI(Function() App.Main.cb_UseUserID.Text))
            App.SelectNode("AreaDev1")
            ' Both nodes keep the uploaded value after the restart.
            Assert.Equal("Not", App.UI(Function() App.Main.cb_UseUserID.Text))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadSendsPendingSettingsToStandaloneDevice()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            LoginAndClear(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            SetAutoLogout(App, "10min")
            Assert.Equal("Pending", App.UI(Function() App.Main.txt_Pending.Text))
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            ' The download time is recorded first so the change can be detected.
            Dim Before As String = App.UI(Function() App.Main.DownloadTime_Label.Text)
            Download(App, All:=False)
            Assert.Contains("Download complete.", App.EventTexts())
            Assert.NotEqual(Before, App.UI(Function() App.Main.DownloadTime_Label.Text))
            ' The download clears the Pending mark.
            Assert.Equal("", App.UI(Function() App.Main.txt_Pending.Text))
            Upload(App)
            ' Uploading back returns 10min, so the device really took the setting.
            Assert.Equal("10min", App.UI(Function() App.Main.cb_AutoLogout.Text))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadToAreaReachesEveryDevice()
        Using First As New StandInDevice("127.1.1.1"), Second As New StandInDevice("127.1.1.2"), App As New AppDriver
            LoginAndClear(App)
            App.AddArea("Area1")
            App.AddDevice(App.Main.AddDevArea_Main, "AreaDev1", "127.1.1.1")
            App.SelectNode("Area1")
            App.AddDevice(App.Main.AddDevArea_Main, "AreaDev2", "127.1.1.2")
            ' Area1 is selected again so the setting and user 1 are set on the area.
            App.SelectNode("Area1")
            SetAutoLogout(App, "10min")
            SetUpUser1(App)
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            ' Saving area settings the devices lack turns the device red before the download.
            Assert.Equal(Drawing.Color.Red, App.UI(Function() App.FindNode("AreaDev1").ForeColor))
            Download(App, All:=True)
            Assert.Contains("BN Use,10min,Off", First.Log())
            ' Both logs hold the same BN line, so one area download reached both devices.
            Assert.Contains("BN Use,10min,Off", Second.Log())
            ' After the download the device is back to black, matching the area.
            Assert.Equal(Drawing.Color.Black, App.UI(Function() App.FindNode("AreaDev1").ForeColor))
            ' Each device's saved user 1 points at a login mode of that device, not at the area's.
            Assert.Equal(0L, CLng(AppDriver.DbScalar("SELECT COUNT(*) FROM [User] JOIN LoginMode ON [User].LoginMode_ID = LoginMode.LoginMode_ID WHERE [User].Device_ID IS NOT LoginMode.Device_ID")))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadWhileSamplingSendsOnlyAdminsAndUsers()
        Using Device As New StandInDevice("127.1.1.1", Sampling:=True), App As New AppDriver
            LoginAndClear(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            Download(App, All:=True)
            Assert.Contains("Device is currently sampling data.  Admin and User settings will be downloaded.", App.EventTexts())
            Assert.Contains("Download complete.", App.EventTexts())
            ' While sampling, the EL line is sent and no BN line is.
            Assert.Contains("-> EL 90,", Device.Log())
            Assert.DoesNotContain("-> BN ", Device.Log())
        End Using
    End Sub

    <Fact>
    Public Sub ChangePasswordAfterAdmin1ResetAndWithOldPassword()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            LoginAndClear(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            Download(App, All:=True, Admin1:=True)
            ' The log must contain the admin 1 line exactly as written, including the * field.
            Assert.Contains("-> EK 1,Key+Com," & StandInDevice.AdminName & "," & StandInDevice.AdminID & ",*,", Device.Log())
            ' The password change below runs after logging out.
            App.UI(Sub() App.Main.Logout_Main.PerformClick())
            App.SelectNode("Dev1")
            ' After the admin 1 reset, any old password is accepted, and the device log shows E1
            ' 407.
            ChangePassword(App, StandInDevice.AdminName, StandInDevice.AdminID, "anyold", "newpass1")
            Assert.Contains("E1 407", Device.Log())
            Assert.Contains("Password Change complete. User name: " & StandInDevice.AdminName, App.EventTexts())
            ChangePassword(App, StandInDevice.AdminName, StandInDevice.AdminID, "wrongold", "newpass2")
            ' A wrong old password puts E1 450 in the newest event.
            Assert.Contains("E1 450", App.EventTexts().Last())
            ChangePassword(App, StandInDevice.AdminName, StandInDevice.AdminID, "newpass1", "newpass2")
            ' The right old password goes out first, then the new password twice.
            Assert.Contains("-> EJnewpass1,newpass2,newpass2", Device.Log())
            Assert.Equal("Password Change complete. User name: " & StandInDevice.AdminName, App.EventTexts().Last())
        End Using
    End Sub

    <Fact>
    Public Sub ChangePasswordDialogRefusesBadInput()
        Using App As New AppDriver
            App.Login("Admin", "")
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            App.Click(Sub() App.Main.Password_Main.PerformClick())
            Dim Dialog As ChangePasswordFrm = App.WaitForm(Of ChangePasswordFrm)()
            ' Old password and ID stay empty, and each case fails a single check: the blank name,
            ' the short password, then the mismatch.
            For Each Entry As String() In {
                    New String() {"", "newpass1", "newpass1", "Please enter a user name."},
                    New String() {"user1", "short", "short", "Password must be at least 6 characters long."},
                    New String() {"user1", "newpass1", "newpass2", "The new password and its confirmation differ."}}
                App.Click(Sub()
                              Dialog.UserName_Text.Text = Entry(0)
                              Dialog.NewPassword_Text.Text = Entry(1)
                              Dialog.ConfirmPassword_Text.Text = Entry(2)
                              Dialog.OK_Cmd.PerformClick()
                          End Sub)
                Assert.Equal(Entry(3), App.TakeMessageBox())
            Next
            ' Cancelling leaves nothing sent; the test awaits the close.
            App.UI(Sub() Dialog.Cancel_Cmd.PerformClick())
            App.WaitClosed(Dialog)
        End Using
    End Sub

    <Fact>
    Public Sub AcknowledgeUnlocksAUserLockedByThreeWrongLogins()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            LoginAndClear(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            App.SelectNode("Dev1")
            ' User 1 is set up here and downloaded: the device resets its password.
            SetUpUser1(App)
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            Download(App, All:=False)
            ' After the download, user 1 is changed with an empty old password.
            ChangePassword(App, "user1", "U1", "", "userpw1")
            Assert.Contains("Password Change complete. User name: user1", App.EventTexts())
            Acknowledge(App)
            ' With no lock, the device reports that no acknowledgement is needed.
            Assert.Contains("Acknowledgement not required.", App.EventTexts())
            For Attempt As Integer = 1 To 3
                ' Three attempts with a wrong old password lock user 1.
                ChangePassword(App, "user1", "U1", "badpass", "userpw2")
            Next
            Acknowledge(App)
            ' The second acknowledgement finds the lock and clears it.
            Assert.Contains("Acknowledgement complete.", App.EventTexts())
        End Using
    End Sub

End Class
