' Handles the main form's events: tree selection, mouse and double-click handlers, the edit lists,
' login and password buttons, and adding, editing and removing areas and devices. Each tree node's
' Tag is the key into CfgMgr.Areas or CfgMgr.Devices, or one of the root tags DevicesTag_Const and
' UserTag_Const, and the code keeps nodes and collections in step through that key.
' Core.SelectedNode is kept equal to the tree's selection, and GetNodeType and the edit routines
' work from it. Almost everything except the Password_Btn view is gated on CfgMgr.CurrentUser
' being set. Edits made in the admin, user and login lists mark their row as pending and set
' SaveEnabled.
Option Explicit On 
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the right-hand view from the selected node's Tag. The devices root hides both the
    ''' tab and the user list, and shows the login panel with Password_Btn disabled when nobody is
    ''' logged in. The users root shows AppUser_List and fills it with GetUsers. Any other node is
    ''' an area or device key: when logged out, the login panel is shown, and when logged in, the
    ''' four tab lists are refilled.
    ''' </summary>
    Private Sub Main_Tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Main_Tree.AfterSelect
        Try
            ' Copied before anything else so that later code reading Core.SelectedNode works from
            ' this selection rather than the previous one.
            Core.SelectedNode = Me.Main_Tree.SelectedNode
            If Core.SelectedNode Is Nothing Then Exit Sub
            ' Each new selection starts with saving disabled; the list double-click handlers
            ' further down set it back to True after an accepted edit.
            SaveEnabled = False
            If Main_Tree.SelectedNode.Tag = DevicesTag_Const Then
                If CfgMgr.CurrentUser Is Nothing Then
                    Me.UserMode_Panel.Visible = True
                    Me.Password_Btn.Enabled = False
                Else
                    Me.UserMode_Panel.Visible = False
                End If
                Me.AppUser_List.Visible = False
                Me.Main_Tab.Visible = False
            ElseIf Main_Tree.SelectedNode.Tag = UserTag_Const Then
                Me.AppUser_List.Visible = True
                Me.Main_Tab.Visible = False
                Me.UserMode_Panel.Visible = False
                GetUsers()
            Else
                If CfgMgr.CurrentUser Is Nothing Then
                    Me.AppUser_List.Visible = False
                    Me.Main_Tab.Visible = False
                    Me.UserMode_Panel.Visible = True
                    ' Area keys are recognised by the Area_KeyPrefix prefix. An area holding 0
                    ' devices disables Password_Btn and one holding 3 enables it. A device node
                    ' always enables it.
                    If Core.SelectedNode.Tag.StartsWith(Area_KeyPrefix) Then
                        If CfgMgr.Areas(CStr(Core.SelectedNode.Tag)).Devices.Count > 0 Then
                            Password_Btn.Enabled = True
                        Else
                            Password_Btn.Enabled = False
                        End If
                    Else
                        Password_Btn.Enabled = True
                    End If
                Else
                    ' Logged in: the four Fill routines are called with Nothing, so they work from
                    ' the current selection held in Core.SelectedNode rather than from an
                    ' argument.
                    Me.Main_Tab.Visible = True
                    Me.UserMode_Panel.Visible = False
                    FillBatchInfo(Nothing)
                    FillAdminList(Nothing)
                    FillUserList(Nothing)
                    FillLoginList(Nothing)
                End If
                Me.AppUser_List.Visible = False
            End If

            ' The status area is hidden while logged out and refreshed with SetTimes otherwise,
            ' whichever branch ran above.
            If CfgMgr.CurrentUser Is Nothing Then
                HideStatus()
            Else
                SetTimes()
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' HideMenus runs on every click so items from an earlier menu do not linger. When a node is
    ''' hit and a user is logged in, both Core.SelectedNode and the tree selection move to that node
    ''' before ShowNodeMenu, so the menu acts on the node under the pointer. Changing the tree
    ''' selection here also raises AfterSelect. Clicks on empty space, or any click while logged
    ''' out, leave the selection as it was.
    ''' </summary>
    Private Sub Main_Tree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Main_Tree.MouseDown
        Try
            Dim ClickedNode As TreeNode

            HideMenus()
            ClickedNode = Main_Tree.GetNodeAt(e.X, e.Y)
            If Not ClickedNode Is Nothing And Not CfgMgr.CurrentUser Is Nothing Then
                Core.SelectedNode = ClickedNode
                Main_Tree.SelectedNode = ClickedNode
                ShowNodeMenu()
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The tooltip is active only while the pointer is over a node painted in the
    ''' DeviceDifferent_Const colour. AddDevice gives an area device that colour when
    ''' DeviceCheckEqual says it differs from its area.
    ''' </summary>
    Private Sub Main_Tree_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Main_Tree.MouseMove
        Try
            Dim myNode As TreeNode

            myNode = Main_Tree.GetNodeAt(e.X, e.Y)
            If Not myNode Is Nothing Then
                ' The colour is rebuilt with Color.FromName on each move, so the comparison
                ' depends on the node having been coloured through the same named colour.
                If myNode.ForeColor.Equals(Color.FromName(DeviceDifferent_Const)) Then
                    Me.Device_ToolTip.Active = True
                Else
                    Me.Device_ToolTip.Active = False
                End If
            Else
                Me.Device_ToolTip.Active = False
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on GetNodeType: an area opens EditArea, and either kind of device opens
    ''' EditDevice. Other node types, such as the roots, and any double-click while logged out do
    ''' nothing.
    ''' </summary>
    Private Sub Main_Tree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Main_Tree.DoubleClick
        Try
            If Not CfgMgr.CurrentUser Is Nothing Then
                Select Case GetNodeType(Nothing)
                    Case NodeTypeEnum.NTe_Area
                        EditArea()
                    Case NodeTypeEnum.NTe_AreaDevice
                        EditDevice()
                    Case NodeTypeEnum.NTe_StandaloneDevice
                        EditDevice()
                End Select
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Turns on the add, edit and remove user items only when the click lands on a list row. A
    ''' click on empty space leaves them however HideMenus left them.
    ''' </summary>
    Private Sub AppUser_List_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AppUser_List.MouseDown
        Try
            Dim ClickedItem As ListViewItem

            HideMenus()
            ClickedItem = AppUser_List.GetItemAt(e.X, e.Y)
            If Not ClickedItem Is Nothing Then
                AddUser_Cxt.Visible = True
                EditUser_Cxt.Visible = True
                RemUser_Cxt.Visible = True
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub AppUser_List_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AppUser_List.DoubleClick
        Try
            EditUser()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' EndMain runs during closing. Because e.Cancel is never set, a failure in EndMain is shown in
    ''' a message box but the form still closes.
    ''' </summary>
    Private Sub MainFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            EndMain()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub MainFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.txt_Pending.Text = ""
            ' Assigning the WithEvents field Core_CfgMan is what connects CfgMgr's
            ' DeviceProcessing events to Core_CfgMan_DeviceProcessing further down.
            Core_CfgMan = CfgMgr
            ' The width of the fifth message column, index 4, is stored in Core.EventColumnWidth
            ' for other code to read.
            If Not Msg_List.Columns(4) Is Nothing Then Core.EventColumnWidth = Msg_List.Columns(4).Width
            If Me.Main_Tree.SelectedNode Is Nothing Then Me.Password_Btn.Enabled = False
            ' With an empty tree there is nothing to show or act on, so the tab and user list are
            ' hidden and the main properties and remove commands are disabled.
            If Me.Main_Tree.GetNodeCount(False) = 0 Then
                Me.Main_Tab.Visible = False
                Me.AppUser_List.Visible = False
                Me.Prop_Main.Enabled = False
                Me.Rem_Main.Enabled = False
                HideStatus()
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any of the six batch combo boxes lands here. For an area, the change is checked against the
    ''' area's MasterDevice batch settings, and for a standalone device against that device's own
    ''' settings. Area devices and other nodes skip the check, but FormatBatch runs in every case
    ''' that does not throw.
    ''' </summary>
    Private Sub BatchInfo_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_SignRecordUser.SelectedIndexChanged, cb_BatchStop.SelectedIndexChanged, cb_DisplayChange.SelectedIndexChanged, cb_AutoLogout.SelectedIndexChanged, cb_UseUserID.SelectedIndexChanged, cb_signRecord.SelectedIndexChanged
        Dim MyDevice As Device
        Dim MyArea As Area
        Dim Areas As Areas
        Dim Devices As Devices

        Try
            Select Case GetNodeType(Nothing)
                Case NodeTypeEnum.NTe_Area
                    Areas = CfgMgr.Areas
                    MyArea = Areas(CStr(Core.SelectedNode.Tag))
                    CheckBatchChanged(MyArea.MasterDevice.BatchSettings)
                Case NodeTypeEnum.NTe_StandaloneDevice
                    Devices = CfgMgr.Devices
                    MyDevice = Devices(CStr(Core.SelectedNode.Tag))
                    CheckBatchChanged(MyDevice.BatchSettings)
            End Select
            FormatBatch()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Area devices are read-only here, and a message sends the user to the area. For an area or
    ''' standalone device, the selected row goes to a modal AdminEditFrm. If the form reports
    ''' Updated, columns 0 to 6 are copied back from its ListItem, column 7 gets
    ''' DownloadPendingText_Const, the row turns yellow and saving is enabled. The selection is
    ''' cleared afterwards so the next double-click starts fresh.
    ''' </summary>
    Private Sub Admin_List_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Admin_List.DoubleClick
        Dim MyAdminEditFrm As AdminEditFrm
        Try
            Dim MyNodeType As NodeTypeEnum = GetNodeType(Nothing)
            Select Case MyNodeType
                Case NodeTypeEnum.NTe_AreaDevice
                    MsgBox("This Device is part of an Area and cannot be edited.  You must do edits at the Area Level.")
                Case NodeTypeEnum.NTe_Area, NodeTypeEnum.NTe_StandaloneDevice
                    ' SelectedItems(0) needs a selected row; a double-click with none throws and
                    ' is reported by the Catch below.
                    Dim MyItem As ListViewItem = Admin_List.SelectedItems(0)
                    MyAdminEditFrm = New AdminEditFrm(MyItem, MyNodeType)
                    MyAdminEditFrm.ShowDialog(Me)
                    MyItem = Admin_List.SelectedItems(0)
                    If MyAdminEditFrm.Updated Then
                        MyItem.SubItems(0).Text = MyAdminEditFrm.ListItem.SubItems(0).Text
                        MyItem.SubItems(1).Text = MyAdminEditFrm.ListItem.SubItems(1).Text
                        MyItem.SubItems(2).Text = MyAdminEditFrm.ListItem.SubItems(2).Text
                        MyItem.SubItems(3).Text = MyAdminEditFrm.ListItem.SubItems(3).Text
                        MyItem.SubItems(4).Text = MyAdminEditFrm.ListItem.SubItems(4).Text
                        MyItem.SubItems(5).Text = MyAdminEditFrm.ListItem.SubItems(5).Text
                        MyItem.SubItems(6).Text = MyAdminEditFrm.ListItem.SubItems(6).Text
                        ' Column 7 is never taken from the dialog. It always receives the pending
                        ' text, which, together with the yellow background, marks the row as
                        ' edited.
                        MyItem.SubItems(7).Text = DownloadPendingText_Const
                        MyItem.BackColor = Color.Yellow
                        SaveEnabled = True
                    End If
                    Me.Admin_List.SelectedItems.Clear()
                    MyItem = Nothing
            End Select
        Catch ex As System.Exception
            MsgBox(ex.Message)
        Finally
            ' Runs whether or not the dialog was shown, so the form is disposed even when the
            ' copy-back throws.
            If Not MyAdminEditFrm Is Nothing Then MyAdminEditFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Admin_List_DoubleClick, for a UserEditFrm. Columns 0 to 7 are copied back and
    ''' the pending marker goes in column 8.
    ''' </summary>
    Private Sub User_List_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles User_List.DoubleClick
        Dim MyUserEditFrm As UserEditFrm
        Try
            Dim MyNodeType As NodeTypeEnum = GetNodeType(Nothing)
            Select Case MyNodeType
                Case NodeTypeEnum.NTe_AreaDevice
                    MsgBox("This Device is part of an Area and cannot be edited.  You must do edits at the Area Level.")
                Case NodeTypeEnum.NTe_Area, NodeTypeEnum.NTe_StandaloneDevice
                    Dim MyItem As ListViewItem = User_List.SelectedItems(0)
                    MyUserEditFrm = New UserEditFrm(MyItem, MyNodeType)
                    MyUserEditFrm.ShowDialog(Me)
                    MyItem = User_List.SelectedItems(0)
                    If MyUserEditFrm.Updated Then
                        MyItem.SubItems(0).Text = MyUserEditFrm.ListItem.SubItems(0).Text
                        MyItem.SubItems(1).Text = MyUserEditFrm.ListItem.SubItems(1).Text
                        MyItem.SubItems(2).Text = MyUserEditFrm.ListItem.SubItems(2).Text
                        MyItem.SubItems(3).Text = MyUserEditFrm.ListItem.SubItems(3).Text
                        MyItem.SubItems(4).Text = MyUserEditFrm.ListItem.SubItems(4).Text
                        MyItem.SubItems(5).Text = MyUserEditFrm.ListItem.SubItems(5).Text
                        MyItem.SubItems(6).Text = MyUserEditFrm.ListItem.SubItems(6).Text
                        MyItem.SubItems(7).Text = MyUserEditFrm.ListItem.SubItems(7).Text
                        MyItem.SubItems(8).Text = DownloadPendingText_Const
                        MyItem.BackColor = Color.Yellow
                        SaveEnabled = True
                    End If
                    Me.User_List.SelectedItems.Clear()
                    MyItem = Nothing
            End Select
        Catch ex As System.Exception
            MsgBox(ex.Message)
        Finally
            If Not MyUserEditFrm Is Nothing Then MyUserEditFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Admin_List_DoubleClick, for a LoginModeEditFrm. Its rows are wider: columns 0
    ''' to 16 are copied back and the pending marker goes in column 17.
    ''' </summary>
    Private Sub Login_List_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Login_List.DoubleClick
        Dim MyLoginModeEditFrm As LoginModeEditFrm
        Try
            Dim MyNodeType As NodeTypeEnum = GetNodeType(Nothing)
            Select Case MyNodeType
                Case NodeTypeEnum.NTe_AreaDevice
                    MsgBox("This Device is part of an Area and cannot be edited.  You must do edits at the Area Level.")
                Case NodeTypeEnum.NTe_Area, NodeTypeEnum.NTe_StandaloneDevice
                    Dim MyItem As ListViewItem = Login_List.SelectedItems(0)
                    MyLoginModeEditFrm = New LoginModeEditFrm(MyItem, MyNodeType)
                    MyLoginModeEditFrm.ShowDialog(Me)
                    MyItem = Login_List.SelectedItems(0)
                    If MyLoginModeEditFrm.Updated Then
                        MyItem.SubItems(0).Text = MyLoginModeEditFrm.ListItem.SubItems(0).Text
                        MyItem.SubItems(1).Text = MyLoginModeEditFrm.ListItem.SubItems(1).Text
                        MyItem.SubItems(2).Text = MyLoginModeEditFrm.ListItem.SubItems(2).Text
                        MyItem.SubItems(3).Text = MyLoginModeEditFrm.ListItem.SubItems(3).Text
                        MyItem.SubItems(4).Text = MyLoginModeEditFrm.ListItem.SubItems(4).Text
                        MyItem.SubItems(5).Text = MyLoginModeEditFrm.ListItem.SubItems(5).Text
                        MyItem.SubItems(6).Text = MyLoginModeEditFrm.ListItem.SubItems(6).Text
                        MyItem.SubItems(7).Text = MyLoginModeEditFrm.ListItem.SubItems(7).Text
                        MyItem.SubItems(8).Text = MyLoginModeEditFrm.ListItem.SubItems(8).Text
                        MyItem.SubItems(9).Text = MyLoginModeEditFrm.ListItem.SubItems(9).Text
                        MyItem.SubItems(10).Text = MyLoginModeEditFrm.ListItem.SubItems(10).Text
                        MyItem.SubItems(11).Text = MyLoginModeEditFrm.ListItem.SubItems(11).Text
                        MyItem.SubItems(12).Text = MyLoginModeEditFrm.ListItem.SubItems(12).Text
                        MyItem.SubItems(13).Text = MyLoginModeEditFrm.ListItem.SubItems(13).Text
                        MyItem.SubItems(14).Text = MyLoginModeEditFrm.ListItem.SubItems(14).Text
                        MyItem.SubItems(15).Text = MyLoginModeEditFrm.ListItem.SubItems(15).Text
                        MyItem.SubItems(16).Text = MyLoginModeEditFrm.ListItem.SubItems(16).Text
                        MyItem.SubItems(17).Text = DownloadPendingText_Const
                        MyItem.BackColor = Color.Yellow
                        SaveEnabled = True
                    End If
                    Me.Login_List.SelectedItems.Clear()
                    MyItem = Nothing
            End Select
        Catch ex As System.Exception
            MsgBox(ex.Message)
        Finally
            If Not MyLoginModeEditFrm Is Nothing Then MyLoginModeEditFrm.Dispose()
        End Try

    End Sub

    Private Sub Clear_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear_Btn.Click
        Try
            ClearMessages()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Receives DeviceProcessing from both Core_CfgMan and CurrentDevice and writes each one to the
    ''' message list through WriteEvent, passing True and two empty strings. StepSize is not used
    ''' here.
    ''' </summary>
    Private Sub Core_CfgMan_DeviceProcessing(ByVal Parent As Object, ByVal DeviceName As String, ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal StepSize As Double) Handles Core_CfgMan.DeviceProcessing, CurrentDevice.DeviceProcessing
        Try
            WriteEvent(Parent, DeviceName, Message, EventType, True, "", "")
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Password_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Password_Btn.Click
        ChangePassword()
    End Sub

    Private Sub Login_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Login_Btn.Click
        Try
            ProcessLogin()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' For NTe_StandaloneDevice, opens a DeviceFrm with no device and no area. On OK it adds a node
    ''' tagged with the new device's Key under the devices root found by FetchNode. For
    ''' NTe_AreaDevice, Core.SelectedNode must be the area node, because its Tag looks up the area
    ''' handed to the dialog, and the new node goes under it. Any other NodeType does nothing.
    ''' </summary>
    Private Sub AddDevice(ByVal NodeType As NodeTypeEnum)
        Dim MyNode As TreeNode
        Dim MyDevice As Device
        Dim MyKey As String
        Dim MyDeviceFrm As DeviceFrm
        Dim MyArea As Area

        Try
            Select Case NodeType
                Case NodeTypeEnum.NTe_StandaloneDevice
                    MyDeviceFrm = New DeviceFrm(Nothing, Nothing)
                    MyDeviceFrm.ShowDialog(Me)
                    If MyDeviceFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                        MyDevice = MyDeviceFrm.Device
                        MyKey = MyDevice.Key
                        MyNode = New TreeNode
                        MyNode.Tag = MyKey
                        MyNode.Text = MyDevice.Name
                        MyNode.ImageIndex = DeviceImageIndex_Const
                        MyNode.SelectedImageIndex = DeviceImageIndex_Const
                        Dim DevicesNode As TreeNode = FetchNode(DevicesTag_Const)
                        DevicesNode.Nodes.Add(MyNode)
                        ' Selecting the new node raises AfterSelect, which moves Core.SelectedNode
                        ' to it and lays out the view for the new device.
                        Main_Tree.SelectedNode = MyNode
                        DevicesNode.Expand()
                    End If
                Case NodeTypeEnum.NTe_AreaDevice
                    MyArea = CfgMgr.Areas(CStr(Core.SelectedNode.Tag))
                    MyDeviceFrm = New DeviceFrm(Nothing, MyArea)
                    MyDeviceFrm.ShowDialog(Me)
                    If MyDeviceFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                        MyDevice = MyDeviceFrm.Device
                        MyKey = MyDevice.Key
                        MyNode = New TreeNode
                        MyNode.Tag = MyKey
                        MyNode.Text = MyDevice.Name
                        MyNode.ImageIndex = DeviceImageIndex_Const
                        MyNode.SelectedImageIndex = DeviceImageIndex_Const
                        ' Colouring an area device that differs from its area is what lets
                        ' Main_Tree_MouseMove turn the tooltip on over that node.
                        If Not DeviceCheckEqual(MyArea, MyDevice) Then MyNode.ForeColor = Color.FromName(DeviceDifferent_Const)
                        Core.SelectedNode.Nodes.Add(MyNode)
                        ' The area path does not select the new node, so Core.SelectedNode stays
                        ' on the area.
                        Core.SelectedNode.Expand()
                    End If
            End Select
        Catch ex As System.Exception
            MsgBox(ex.Message)
        Finally
            If Not MyDeviceFrm Is Nothing Then MyDeviceFrm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The device collection is chosen from the parent node. A parent tagged DevicesTag_Const means
    ''' CfgMgr.Devices; otherwise the parent's Tag is an area key and that area's Devices is used.
    ''' The device is looked up by the selected node's Tag, and a missing collection or device means
    ''' no dialog. After OK the node takes the new name, and when the device has AdminSettings the
    ''' admin list and times are refreshed.
    ''' </summary>
    Private Sub EditDevice()
        Dim MyDevices As Devices
        Dim MyDeviceFrm As DeviceFrm
        Dim MyNode As TreeNode
        Dim MyArea As Area
        Dim MyDevice As Device

        Try
            If Not Core.SelectedNode Is Nothing Then
                If Core.SelectedNode.Parent.Tag = DevicesTag_Const Then
                    MyDevices = CfgMgr.Devices
                Else
                    MyNode = Core.SelectedNode.Parent
                    MyArea = CfgMgr.Areas(CStr(MyNode.Tag))
                    MyDevices = MyArea.Devices
                End If
                If Not MyDevices Is Nothing Then
                    MyDevice = MyDevices(CStr(Core.SelectedNode.Tag))
                    If Not MyDevice Is Nothing Then
                        ' Unlike AddDevice, the area is not passed to the dialog here, only the
                        ' device itself.
                        MyDeviceFrm = New DeviceFrm(MyDevice, Nothing)
                        MyDeviceFrm.ShowDialog(Me)
                        If MyDeviceFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                            MyDevice = MyDeviceFrm.Device
                            Core.SelectedNode.Text = MyDevice.Name
                            If Not MyDevice.AdminSettings Is Nothing Then
                                FillAdminList(Nothing)
                                SetTimes()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        Finally
            If Not MyDeviceFrm Is Nothing Then MyDeviceFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes the device from whichever collection owns it, chosen
    ''' from the parent node's Tag as in EditDevice. Then the node is removed, selection is cleared
    ''' in both the tree and Core, and the detail views are hidden.
    ''' </summary>
    Private Sub RemoveDevice()
        Dim MyNode As TreeNode
        Dim MyArea As Area
        Dim MyResult As Microsoft.VisualBasic.MsgBoxResult

        If Not Core.SelectedNode Is Nothing Then
            MyResult = MsgBox("Are you sure you want to remove this Device?", MsgBoxStyle.YesNo)
            If MyResult = MsgBoxResult.Yes Then
                If Core.SelectedNode.Parent.Tag = DevicesTag_Const Then
                    CfgMgr.Devices.Remove(CStr(Core.SelectedNode.Tag))
                Else
                    MyNode = Core.SelectedNode.Parent
                    MyArea = CfgMgr.Areas(CStr(MyNode.Tag))
                    MyArea.Devices.Remove(CStr(Core.SelectedNode.Tag))
                End If
                ' Must come after the collection removal, because the lookup above reads the
                ' node's Parent, which no longer leads to the area once the node is detached.
                Core.SelectedNode.Remove()
                Main_Tree.SelectedNode = Nothing
                Core.SelectedNode = Nothing
                Me.Main_Tab.Visible = False
                Me.AppUser_List.Visible = False
                HideStatus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The caller creates and owns the AreaFrm; it is not disposed here. After OK, Areas.Add
    ''' returns the key used as the new node's Tag. If Add throws, the message is shown and Err
    ''' stops the node from being created, so the tree gains no node without a matching area.
    ''' </summary>
    Private Sub AddArea(ByVal MyAreaFrm As AreaFrm)
        Dim Key As String
        Dim Err As Boolean
        Dim MyNode As TreeNode
        MyAreaFrm.ShowDialog(Me)
        If MyAreaFrm.DialogResult = Windows.Forms.DialogResult.OK Then
            Try
                Key = CfgMgr.Areas.Add(MyAreaFrm.AreaName)
            Catch ex As System.Exception
                MsgBox(ex.Message)
                Err = True
            End Try
            If Err = False Then
                MyNode = New TreeNode
                MyNode.Tag = Key
                MyNode.Text = MyAreaFrm.AreaName
                MyNode.ImageIndex = AreaImageIndex_Const
                MyNode.SelectedImageIndex = AreaSelectedImageIndex_Const
                ' Areas are added at the top level of the tree, and selecting the new node raises
                ' AfterSelect for it.
                Main_Tree.Nodes.Add(MyNode)
                Main_Tree.SelectedNode = MyNode
            End If
        End If
    End Sub


    ''' <summary>
    ''' Looks up the area by the selected node's Tag and opens AreaFrm on it. After OK, the area is
    ''' renamed, saved and the node retitled only when the name actually changed. The inner Try
    ''' reports a failed rename or save, the outer one reports failures from the lookup or dialog,
    ''' and Finally disposes the form either way.
    ''' </summary>
    Private Sub EditArea()
        Dim MyArea As Area
        Dim MyAreaFrm As AreaFrm

        Try
            If Not Core.SelectedNode Is Nothing Then
                MyArea = CfgMgr.Areas(CStr(Core.SelectedNode.Tag))
                MyAreaFrm = New AreaFrm(MyArea)
                MyAreaFrm.ShowDialog(Me)
                If MyAreaFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                    Try
                        If MyArea.Name <> MyAreaFrm.AreaName Then
                            MyArea.Name = MyAreaFrm.AreaName
                            MyArea.Save()
                            Core.SelectedNode.Text = MyAreaFrm.AreaName
                        End If
                    Catch ex As System.Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        Finally
            If Not MyAreaFrm Is Nothing Then MyAreaFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, the area is removed from CfgMgr.Areas by its key. Then its node is
    ''' detached together with all of its child device nodes, and selection and views are reset as
    ''' in RemoveDevice.
    ''' </summary>
    Private Sub RemoveArea()
        Dim MyResult As Microsoft.VisualBasic.MsgBoxResult

        If Not Core.SelectedNode Is Nothing Then
            MyResult = MsgBox("Are you sure you want to remove this Area?" & vbNewLine & _
                       "    All Devices in this Area will be removed.", MsgBoxStyle.YesNo)
            If MyResult = MsgBoxResult.Yes Then
                CfgMgr.Areas.Remove(CStr(Core.SelectedNode.Tag))
                Core.SelectedNode.Remove()
                Main_Tree.SelectedNode = Nothing
                Core.SelectedNode = Nothing
                Me.Main_Tab.Visible = False
                Me.AppUser_List.Visible = False
                HideStatus()
            End If
        End If
    End Sub

End Class
