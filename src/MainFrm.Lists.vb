Option Explicit On

Imports System.Data.OleDb

Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds an application user. It asks for a name and password in AppUserFrm, inserts a [User]
    ''' row, and, if that works, adds the user to AppUser_List. The row is written without Device_ID
    ''' or Area_ID, which puts it in the same set of rows that GetUsers, EditUser and RemoveUser
    ''' filter on.
    ''' </summary>
    Private Sub AddUser()
        Dim InsertCmd As String
        Dim ListItem As ListViewItem
        Dim RtnVal As Integer
        Dim MyPassword As String
        Dim UserForm As AppUserFrm

        Try
            ' The new command goes into the form-level OledbCmd field, which the other methods
            ' here also overwrite. It is given to AppUserFrm as well, so the dialog can run its
            ' own queries on it before this method reuses it for the insert.
            OledbCmd = Core_CfgMan.CreateCmd()
            UserForm = New AppUserFrm(OledbCmd) 'we need to get the username and password made
            UserForm.ShowDialog(Me)

            If UserForm.DialogResult = DialogResult.OK Then
                ' The password is kept as Base64 of its UTF-8 bytes rather than as typed, so "abc"
                ' (bytes 61 62 63) is stored as "YWJj". GetUsers reads this same form back into
                ' the list item Tag.
                MyPassword = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(UserForm.Password))
                ' OleDb binds "?" placeholders by position, not by the names given to
                ' AddWithValue. The parameters must therefore be added in the same order as the
                ' placeholders appear.
                InsertCmd = "INSERT INTO [User] (UserName, [Password]) VALUES (?, ?)"

                'Since this is an insert command we are expecting a return value. 
                OledbCmd.CommandText = InsertCmd
                OledbCmd.Parameters.Clear()
                ' A Nothing username is sent as an empty string, so the parameter always carries a
                ' value.
                OledbCmd.Parameters.AddWithValue("@UserName", If(UserForm.Username, ""))
                OledbCmd.Parameters.AddWithValue("@Password", MyPassword)
                ' ExecuteNonQuery returns the number of affected rows. The list is updated for any
                ' result other than -1.
                RtnVal = OledbCmd.ExecuteNonQuery
                If RtnVal <> -1 Then
                    ListItem = New ListViewItem
                    ListItem.Text = UserForm.Username
                    ' The Tag keeps the encoded password. EditUser hands it back to AppUserFrm
                    ' when the user is edited.
                    ListItem.Tag = MyPassword
                    ListItem.ImageIndex = UserImageIndex_Const
                    AppUser_List.Items.Add(ListItem)
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' The dialog is disposed whether the insert succeeded, was cancelled or threw. The
            ' exception is only shown in a message box.
            If UserForm IsNot Nothing Then
                UserForm.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Renames a user or changes their password, or both. The change applies to the
    ''' application-level [User] row that matches the selected list item, and afterwards the list
    ''' item and, if needed, the logged-in user are updated.
    ''' </summary>
    Private Sub EditUser()
        Dim InsertCmd As String
        Dim RtnVal As Integer
        Dim MyPassword As String
        Dim UserForm As AppUserFrm

        Try
            If AppUser_List.SelectedItems.Count > 0 Then
                OledbCmd = Core_CfgMan.CreateCmd()
                ' The form receives the current name and the stored encoded password from the
                ' selected item. This way it can show or check the existing credentials.
                UserForm = New AppUserFrm(OledbCmd, AppUser_List.SelectedItems(0).Text, CType(AppUser_List.SelectedItems(0).Tag, String)) 'we need to get the password for this user
                UserForm.ShowDialog(Me)

                If UserForm.DialogResult = DialogResult.OK Then
                    MyPassword = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(UserForm.Password))
                    ' The WHERE clause matches the old name only among rows whose Device_ID and
                    ' Area_ID are both NULL. Device- or area-level users with the same name are
                    ' left untouched.
                    InsertCmd = "UPDATE [User] SET UserName = ?, [Password] = ?" _
                                & " WHERE UserName = ? AND Device_ID IS NULL AND Area_ID IS NULL"

                    OledbCmd.CommandText = InsertCmd
                    OledbCmd.Parameters.Clear()
                    OledbCmd.Parameters.AddWithValue("@UserName", If(UserForm.Username, ""))
                    OledbCmd.Parameters.AddWithValue("@Password", MyPassword)
                    ' This third parameter fills the WHERE placeholder. It has to be added after
                    ' the two SET values because binding is positional.
                    OledbCmd.Parameters.AddWithValue("@OldUserName", AppUser_List.SelectedItems(0).Text)
                    RtnVal = OledbCmd.ExecuteNonQuery
                    If RtnVal <> -1 Then
                        ' If the renamed user is the one logged in, CfgMgr logs in again with the
                        ' new name and the plain (not Base64) password. This keeps CurrentUser
                        ' matching the database.
                        If AppUser_List.SelectedItems(0).Text = CfgMgr.CurrentUser.UserName Then
                            'Just logged in User gets a new name. 
                            'Update our current user
                            CfgMgr.LoginUser(UserForm.Username, UserForm.Password)
                        End If

                        ' The selected item is updated in place, so the list matches the new row
                        ' without reloading from the database.
                        AppUser_List.SelectedItems(0).Text = UserForm.Username
                        AppUser_List.SelectedItems(0).Tag = MyPassword
                    End If

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If UserForm IsNot Nothing Then
                UserForm.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected application user after a Yes/No confirmation. It refuses to delete the
    ''' user who is logged in. Unlike the add and edit paths, any database exception here is not
    ''' caught locally.
    ''' </summary>
    Private Sub RemoveUser()
        Dim RtnVal As MsgBoxResult
        Dim UpdateCmd As String
        Dim RtnCount As Integer
        Dim UserName As String

        If AppUser_List.SelectedItems.Count > 0 Then

            RtnVal = MsgBox("Are you sure you want to remove this User?", MsgBoxStyle.YesNo)
            If RtnVal = MsgBoxResult.Yes Then
                UserName = AppUser_List.SelectedItems(0).Text
                ' Both names are upper-cased before comparing, so "admin" and "ADMIN" count as the
                ' same logged-in user.
                If Not UserName.ToUpper = CfgMgr.CurrentUser.UserName.ToUpper Then
                    'Dont Delete the admin user our current user
                    UpdateCmd = "DELETE FROM [User] WHERE UserName = ? AND Device_ID IS NULL AND Area_ID IS NULL"

                    ' A fresh command is created for the delete and replaces whatever OledbCmd
                    ' held before.
                    OledbCmd = Core_CfgMan.CreateCmd()
                    OledbCmd.CommandText = UpdateCmd
                    OledbCmd.Parameters.Clear()
                    OledbCmd.Parameters.AddWithValue("@UserName", UserName)
                    RtnCount = OledbCmd.ExecuteNonQuery

                    ' The list row is removed unless ExecuteNonQuery returned -1. This includes
                    ' the case where it returned 0 rows.
                    If RtnCount <> -1 Then
                        AppUser_List.Items.Remove(AppUser_List.SelectedItems(0))

                    End If
                Else
                    MsgBox("Cannot remove logged-in user.")
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reloads AppUser_List from the [User] rows that have no device or area. Each item shows the
    ''' user name, and its Tag holds the stored encoded password.
    ''' </summary>
    Private Sub GetUsers()
        Try

            ' The list is cleared first. If the query then fails, the list is left empty and the
            ' error is shown.
            AppUser_List.Items.Clear()
            Dim ListItem As ListViewItem
            Dim SQLCmd As String = "SELECT UserName, [Password] FROM [User] WHERE Device_ID IS NULL AND Area_ID IS NULL"
            OledbCmd = Core_CfgMan.CreateCmd()
            OledbCmd.CommandText = SQLCmd
            Dim UserReader As OleDb.OleDbDataReader = OledbCmd.ExecuteReader

            If UserReader.HasRows = True Then
                Do While UserReader.Read
                    ' Rows with a NULL UserName are skipped, so every list item has a name.
                    If Not IsDBNull(UserReader.Item(0)) Then
                        ListItem = New ListViewItem
                        ListItem.Text = CType(UserReader.Item(0), String)
                        ' A NULL password becomes an empty-string Tag. EditUser can then cast the
                        ' Tag to String without getting Nothing.
                        If Not IsDBNull(UserReader.Item(1)) Then
                            ListItem.Tag = UserReader.Item(1)
                        Else
                            ListItem.Tag = ""
                        End If
                        ListItem.ImageIndex = UserImageIndex_Const
                        AppUser_List.Items.Add(ListItem)
                    End If
                Loop

            End If

            ' The reader is closed only on the normal path. If an exception is thrown during the
            ' read loop, execution jumps to the message box.
            UserReader.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes every item in Node_Menu invisible. ShowNodeMenu only turns items on, so this has to
    ''' run first, or items from a previous selection stay visible.
    ''' </summary>
    Private Sub HideMenus()
        Dim CurrentMenuItem As MenuItem
        For Each CurrentMenuItem In Node_Menu.MenuItems()
            CurrentMenuItem.Visible = False
        Next

    End Sub

    ''' <summary>
    ''' Turns on only the context-menu items that fit the node type from GetNodeType. An area and
    ''' the Devices root both offer Add Device; devices offer Edit and Remove; the Users node offers
    ''' Add User.
    ''' </summary>
    Private Sub ShowNodeMenu()
        'Show the available menu item based on the type of node selected. 
        Select Case GetNodeType()
            Case NodeTypeEnum.NTe_Area
                AddDev_Cxt.Visible = True
                EditArea_Cxt.Visible = True
                RemArea_Cxt.Visible = True
            Case NodeTypeEnum.NTe_Users
                AddUser_Cxt.Visible = True

            Case NodeTypeEnum.NTe_StandaloneDevice, NodeTypeEnum.NTe_AreaDevice
                EditDev_Cxt.Visible = True
                RemDev_Cxt.Visible = True
            Case NodeTypeEnum.NTe_Devices
                AddDev_Cxt.Visible = True
        End Select

    End Sub
    
    ''' <summary>
    ''' Classifies a tree node from its Tag. The tag text up to and including the first underscore
    ''' is compared with the area and device prefixes. Tags with no matching prefix are told apart
    ''' by comparing the whole tag with DevicesTag_Const. With no argument, the selected node is
    ''' used.
    ''' </summary>
    Private Function GetNodeType(Optional ByVal Node As TreeNode = Nothing) As NodeTypeEnum
        Dim Idx As Integer
        Dim ItemTag As String
        Dim NodeType As NodeTypeEnum

        ' With no node and nothing selected, the method returns NodeType's default enum value.
        If Node Is Nothing Then Node = SelectedNode
        If Node IsNot Nothing Then
            If Node.Tag IsNot Nothing Then
                ItemTag = CType(Node.Tag, String)
                ' For a tag such as "abc_7", IndexOf gives 3 and Idx gives 4, so the prefix is
                ' "abc_". A tag without an underscore gives Idx 0 and an empty prefix, which goes
                ' to Case Else.
                Idx = ItemTag.IndexOf("_") + 1
                ItemTag = ItemTag.Substring(0, Idx)
                Select Case ItemTag
                    Case Area_KeyPrefix
                        NodeType = NodeTypeEnum.NTe_Area
                    Case Device_KeyPrefix
                        ' A device directly under the Devices root node is standalone. Under any
                        ' other parent, taken to be an area, it is an area device.
                        If Node.Parent.Tag = DevicesTag_Const Then
                            NodeType = NodeTypeEnum.NTe_StandaloneDevice
                        Else
                            NodeType = NodeTypeEnum.NTe_AreaDevice
                        End If
                    Case Else 'User
                        ' Every tag that is neither an area nor a device key counts as the Users
                        ' node, unless it is exactly the Devices root tag.
                        If Node.Tag = DevicesTag_Const Then
                            NodeType = NodeTypeEnum.NTe_Devices
                        Else
                            NodeType = NodeTypeEnum.NTe_Users
                        End If
                End Select

            End If
        End If

        ' Rather than throwing, the method returns the default value when the node has no Tag.
        Return NodeType
    End Function

    ''' <summary>
    ''' Finds the first node whose Tag equals the given text. It searches the top-level nodes and
    ''' their direct children only, depth-first by top-level node, and returns Nothing when there is
    ''' no match.
    ''' </summary>
    Private Function FetchNode(ByVal Tag As String) As TreeNode
        Dim RtnNode As TreeNode
        For Each UpperNode As TreeNode In Main_Tree.Nodes
            If UpperNode.Tag = Tag Then
                RtnNode = UpperNode
                Exit For
            Else
                For Each LowerNode As TreeNode In UpperNode.Nodes
                    If LowerNode.Tag = Tag Then
                        RtnNode = LowerNode
                        Exit For
                    End If
                Next
                ' The inner Exit For leaves only the child loop. This check stops the outer loop
                ' once a child has matched.
                If RtnNode IsNot Nothing Then Exit For
            End If
        Next
        Return RtnNode
    End Function

    ''' <summary>
    ''' Loads the batch settings into the six batch combo boxes and the pending text box. With no
    ''' argument, the settings come from the selected node. When uploaded data is passed in, that
    ''' data is shown instead.
    ''' </summary>
    Private Sub FillBatchInfo(Optional ByVal UploadData As BatchSettings = Nothing)
        Dim MyDevice As Device
        Dim MyDevices As Devices
        Dim MyBatchRecord As BatchSettings
        Dim MyArea As Area
        Dim MyAreas As Areas
        Dim MyNode As TreeNode

        Try

            If SelectedNode IsNot Nothing Then
                ' Without uploaded data, the settings are found from the tree. An area node stands
                ' for its master device; otherwise the selected node is a device, looked up either
                ' in the standalone list or in its parent area.
                If UploadData Is Nothing Then
                    If GetNodeType() = NodeTypeEnum.NTe_Area Then
                        'this is for the Master Device if it is selected
                        MyAreas = CfgMgr.Areas
                        If MyAreas IsNot Nothing Then
                            MyArea = MyAreas.Item(CType(SelectedNode.Tag, String))
                            If MyArea IsNot Nothing Then
                                ' If the area is not found, MyBatchRecord stays Nothing and the
                                ' controls keep their previous values. The login and sign groups
                                ' are still enabled.
                                MyBatchRecord = MyArea.MasterDevice.BatchSettings
                            End If

                        End If


                        Login_Group.Enabled = True
                        Sign_Group.Enabled = True

                    Else
                        ' Standalone devices keep the Login and Sign groups enabled. Devices
                        ' inside an area have them disabled.
                        If SelectedNode.Parent.Tag = DevicesTag_Const Then
                            MyDevices = CfgMgr.Devices
                            Login_Group.Enabled = True
                            Sign_Group.Enabled = True
                        Else
                            MyNode = SelectedNode.Parent
                            MyArea = CfgMgr.Areas.Item(CType(MyNode.Tag, String))
                            MyDevices = MyArea.Devices
                            Login_Group.Enabled = False
                            Sign_Group.Enabled = False
                        End If

                        If MyDevices IsNot Nothing Then
                            MyDevice = MyDevices.Item(CType(SelectedNode.Tag, String))
                            If MyDevice IsNot Nothing Then
                                MyBatchRecord = MyDevice.BatchSettings
                            End If
                        End If
                    End If

                Else
                    MyBatchRecord = UploadData
                End If

                If MyBatchRecord IsNot Nothing Then
                    ' The handlers are detached while the text is set in code, so
                    ' BatchInfo_Changed does not fire for values that were only loaded. In Visual
                    ' Basic, RemoveHandler on a handler that is not attached does nothing.
                    RemoveHandler cb_UseUserID.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    RemoveHandler cb_AutoLogout.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    RemoveHandler cb_DisplayChange.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    RemoveHandler cb_signRecord.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    RemoveHandler cb_BatchStop.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    RemoveHandler cb_SignRecordUser.SelectedIndexChanged, AddressOf BatchInfo_Changed

                    cb_UseUserID.Text = CfgMan.UseNotEnumToText(MyBatchRecord.UserIDUse)
                    cb_AutoLogout.Text = CfgMan.AutoLogoutEnumToText(MyBatchRecord.AutoLogout)
                    cb_DisplayChange.Text = CfgMan.OnOffEnumToText(MyBatchRecord.ScreenChangeOnLogout)
                    cb_signRecord.Text = CfgMan.UseNotEnumToText(MyBatchRecord.EsignUse)
                    cb_BatchStop.Text = CfgMan.OnOffEnumToText(MyBatchRecord.EsignOnStop)
                    cb_SignRecordUser.Text = CfgMan.UseNotEnumToText(MyBatchRecord.EsignUserIDUse)

                    ' The handlers are attached again exactly once each. The earlier removal
                    ' prevents a second subscription when this method runs repeatedly.
                    AddHandler cb_UseUserID.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    AddHandler cb_AutoLogout.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    AddHandler cb_DisplayChange.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    AddHandler cb_signRecord.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    AddHandler cb_BatchStop.SelectedIndexChanged, AddressOf BatchInfo_Changed
                    AddHandler cb_SignRecordUser.SelectedIndexChanged, AddressOf BatchInfo_Changed

                    ' Visibility is refreshed from the newly loaded combo values. Since handlers
                    ' were off, it has to be called directly here.
                    FormatBatch()

                    If MyBatchRecord.PendingDownload = True Then
                        txt_Pending.Text = DownloadPendingText_Const
                    Else
                        txt_Pending.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' Uploaded data is disposed once its values have been copied to the controls, even
            ' after an error. The caller must not use it after this call.
            If Not UploadData Is Nothing Then
                UploadData.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the e-sign detail fields. If e-sign record is Use, Batch Stop is shown.
    ''' Signing user is shown only when User ID is also Use. If e-sign record is anything else, both
    ''' are hidden and their labels disabled.
    ''' </summary>
    Private Sub FormatBatch()
        'formats the fields if USE is selected 
        If CfgMan.TextToUseNotEnum(cb_signRecord.Text) = CfgMan.UseNotEnum.UNe_Use Then
            If CfgMan.TextToUseNotEnum(cb_UseUserID.Text) = CfgMan.UseNotEnum.UNe_Use Then
                lb_BatchStop.Enabled = True
                cb_BatchStop.Visible = True
                lb_SignRecordUser.Enabled = True
                cb_SignRecordUser.Visible = True
            Else
                lb_BatchStop.Enabled = True
                cb_BatchStop.Visible = True
                lb_SignRecordUser.Enabled = False
                cb_SignRecordUser.Visible = False
            End If
        Else
            lb_BatchStop.Enabled = False
            cb_BatchStop.Visible = False
            lb_SignRecordUser.Enabled = False
            cb_SignRecordUser.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fills Admin_List with one row per admin record. The columns are registration number, login
    ''' method, name, user ID, password, reset flag, expiry and pending status. Records come from
    ''' the selected area's master device, a selected device, or an uploaded array.
    ''' </summary>
    Private Sub FillAdminList(Optional ByVal UploadData() As CfgMan.AdminData = Nothing)
        Dim ListItem As ListViewItem
        Dim MyAdmin As CfgMan.AdminData
        Dim MyList() As CfgMan.AdminData
        Dim MyNode As TreeNode
        Dim MyDevice As Device
        Dim MyDevices As Devices
        Dim CurrentPassword As String
        Dim MyArea As Area
        Dim MyAreas As Areas

        If SelectedNode IsNot Nothing Then
            If UploadData Is Nothing Then
                If GetNodeType() = NodeTypeEnum.NTe_Area Then
                    'this is for the Master Device if it is selected
                    MyAreas = CfgMgr.Areas
                    If MyAreas IsNot Nothing Then
                        MyArea = MyAreas.Item(CType(SelectedNode.Tag, String))
                        If MyArea IsNot Nothing Then
                            MyList = MyArea.MasterDevice.AdminSettings.AdminInfo
                        End If
                    End If

                Else
                    If SelectedNode.Parent.Tag = DevicesTag_Const Then
                        MyDevices = CfgMgr.Devices
                    Else
                        MyNode = SelectedNode.Parent
                        MyArea = CfgMgr.Areas.Item(CType(MyNode.Tag, String))
                        MyDevices = MyArea.Devices
                    End If

                    If MyDevices IsNot Nothing Then
                        MyDevice = MyDevices.Item(CType(SelectedNode.Tag, String))
                        If MyDevice IsNot Nothing Then
                            MyList = MyDevice.AdminSettings.AdminInfo
                        End If
                    End If
                End If
            Else
                'we are doing a receive so this will be the Master device records returned
                MyList = UploadData
                ' On upload, the password in the current first row (column 4) is saved before the
                ' list is cleared. It is then put back on the row with registration number 1.
                If Admin_List.Items.Count > 0 Then CurrentPassword = Admin_List.Items(0).SubItems(4).Text
            End If

            ' The list is cleared whenever a node is selected, even if no records are found, so an
            ' empty list can mean the lookup failed.
            Admin_List.Items.Clear()
            If MyList IsNot Nothing Then
                For Each MyAdmin In MyList
                    ListItem = Admin_List.Items.Add(CStr(MyAdmin.RegistrationNumber))
                    ListItem.SubItems.Add(CfgMan.LoginMethodEnumToText(MyAdmin.LoginMethod))
                    ListItem.SubItems.Add(MyAdmin.UserName)
                    ListItem.SubItems.Add(MyAdmin.UserID)

                    ' If no password was saved, CurrentPassword is Nothing, and Visual Basic
                    ' treats Nothing = "" as True. The record's own password is then used. Both
                    ' sides of And are always evaluated.
                    If Not CurrentPassword = "" And MyAdmin.RegistrationNumber = 1 Then
                        ListItem.SubItems.Add(CurrentPassword)
                    Else
                        ListItem.SubItems.Add(MyAdmin.Password)
                    End If

                    ListItem.SubItems.Add(CStr(MyAdmin.ResetPassword))
                    ListItem.SubItems.Add(CfgMan.PasswordExpireEnumToText(MyAdmin.PasswordExpire))
                    ' Rows waiting for download get the pending text and a yellow background.
                    ' Other rows reset to the window color.
                    Select Case MyAdmin.PendingDownload
                        Case True
                            ListItem.SubItems.Add(DownloadPendingText_Const)
                            ListItem.BackColor = Color.Yellow
                        Case False
                            ListItem.SubItems.Add("")
                            ListItem.BackColor = SystemColors.Window
                    End Select

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills User_List from the same three sources as FillAdminList, but without the password
    ''' column. The columns are registration number, login method, name, ID, reset, expiry, login
    ''' mode, calibration and pending status.
    ''' </summary>
    Private Sub FillUserList(Optional ByVal UploadData() As CfgMan.UserData = Nothing)
        Dim ListItem As ListViewItem
        Dim MyUser As CfgMan.UserData
        Dim MyList() As CfgMan.UserData
        Dim MyNode As TreeNode
        Dim MyDevice As Device
        Dim MyDevices As Devices
        Dim MyArea As Area
        Dim MyAreas As Areas

        If SelectedNode IsNot Nothing Then
            If UploadData Is Nothing Then
                If GetNodeType() = NodeTypeEnum.NTe_Area Then
                    'this is for the Master Device if it is selected
                    MyAreas = CfgMgr.Areas
                    If MyAreas IsNot Nothing Then
                        MyArea = MyAreas.Item(CType(SelectedNode.Tag, String))
                        If MyArea IsNot Nothing Then
                            MyList = MyArea.MasterDevice.UserSettings.UserInfo
                        End If
                    End If
                Else
                    If SelectedNode IsNot Nothing Then
                        If SelectedNode.Parent.Tag = DevicesTag_Const Then
                            MyDevices = CfgMgr.Devices
                        Else
                            MyNode = SelectedNode.Parent
                            MyArea = CfgMgr.Areas.Item(CType(MyNode.Tag, String))
                            MyDevices = MyArea.Devices
                        End If

                        MyDevice = MyDevices.Item(CType(SelectedNode.Tag, String))
                        If MyDevice IsNot Nothing Then
                            MyList = MyDevice.UserSettings.UserInfo
                        End If
                    End If
                End If
            Else
                MyList = UploadData
            End If

            User_List.Items.Clear()
            If MyList IsNot Nothing Then
                For Each MyUser In MyList
                    ' Column 0 holds the registration number as text. SaveDeviceDictionary matches
                    ' rows back to records by converting this text to Double.
                    ListItem = User_List.Items.Add(CStr(MyUser.RegistrationNumber))
                    ListItem.SubItems.Add(CfgMan.LoginMethodEnumToText(MyUser.LoginMethod))
                    ListItem.SubItems.Add(MyUser.UserName)
                    ListItem.SubItems.Add(MyUser.UserID)
                    ListItem.SubItems.Add(CStr(MyUser.ResetPassword))
                    ListItem.SubItems.Add(CfgMan.PasswordExpireEnumToText(MyUser.PasswordExpire))
                    ListItem.SubItems.Add(CStr(MyUser.LoginMode))
                    ListItem.SubItems.Add(CfgMan.UseNotEnumToText(MyUser.CalibrationSetting))
                    Select Case MyUser.PendingDownload
                        Case True
                            ListItem.SubItems.Add(DownloadPendingText_Const)
                            ListItem.BackColor = Color.Yellow
                        Case False
                            ListItem.SubItems.Add("")
                            ListItem.BackColor = SystemColors.Window
                    End Select
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills Login_List with one row per login mode, showing how each device key is set by
    ''' FreeLockEnumToText. The source is chosen the same way as for the admin and user lists.
    ''' </summary>
    Private Sub FillLoginList(Optional ByVal UploadData() As CfgMan.ModeData = Nothing)
        Dim ListItem As ListViewItem
        Dim MyLoginMode As CfgMan.ModeData
        Dim MyList() As CfgMan.ModeData
        Dim MyNode As TreeNode
        Dim MyDevice As Device
        Dim MyDevices As Devices
        Dim MyArea As Area
        Dim MyAreas As Areas

        ' The list is cleared here and again below, so it is also empty when no node is selected.
        Login_List.Items.Clear()

        If SelectedNode IsNot Nothing Then
            If UploadData Is Nothing Then
                If GetNodeType() = NodeTypeEnum.NTe_Area Then
                    'this is for the Master Device if it is selected
                    MyAreas = CfgMgr.Areas
                    If MyAreas IsNot Nothing Then
                        MyArea = MyAreas.Item(CType(SelectedNode.Tag, String))
                        If MyArea IsNot Nothing Then
                            MyList = MyArea.MasterDevice.LoginModeSettings.LoginModeInfo
                        End If
                    End If

                Else
                    If SelectedNode IsNot Nothing Then
                        If SelectedNode.Parent.Tag = DevicesTag_Const Then
                            MyDevices = CfgMgr.Devices
                        Else
                            MyNode = SelectedNode.Parent
                            MyArea = CfgMgr.Areas.Item(CType(MyNode.Tag, String))
                            MyDevices = MyArea.Devices
                        End If

                        MyDevice = MyDevices.Item(CType(SelectedNode.Tag, String))
                        If MyDevice IsNot Nothing Then
                            MyList = MyDevice.LoginModeSettings.LoginModeInfo
                        End If
                    End If
                End If
            Else
                MyList = UploadData
            End If

            Login_List.Items.Clear()
            If MyList IsNot Nothing Then
                For Each MyLoginMode In MyList
                    ' Column 0 is the login mode number. SaveDeviceDictionary reads it back with
                    ' CType to Integer, so it must stay numeric.
                    ListItem = Login_List.Items.Add(CStr(MyLoginMode.LoginMode))
                    ListItem.SubItems.Add(CfgMan.SignAuthorityEnumToText(MyLoginMode.SignAuthority))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.StartKey))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.StopKey))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.MenuKey))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.UserKey))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.EnterKey))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.AlarmAck))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.MediaEject))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.Batch))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.Message))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.Snapshot))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.Math))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.SaveData))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.LoadData))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.Email))
                    ListItem.SubItems.Add(CfgMan.FreeLockEnumToText(MyLoginMode.Other))

                    Select Case MyLoginMode.PendingDownload
                        Case True
                            ListItem.SubItems.Add(DownloadPendingText_Const)
                            ListItem.BackColor = Color.Yellow
                        Case False
                            ListItem.SubItems.Add("")
                            ListItem.BackColor = SystemColors.Window
                    End Select

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies what is on screen back into the device's batch, admin, user and login-mode settings,
    ''' and returns the same Device. On any error, the error is logged and the default of Nothing is
    ''' returned.
    ''' </summary>
    Private Function SaveDeviceDictionary(ByVal MyDevice As Device) As Device
        Dim X As Integer
        Dim MyAdminData() As CfgMan.AdminData
        Dim ListItem As ListViewItem
        Dim MyLoginModeData() As CfgMan.ModeData
        Dim MyUserData() As CfgMan.UserData

        Try
            ' The batch fields are overwritten from the combo box text. Text that does not match a
            ' known entry is converted by the CfgMan converters, whatever they return for it.
            Dim BatchRecord As BatchSettings = MyDevice.BatchSettings()
            Dim LoginMode As LoginModeSettings
            Dim UserSetting As UserSettings
            Dim AdminSetting As AdminSettings

            'Get the Batch from Screen
            With BatchRecord
                .UserIDUse = CfgMan.TextToUseNotEnum(cb_UseUserID.Text)
                .AutoLogout = CfgMan.TextToAutoLogoutEnum(cb_AutoLogout.Text)
                .ScreenChangeOnLogout = CfgMan.TextToOnOffEnum(cb_DisplayChange.Text)
                .EsignUse = CfgMan.TextToUseNotEnum(cb_signRecord.Text)
                .EsignOnStop = CfgMan.TextToOnOffEnum(cb_BatchStop.Text)
                .EsignUserIDUse = CfgMan.TextToUseNotEnum(cb_SignRecordUser.Text)
                ' Pending status is saved only as the text box display shows it. Exactly the
                ' DownloadPendingText_Const text means True.
                If txt_Pending.Text = DownloadPendingText_Const Then
                    .PendingDownload = True
                Else
                    .PendingDownload = False
                End If

            End With

            'Get Admin Settings from Screen
            AdminSetting = MyDevice.AdminSettings
            ' The new array always has NumAdmins_Const slots. The loop below walks the existing
            ' AdminInfo, so a slot keeps its default value when no list row matches its
            ' registration number. An existing array longer than this size throws, and the error
            ' is logged.
            ReDim MyAdminData(NumAdmins_Const - 1)
            For X = 0 To AdminSetting.AdminInfo.Length - 1
                For Each ListItem In Admin_List.Items
                    ' Rows are matched by numeric registration number, not by position. For
                    ' example, record 3 takes the row whose text converts to 3. Text that cannot
                    ' be converted throws, and the error is logged.
                    If AdminSetting.AdminInfo(X).RegistrationNumber = CType(ListItem.Text, Double) Then
                        MyAdminData(X) = GetAdminScreen(ListItem)
                        ' The stored ID is copied from the old record because GetAdminScreen
                        ' builds it only from the row. This keeps the record's database identity.
                        MyAdminData(X).ID = AdminSetting.AdminInfo(X).ID
                        Exit For
                    End If
                Next
            Next X
            ' The new array replaces AdminInfo as a whole. Records whose list rows were not found
            ' keep their default values.
            AdminSetting.AdminInfo = MyAdminData

            'Get User Settings
            UserSetting = MyDevice.UserSettings
            ReDim MyUserData(NumUsers_Const - 1)

            For X = 0 To UserSetting.UserInfo.Length - 1
                For Each ListItem In User_List.Items
                    If UserSetting.UserInfo(X).RegistrationNumber = CType(ListItem.Text, Double) Then
                        MyUserData(X) = GetUserScreen(ListItem)
                        MyUserData(X).ID = UserSetting.UserInfo(X).ID
                        Exit For
                    End If
                Next
            Next X
            UserSetting.UserInfo = MyUserData

            'Get the Login Mode Settings
            LoginMode = MyDevice.LoginModeSettings
            ReDim MyLoginModeData(NumLoginModes_Const - 1)
            For X = 0 To LoginMode.LoginModeInfo.Length - 1
                For Each ListItem In Login_List.Items
                    ' Login modes are matched by mode number as Integer, where admins and users
                    ' use Double registration numbers.
                    If LoginMode.LoginModeInfo(X).LoginMode = CType(ListItem.Text, Integer) Then
                        MyLoginModeData(X) = GetLoginModeScreen(ListItem)
                        MyLoginModeData(X).ID = LoginMode.LoginModeInfo(X).ID
                        Exit For
                    End If
                Next

            Next X
            LoginMode.LoginModeInfo = MyLoginModeData

            ' The Finally block runs after the return value is taken, so erasing the local arrays
            ' does not affect the device's settings.
            Return MyDevice
        Catch ex As Exception
            ' The failure goes to WriteEvent as an error event, and no exception reaches the
            ' caller.
            WriteEvent("", MyDevice.Name, "Error saving device. " & ex.Message, CfgMan.EventTypeEnum.ETe_Error, True, "", "")
        Finally
            ' Erase only sets the local array variables to Nothing. The arrays already given to
            ' the settings objects stay referenced there.
            Erase MyAdminData
            Erase MyUserData
            Erase MyLoginModeData
        End Try

    End Function

End Class
