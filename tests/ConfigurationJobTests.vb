''' <summary>
''' J3 System users, J4 Areas, J5 Devices, J7 View and edit settings, J8 Save, on the database.
''' </summary>
Public Class ConfigurationJobTests

    ''' <summary>
    ''' Logs in with an empty password, then blocks until the tree lists System Users, so later node
    ''' selections work on a loaded tree.
    ''' </summary>
    Private Sub LoginAdmin(ByVal App As AppDriver)
        App.Login("Admin", "")
        AppDriver.WaitFor(Function() App.TreeTexts().Contains("System Users"))
    End Sub

    ''' <summary>
    ''' New User on the System Users node; returns the message box text of a refusal, else "".
    ''' </summary>
    Private Function AddUser(ByVal App As AppDriver, ByVal UserName As String, ByVal Password As String) As String
        App.SelectNode("System Users")
        ' The New User command is clicked with the System Users node already selected, so the
        ' dialog opens for that node.
        App.Click(Sub() App.Main.AddUser_Cxt.PerformClick())
        Dim Dialog As AppUserFrm = App.WaitForm(Of AppUserFrm)()
        App.Click(Sub()
                      Dialog.Username_Text.Text = UserName
                      Dialog.Password_Text.Text = Password
                      Dialog.OK_Cmd.PerformClick()
                  End Sub)
        ' Waits for either outcome: the dialog hiding, or more than two open forms, meaning
        ' something has opened over the main window and the dialog.
        AppDriver.WaitFor(Function() App.UI(Function() Not Dialog.Visible OrElse Application.OpenForms.Count > 2))
        ' A hidden dialog means the user was accepted, so the function waits for the name to reach
        ' the list and then returns the empty string.
        If App.UI(Function() Not Dialog.Visible) Then
            AppDriver.WaitFor(Function() UserNames(App).Contains(UserName))
            App.WaitIdle()
            Return ""
        End If
        ' Otherwise the refusal text is taken and the dialog is cancelled and awaited, so the next
        ' call can open a fresh dialog.
        Dim Refusal As String = App.TakeMessageBox()
        App.UI(Sub() Dialog.Cancel_Cmd.PerformClick())
        App.WaitClosed(Dialog)
        Return Refusal
    End Function

    Private Function UserNames(ByVal App As AppDriver) As List(Of String)
        ' Returns the item texts in display order, and callers compare the whole list element by
        ' element, so both order and count matter.
        Return App.UI(Function() App.Main.AppUser_List.Items.Cast(Of ListViewItem)().Select(Function(I) I.Text).ToList())
    End Function

    ''' <summary>
    ''' Opens AdminEditFrm on admin 2 of the selected area or device, from its Admin tab.
    ''' </summary>
    Private Function OpenAdmin2(ByVal App As AppDriver) As AdminEditFrm
        App.UI(Sub() App.Main.Main_Tab.SelectedTab = App.Main.Admin_Tab)
        ' Waits for exactly three admin rows before selecting; index 1 is the second row, admin 2,
        ' and the double-click opens its editor.
        AppDriver.WaitFor(Function() App.UI(Function() App.Main.Admin_List.Items.Count = 3))
        App.UI(Sub() App.Main.Admin_List.Items(1).Selected = True)
        App.DoubleClick(App.Main.Admin_List)
        Return App.WaitForm(Of AdminEditFrm)()
    End Function

    ''' <summary>
    ''' The admin names of Dev1's admin 1, NorthDev's admin 1 and the area North's admin 2, as the window shows them.
    ''' </summary>
    Private Function AccountNames(ByVal App As AppDriver) As String
        Dim Names As New List(Of String)
        ' Each entry pairs a tree node with a zero-based Admin_List row (0 for admin 1, 1 for
        ' admin 2); column 2 of that row holds the admin name, and three matching names join to
        ' "N,N,N".
        For Each Entry As Object() In {New Object() {"Dev1", 0}, New Object() {"NorthDev", 0}, New Object() {"North", 1}}
            App.SelectNode(CStr(Entry(0)))
            Names.Add(App.Cell(App.Main.Admin_List, CInt(Entry(1)), 2))
        Next
        ' Leaves the tree on System Users again, the node the rest of the test works from.
        App.SelectNode("System Users")
        Return String.Join(",", Names)
    End Function

    <Fact>
    Public Sub SystemUsersAreAddedRefusedAndRemoved()
        Using App As New AppDriver
            LoginAdmin(App)
            ' A device, an area's device and the area itself have an admin of the name that a system user gets.
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            App.AddArea("North")
            App.AddDevice(App.Main.AddDevArea_Main, "NorthDev", "127.1.1.2")
            App.SelectNode("North")
            ' North's admin 2 is given the same name as the system user added below, so removing
            ' that user can be checked against admins sharing its name.
            Dim Admin As AdminEditFrm = OpenAdmin2(App)
            App.UI(Sub()
                       Admin.LoginMethodCombo.Text = "Key+Com"
                       Admin.UserName_Text.Text = StandInDevice.AdminName
                       Admin.btnSave.PerformClick()
                   End Sub)
            App.WaitClosed(Admin)
            ' Column 7 of admin 2's row must read Pending before the save, so Save_Main does not
            ' run ahead of the admin edit.
            AppDriver.WaitFor(Function() App.Cell(App.Main.Admin_List, 1, 7) = "Pending")
            ' Saving here is what lets the three admin names survive the restart later in the
            ' test.
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            Assert.Equal("", AddUser(App, "alice", "alicepw"))
            Assert.Equal("", AddUser(App, StandInDevice.AdminName, "bobpw1"))
            ' Admin comes first, then the users in the order they were added.
            Assert.Equal({"Admin", "alice", StandInDevice.AdminName}, UserNames(App))
            ' The refusals come from one check each: a blank name, a blank password, then a
            ' duplicate.
            Assert.Equal("Please enter a user name.", AddUser(App, "", "pw"))
            Assert.Equal("Please enter a password.", AddUser(App, "carol", ""))
            ' ALICE is refused although alice was entered in lower case, so the duplicate check
            ' ignores case, and the message quotes the name as typed.
            Assert.Equal("The user 'ALICE' already exists.", AddUser(App, "ALICE", "pw"))
            ' The logged-in user cannot be removed; another can, and the device and area admins of its name stay.
            App.UI(Sub() App.Main.AppUser_List.Items(0).Selected = True)
            App.Click(Sub() App.Main.RemUser_Cxt.PerformClick())
            ' The confirmation box comes first; the logged-in refusal only appears after it has
            ' been taken.
            Assert.Equal("Are you sure you want to remove this User?", App.TakeMessageBox())
            Assert.Equal("Cannot remove logged-in user.", App.TakeMessageBox())
            App.UI(Sub()
                       ' Clearing the selection first leaves only item 2 selected, the user
                       ' carrying the admin name according to the order asserted above.
                       App.Main.AppUser_List.SelectedItems.Clear()
                       App.Main.AppUser_List.Items(2).Selected = True
                   End Sub)
            App.Click(Sub() App.Main.RemUser_Cxt.PerformClick())
            ' The confirmation box is answered without checking its text.
            App.TakeMessageBox()
            ' Waits for the count to drop and then for idle, so the exact comparison below does
            ' not see a half-updated list.
            AppDriver.WaitFor(Function() UserNames(App).Count = 2)
            App.WaitIdle()
            Assert.Equal({"Admin", "alice"}, UserNames(App))
            ' Three copies of the admin name joined by commas, matching the three entries
            ' AccountNames reads.
            Dim Kept As String = String.Join(",", Enumerable.Repeat(StandInDevice.AdminName, 3))
            Assert.Equal(Kept, AccountNames(App))
            App.ExitProgram()
            ' The restart makes the app load everything from the database, so the checks that
            ' follow test what was stored, not what stayed in memory.
            App.Start()
            ' The new user logs in, and the admins are still there.
            App.Login("alice", "alicepw")
            AppDriver.WaitFor(Function() App.TreeTexts().Contains("System Users"))
            ' CurrentUser shows that the login matched the new user's stored password.
            Assert.Equal("alice", App.UI(Function() MainMod.CfgMgr.CurrentUser.UserName))
            Assert.Equal(Kept, AccountNames(App))
        End Using
    End Sub

    <Fact>
    Public Sub SystemUserIsRenamedAndRePasswordedAndLoggedInUserKeepsLogin()
        Using App As New AppDriver
            LoginAdmin(App)
            ' The result is not checked here; alice is expected to be accepted, and the loop below
            ' fails at First if she is missing.
            AddUser(App, "alice", "alicepw")
            ' Each entry is old name, new name and new password; the second entry renames Admin,
            ' the user logged in now.
            For Each Entry As String() In {New String() {"alice", "alicia", "newpw1"}, New String() {"Admin", "Boss", "bosspw"}}
                App.UI(Sub()
                           App.Main.AppUser_List.SelectedItems.Clear()
                           ' First throws when no item carries the old name, so an earlier failed
                           ' rename stops the test here.
                           App.Main.AppUser_List.Items.Cast(Of ListViewItem)().First(Function(I) I.Text = Entry(0)).Selected = True
                       End Sub)
                App.Click(Sub() App.Main.EditUser_Cxt.PerformClick())
                Dim Dialog As AppUserFrm = App.WaitForm(Of AppUserFrm)()
                App.UI(Sub()
                           Dialog.Username_Text.Text = Entry(1)
                           Dialog.Password_Text.Text = Entry(2)
                           Dialog.OK_Cmd.PerformClick()
                       End Sub)
                App.WaitClosed(Dialog)
                AppDriver.WaitFor(Function() UserNames(App).Contains(Entry(1)))
            Next
            ' Boss holds the first place Admin held, followed by alicia.
            Assert.Equal({"Boss", "alicia"}, UserNames(App))
            ' Renaming the logged-in user also changes the session's current user, with no new
            ' login needed.
            Assert.Equal("Boss", App.UI(Function() MainMod.CfgMgr.CurrentUser.UserName))
            App.UI(Sub() App.Main.Logout_Main.PerformClick())
            ' Logging in as alicia with the new password proves that the rename and the password
            ' change were both stored.
            App.Login("alicia", "newpw1")
            AppDriver.WaitFor(Function() App.TreeTexts().Contains("System Users"))
        End Using
    End Sub

    <Fact>
    Public Sub AreaIsAddedRenamedAndRemovedWithItsDevices()
        Using App As New AppDriver
            LoginAdmin(App)
            App.AddArea("North")
            App.AddArea("South")
            App.AddDevice(App.Main.AddDevArea_Main, "SouthDev", "127.1.1.1")
            ' A blank name is refused.
            App.SelectNode("North")
            App.Click(Sub() App.Main.EditArea_Cxt.PerformClick())
            Dim Dialog As AreaFrm = App.WaitForm(Of AreaFrm)()
            App.Click(Sub()
                          ' A name made of one space counts as blank, so whitespace alone is
                          ' refused.
                          Dialog.AreaName_Text.Text = " "
                          Dialog.AreaAdd_Cmd.PerformClick()
                      End Sub)
            Assert.Equal("Please enter a name.", App.TakeMessageBox())
            ' The dialog stays open after the refusal, so the valid name is entered in the same
            ' dialog.
            App.UI(Sub()
                       Dialog.AreaName_Text.Text = "North Hall"
                       Dialog.AreaAdd_Cmd.PerformClick()
                   End Sub)
            App.WaitClosed(Dialog)
            ' South is removed along with its device SouthDev.
            App.ContextClick("South", App.Main.RemArea_Cxt)
            App.TakeMessageBox()
            AppDriver.WaitFor(Function() App.FindNode("South") Is Nothing)
            App.WaitIdle()
            App.ExitProgram()
            App.Start()
            ' After the restart and before any login the tree holds only these two nodes; System
            ' Users appears once an admin logs in.
            Assert.Equal({"Standalone Devices", "North Hall"}, App.TreeTexts())
            ' Renamed but never saved nor downloaded: no times after a restart.
            LoginAdmin(App)
            App.SelectNode("North Hall")
            ' Both labels are empty, so the joined text is just the slash.
            Assert.Equal("/", App.UI(Function() App.Main.SaveTime_Label.Text & "/" & App.Main.DownloadTime_Label.Text))
            ' Only North Hall's master settings stay: 3 admins, 90 users, 30 login modes, 1 batch.
            Assert.Equal(124L, CLng(AppDriver.DbScalar("SELECT (SELECT COUNT(*) FROM Device) + (SELECT COUNT(*) FROM [User] WHERE Area_ID IS NOT NULL) + (SELECT COUNT(*) FROM LoginMode) + (SELECT COUNT(*) FROM BatchSetting)")))
        End Using
    End Sub

    <Fact>
    Public Sub DeviceFieldChecksRefuseBadInput()
        Using App As New AppDriver
            LoginAdmin(App)
            ' Opens an empty device dialog from the main menu rather than from a tree node.
            App.Click(Sub() App.Main.AddDev_Main.PerformClick())
            Dim Dialog As DeviceFrm = App.WaitForm(Of DeviceFrm)()
            ' First page: name, IP address, port. A 0 between the first and last numbers passes on to the port check.
            For Each Entry As String() In {
                    New String() {"", "127.1.1.1", "34260", "Please enter a name."},
                    New String() {"D", "1.2.3", "34260", "IP address must be in this format: xxx.xxx.xxx.xxx"},
                    New String() {"D", "300.1.1.1", "34260", "IP address numbers must be less then 256"},
                    New String() {"D", "127.1.1.0", "34260", "IP address numbers must be greater than 1."},
                    New String() {"D", "127.0.1.1", "", "Please enter a port."},
                    New String() {"D", "127.0.1.1", "port", "Port must be numeric."}}
                ' Each case fills all three fields and breaks one check, so the message shows
                ' which check fires: name, address format, range below 256, the last number, then
                ' the port.
                App.Click(Sub()
                              Dialog.DevName_Text.Text = Entry(0)
                              Dialog.DevIP_Text.Text = Entry(1)
                              Dialog.DevPort_Text.Text = Entry(2)
                              Dialog.DevAdd_Cmd.PerformClick()
                          End Sub)
                ' Each refusal leaves the dialog on its first page, so the next case refills the
                ' same fields.
                Assert.Equal(Entry(3), App.TakeMessageBox())
            Next
            ' A valid port moves the dialog on to its second page.
            App.UI(Sub()
                       Dialog.DevPort_Text.Text = "34260"
                       Dialog.DevAdd_Cmd.PerformClick()
                   End Sub)
            ' Second page: admin 1 (its login method list offers Key+Com alone).
            For Each Entry As String() In {
                    New String() {"Key+Com", "", "secret1", "Please enter a user name."},
                    New String() {"Key+Com", "admin1", "short", "Password must be at least 6 characters long."}}
                ' Same pattern on the second page: each case breaks one admin 1 check, the blank
                ' name or the password under six characters.
                App.Click(Sub()
                              Dialog.LoginMethodCombo.Text = Entry(0)
                              Dialog.UserName.Text = Entry(1)
                              Dialog.Password.Text = Entry(2)
                              Dialog.DevAdd_Cmd.PerformClick()
                          End Sub)
                Assert.Equal(Entry(3), App.TakeMessageBox())
            Next
            ' Closes without adding a device, and the test awaits the close so the dialog ends
            ' cleanly.
            App.UI(Sub() Dialog.DevClose_Cmd.PerformClick())
            App.WaitClosed(Dialog)
        End Using
    End Sub

    <Fact>
    Public Sub DeviceIsEditedKeptAndRemoved()
        Using App As New AppDriver
            LoginAdmin(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            App.AddDevice(App.Main.AddDev_Main, "Dev2", "127.1.1.2")
            App.AddDevice(App.Main.AddDev_Main, "Dev3", "127.1.1.4")
            App.AddArea("Plant")
            App.AddDevice(App.Main.AddDevArea_Main, "DevA", "127.1.1.5")
            ' Plant is selected again so DevB is also added under Plant.
            App.SelectNode("Plant")
            App.AddDevice(App.Main.AddDevArea_Main, "DevB", "127.1.1.6")
            App.SelectNode("Dev1")
            ' Double-clicking the tree with Dev1 selected opens its dialog in edit mode.
            App.DoubleClick(App.Main.Main_Tree)
            Dim Dialog As DeviceFrm = App.WaitForm(Of DeviceFrm)()
            ' The dialog loads the stored address before anything is changed.
            Assert.Equal("127.1.1.1", App.UI(Function() Dialog.DevIP_Text.Text))
            App.UI(Sub()
                       Dialog.DevName_Text.Text = "Dev1b"
                       Dialog.DevIP_Text.Text = "127.1.1.3"
                       Dialog.DevPort_Text.Text = "34261"
                       ' The first click leaves page one, the admin name is changed on page two,
                       ' and the next two clicks carry the dialog through to its close, which
                       ' WaitClosed awaits.
                       Dialog.DevAdd_Cmd.PerformClick()
                       Dialog.UserName.Text = "admin9"
                       Dialog.DevAdd_Cmd.PerformClick()
                       Dialog.DevAdd_Cmd.PerformClick()
                   End Sub)
            App.WaitClosed(Dialog)
            ' A standalone device and an area's device from their context menu, then with Edit > Remove:
            ' each leaves the running tree at once, with no other box.
            Dim Names As String() = {"Dev2", "DevA", "Dev3", "DevB"}
            For Index As Integer = 0 To 3
                Dim Name As String = Names(Index)
                If Index < 2 Then
                    App.ContextClick(Name, App.Main.RemDev_Cxt)
                Else
                    App.SelectNode(Name)
                    App.Click(Sub() App.Main.Rem_Main.PerformClick())
                End If
                ' Only this confirmation appears; no other box needs taking before the node
                ' vanishes.
                Assert.Equal("Are you sure you want to remove this Device?", App.TakeMessageBox())
                AppDriver.WaitFor(Function() App.FindNode(Name) Is Nothing)
                App.WaitIdle()
            Next
            ' Builds text such as "Root(a,b);Other()": each top-level node's text followed by its
            ' children's texts; deeper levels are left out.
            Dim Tree As Func(Of String) = Function() App.UI(Function() String.Join(";", App.Main.Main_Tree.Nodes.Cast(Of TreeNode)().Select(
                Function(N) N.Text & "(" & String.Join(",", N.Nodes.Cast(Of TreeNode)().Select(Function(C) C.Text)) & ")")))
            ' Plant() with nothing inside means DevA and DevB are gone, and Dev1b shows the
            ' rename.
            Assert.Equal("System Users();Standalone Devices(Dev1b);Plant()", Tree())
            App.ExitProgram()
            App.Start()
            LoginAdmin(App)
            Assert.Equal("System Users();Standalone Devices(Dev1b);Plant()", Tree())
            ' group_concat returns one name, so the Device table holds only Dev1b.
            Assert.Equal("Dev1b", CStr(AppDriver.DbScalar("SELECT group_concat(Device_Name) FROM Device")))
            App.SelectNode("Dev1b")
            ' Row 0, column 2 is admin 1's name, the one changed in the edit dialog.
            Assert.Equal("admin9", App.Cell(App.Main.Admin_List, 0, 2))
            ' Its admin's edit was a real save, whose time stays.
            Assert.InRange(Date.Parse(App.UI(Function() App.Main.SaveTime_Label.Text)), Date.Now.AddMinutes(-5), Date.Now)
            ' Devices is enumerated as DictionaryEntry pairs, and Single throws unless exactly one
            ' device is loaded.
            Dim Device As Device = App.UI(Function() MainMod.CfgMgr.Devices.Cast(Of DictionaryEntry)().Select(Function(E) CType(E.Value, Device)).Single())
            Assert.Equal("127.1.1.3", Device.IPAddress)
            ' The port is compared as a Long, 34261L, to match the type of Device.Port.
            Assert.Equal(34261L, Device.Port)
        End Using
    End Sub

    <Fact>
    Public Sub AdminAndLoginModeEditsAreCheckedMarkedAndSaved()
        Using App As New AppDriver
            LoginAdmin(App)
            App.AddDevice(App.Main.AddDev_Main, "Dev1", "127.1.1.1")
            Dim Admin As AdminEditFrm = OpenAdmin2(App)
            ' Admin 2 with a blank user name is refused before anything is saved.
            App.Click(Sub()
                          Admin.LoginMethodCombo.Text = "Key+Com"
                          Admin.UserName_Text.Text = ""
                          Admin.btnSave.PerformClick()
                      End Sub)
            Assert.Equal("Please enter a User Name.", App.TakeMessageBox())
            App.UI(Sub()
                       Admin.UserName_Text.Text = "admin2"
                       Admin.btnSave.PerformClick()
                   End Sub)
            App.WaitClosed(Admin)
            ' A pending admin edit shows Pending in column 7 and turns the row yellow.
            AppDriver.WaitFor(Function() App.Cell(App.Main.Admin_List, 1, 7) = "Pending")
            Assert.Equal(Drawing.Color.Yellow, App.UI(Function() App.Main.Admin_List.Items(1).BackColor))
            App.UI(Sub() App.Main.Main_Tab.SelectedTab = App.Main.Login_Tab)
            ' The Login tab lists 30 login modes for the device.
            AppDriver.WaitFor(Function() App.UI(Function() App.Main.Login_List.Items.Count = 30))
            App.UI(Sub() App.Main.Login_List.Items(0).Selected = True)
            App.DoubleClick(App.Main.Login_List)
            Dim Mode As LoginModeEditFrm = App.WaitForm(Of LoginModeEditFrm)()
            App.UI(Sub()
                       Mode.StartCombo.Text = "Lock"
                       Mode.btnSave.PerformClick()
                   End Sub)
            App.WaitClosed(Mode)
            ' Column 2 of row 0 shows the start action just chosen.
            AppDriver.WaitFor(Function() App.Cell(App.Main.Login_List, 0, 2) = "Lock")
            ' Saving is what carries both edits across the restart.
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            App.ExitProgram()
            App.Start()
            LoginAdmin(App)
            App.SelectNode("Dev1")
            Assert.Equal("admin2", App.Cell(App.Main.Admin_List, 1, 2))
            Assert.Equal("Lock", App.Cell(App.Main.Login_List, 0, 2))
        End Using
    End Sub

    <Fact>
    Public Sub AreaDeviceSettingsAreReadOnlyAndSaveMarksDifferences()
        Using App As New AppDriver
            LoginAdmin(App)
            App.AddArea("Area1")
            App.AddDevice(App.Main.AddDevArea_Main, "AreaDev1", "127.1.1.1")
            App.SelectNode("Area1")
            ' Setting the area's auto logout marks it Pending at once.
            App.UI(Sub() App.Main.cb_AutoLogout.SelectedIndex = App.Main.cb_AutoLogout.FindStringExact("10min"))
            Assert.Equal("Pending", App.UI(Function() App.Main.txt_Pending.Text))
            App.UI(Sub() App.Main.Save_Main.PerformClick())
            ' After the save the area's device turns red, marking that it now differs from the
            ' area.
            Assert.Equal(Drawing.Color.Red, App.UI(Function() App.FindNode("AreaDev1").ForeColor))
            App.SelectNode("AreaDev1")
            App.UI(Sub() App.Main.Main_Tab.SelectedTab = App.Main.User_Tab)
            AppDriver.WaitFor(Function() App.UI(Function() App.Main.User_List.Items.Count = 90))
            App.UI(Sub() App.Main.User_List.Items(0).Selected = True)
            App.DoubleClick(App.Main.User_List)
            ' Opening a user on an area device is refused, so its settings can only be changed
            ' through the area.
            Assert.StartsWith("This Device is part of an Area and cannot be edited.", App.TakeMessageBox())
            App.ExitProgram()
            App.Start()
            App.Login("Admin", "")
            App.SelectNode("Area1")
            Assert.Equal("10min", App.UI(Function() App.Main.cb_AutoLogout.Text))
            ' The red mark is kept across the restart, so it comes from stored data.
            Assert.Equal(Drawing.Color.Red, App.UI(Function() App.FindNode("AreaDev1").ForeColor))
        End Using
    End Sub

End Class
