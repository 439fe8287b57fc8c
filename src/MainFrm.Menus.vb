' Main-form menu handlers: the System and Edit menu popups decide which items are visible from
' whether CfgMgr.CurrentUser is set, and which are enabled from the kind of tree node selected, as
' reported by GetNodeType. Each click handler maps the selected node's Tag to an Area in
' CfgMgr.Areas or a Device in an area's or CfgMgr's Devices collection, then passes it to a modal
' dialog such as ProgressFrm, or to an add, edit or remove routine. A successful upload fills the
' detail lists and sets SaveEnabled, which the Edit popup later reads to choose between offering
' Save and Download. Failures of device actions go to WriteEvent with the area and device name
' where known; other failures are shown in a message box.
Option Strict Off
Option Explicit On 
Option Infer On

Imports System.IO
Imports SelsaVia.CfgMan
Imports SelsaVia.MainMod

Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region "Private Declarations"

    ''' <summary>
    ''' WithEvents lets a Handles clause in this class subscribe to events of whatever object is
    ''' assigned here; assigning a new object moves the subscription to it.
    ''' </summary>
    Private WithEvents Core_CfgMan As CfgMan
    Private WithEvents CurrentDevice As Device

#End Region


#Region "Event Listeners"
    ''' <summary>
    ''' Runs each time the System menu opens, so the items always reflect the current login state
    ''' and selection rather than the state when the form was built.
    ''' </summary>
    Private Sub System_Menu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles System_Menu.Popup
        Try
            ' Logged out: only Login is shown among the items this handler manages, and the
            ' separators are hidden so no empty groups remain.
            If CfgMgr.CurrentUser Is Nothing Then
                AddArea_Main.Visible = False
                AddDev_Main.Visible = False
                AddDevArea_Main.Visible = False
                Login_Main.Visible = True

                Logout_Main.Visible = False
                EventViewer_Main.Visible = False
                SystemMenuSeparator1.Visible = False
                SystemMenuSeparator2.Visible = False
            Else
                ' Adding a device under an area is enabled only while an area node is selected,
                ' since AddDevice is then given NTe_AreaDevice and works from the selection.
                If Core.SelectedNode IsNot Nothing Then
                    Select Case GetNodeType(Nothing)
                        Case NodeTypeEnum.NTe_Area
                            AddDevArea_Main.Enabled = True
                        Case Else
                            AddDevArea_Main.Enabled = False
                    End Select
                Else
                    AddDevArea_Main.Enabled = False
                End If
                AddArea_Main.Visible = True
                AddDev_Main.Visible = True
                AddDevArea_Main.Visible = True
                Login_Main.Visible = False

                Logout_Main.Visible = True
                EventViewer_Main.Visible = True
                SystemMenuSeparator1.Visible = True
                SystemMenuSeparator2.Visible = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The area form is created here and disposed in Finally, so it is released whether or not
    ''' AddArea throws.
    ''' </summary>
    Private Sub AddArea_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddArea_Main.Click
        Dim NewAreaForm As New AreaFrm
        Try
            AddArea(NewAreaForm)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If NewAreaForm IsNot Nothing Then NewAreaForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The node-type argument tells AddDevice where the new device belongs: the standalone devices
    ''' folder here, or the selected area in the handler below.
    ''' </summary>
    Private Sub AddDev_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddDev_Main.Click
        Try
            AddDevice(NodeTypeEnum.NTe_StandaloneDevice)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AddDevArea_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddDevArea_Main.Click
        Try
            AddDevice(NodeTypeEnum.NTe_AreaDevice)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Login_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Login_Main.Click
        Try
            ProcessLogin()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Logging out clears the user, rebuilds the tree, hides the panels and status shown to a
    ''' logged-in user, shows the user-mode panel, and clears messages.
    ''' </summary>
    Private Sub Logout_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout_Main.Click
        Try
            CfgMgr.LogoutUser()
            InitTree()
            Me.AppUser_List.Visible = False
            Me.Main_Tab.Visible = False
            Me.Time_Status.Visible = False
            Me.UserMode_Panel.Visible = True
            ' The password button stays enabled only if a tree node is still selected after the
            ' tree is rebuilt.
            If Me.Main_Tree.SelectedNode Is Nothing Then Me.Password_Btn.Enabled = False
            ClearMessages()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the Windows Event Viewer by its executable name, which the shell finds on the system
    ''' path.
    ''' </summary>
    Private Sub EventViewer_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EventViewer_Main.Click
        Try
            Process.Start("eventvwr")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Exit_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Main.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilt on every open. Logged out, only Password is offered; logged in, every item is first
    ''' enabled for a selection and then narrowed by node type.
    ''' </summary>
    Private Sub Edit_Menu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit_Menu.Popup
        Try
            If CfgMgr.CurrentUser Is Nothing Then
                Prop_Main.Visible = False
                Rem_Main.Visible = False
                Upload_Main.Visible = False
                Download_Main.Visible = False
                Save_Main.Visible = False
                Acknowledge_Main.Visible = False
                EditMenuSeparator1.Visible = False
                EditMenuSeparator2.Visible = False

                ' Password is enabled for a selected device, or for an area that holds at least
                ' one device; it is disabled for an empty area, for the two folder nodes and when
                ' nothing is selected.
                If Core.SelectedNode IsNot Nothing Then
                    Me.Password_Main.Enabled = True
                    Select Case GetNodeType(Nothing)
                        Case NodeTypeEnum.NTe_Area
                            If CfgMgr.Areas(CStr(Core.SelectedNode.Tag)).Devices.Count = 0 Then Me.Password_Main.Enabled = False
                        ' The empty device cases leave Password enabled as set above.
                        Case NodeTypeEnum.NTe_AreaDevice
                        Case NodeTypeEnum.NTe_StandaloneDevice
                        Case NodeTypeEnum.NTe_Users, NodeTypeEnum.NTe_Devices
                            Me.Password_Main.Enabled = False
                    End Select
                Else
                    Me.Password_Main.Enabled = False
                End If
            Else
                If Core.SelectedNode IsNot Nothing Then
                    Me.Prop_Main.Enabled = True
                    Me.Rem_Main.Enabled = True
                    Me.Acknowledge_Main.Enabled = True
                    Me.Password_Main.Enabled = True

                    ' Save and Download exclude each other: while SaveEnabled is True, as it is
                    ' after a successful upload, Save is offered and Download is not.
                    If SaveEnabled Then
                        Me.Save_Main.Enabled = True
                        Me.Download_Main.Enabled = False
                    Else
                        Me.Save_Main.Enabled = False
                        Me.Download_Main.Enabled = True
                    End If

                    ' The caption is reset on every open because the area case appends to it;
                    ' without the reset, three openings on an area would show "Upload from
                    ' device........." instead of one "...".
                    Me.Upload_Main.Text = "Upload from device"
                    Select Case GetNodeType(Nothing)
                        Case NodeTypeEnum.NTe_StandaloneDevice
                            Me.Upload_Main.Enabled = True
                        Case NodeTypeEnum.NTe_Area
                            ' The ellipsis marks that an area upload first opens a dialog to pick
                            ' the device.
                            Me.Upload_Main.Text &= "..."
                            ' An area with no devices has nothing to upload, download, acknowledge
                            ' or set a password on, so all four are disabled.
                            If CfgMgr.Areas(CStr(Core.SelectedNode.Tag)).Devices.Count > 0 Then
                                Me.Upload_Main.Enabled = True
                            Else
                                Me.Upload_Main.Enabled = False

                                Me.Download_Main.Enabled = False
                                Me.Acknowledge_Main.Enabled = False
                                Me.Password_Main.Enabled = False
                            End If
                        ' A device under an area is saved as soon as its upload finishes, so the
                        ' caption says so and the separate Save item is disabled.
                        Case NodeTypeEnum.NTe_AreaDevice
                            Me.Upload_Main.Enabled = True
                            Me.Upload_Main.Text = "Upload and Save"
                            Me.Save_Main.Enabled = False
                        ' The devices and users folder nodes stand for no single area or device,
                        ' so every action in this menu is disabled for them.
                        Case NodeTypeEnum.NTe_Devices, NodeTypeEnum.NTe_Users
                            Me.Prop_Main.Enabled = False
                            Me.Rem_Main.Enabled = False
                            Me.Upload_Main.Enabled = False
                            Me.Download_Main.Enabled = False
                            Me.Save_Main.Enabled = False
                            Me.Acknowledge_Main.Enabled = False
                            Me.Password_Main.Enabled = False
                    End Select

                Else
                    ' With no node selected, every item is disabled but stays visible while logged
                    ' in.
                    Me.Prop_Main.Enabled = False
                    Me.Rem_Main.Enabled = False
                    Me.Upload_Main.Enabled = False
                    Me.Download_Main.Enabled = False
                    Me.Save_Main.Enabled = False
                    Me.Acknowledge_Main.Enabled = False
                    Me.Password_Main.Enabled = False
                End If

                Me.Prop_Main.Visible = True
                Me.Rem_Main.Visible = True
                Me.Upload_Main.Visible = True
                Me.Download_Main.Visible = True
                Me.Save_Main.Visible = True
                Me.Acknowledge_Main.Visible = True
                Me.EditMenuSeparator1.Visible = True
                Me.EditMenuSeparator2.Visible = True

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only an area node goes to EditArea; every other node type goes to EditDevice, and the Edit
    ''' popup disables this item for the folder nodes.
    ''' </summary>
    Private Sub Prop_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Prop_Main.Click
        Try
            If GetNodeType(Nothing) = NodeTypeEnum.NTe_Area Then
                EditArea()
            Else
                EditDevice()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same split as Properties: RemoveArea for an area node, RemoveDevice for any other.
    ''' </summary>
    Private Sub Rem_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rem_Main.Click
        Try
            If GetNodeType(Nothing) = NodeTypeEnum.NTe_Area Then
                RemoveArea()
            Else
                RemoveDevice()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the device to upload from, runs the upload in ProgressFrm, shows the result in the
    ''' detail lists and records the event; the cursor is reset and everything created here is
    ''' disposed in Finally.
    ''' </summary>
    Private Sub Upload_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Upload_Main.Click
        Dim SelectedDevice As Device = Nothing
        Dim SelectedArea As Area = Nothing
        Dim SelectedNode As TreeNode
        Dim DevColl As Devices
        Dim ProgressForm As ProgressFrm = Nothing
        Dim NewData As Device = Nothing
        Dim AreaUploadFrm As UploadAreaFrm = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            If Core.SelectedNode IsNot Nothing Then
                Select Case GetNodeType(Nothing)
                    ' For an area, UploadAreaFrm picks which device to read; if it is cancelled,
                    ' SelectedDevice stays Nothing and no upload happens.
                    Case NodeTypeEnum.NTe_Area
                        SelectedArea = CfgMgr.Areas.Item(CStr(Core.SelectedNode.Tag))
                        If SelectedArea IsNot Nothing Then
                            AreaUploadFrm = New UploadAreaFrm(SelectedArea)
                            AreaUploadFrm.ShowDialog(Me)
                            If AreaUploadFrm.DialogResult = DialogResult.OK Then SelectedDevice = AreaUploadFrm.SelectedDevice
                        End If
                    Case NodeTypeEnum.NTe_AreaDevice, NodeTypeEnum.NTe_StandaloneDevice
                        ' A device's parent node tells which collection holds it: the devices
                        ' folder means CfgMgr.Devices, any other parent is an area whose Tag keys
                        ' CfgMgr.Areas.
                        If Core.SelectedNode.Parent.Tag = DevicesTag_Const Then
                            DevColl = CfgMgr.Devices
                        Else
                            SelectedNode = Core.SelectedNode.Parent
                            SelectedArea = CfgMgr.Areas(CStr(SelectedNode.Tag))
                            DevColl = SelectedArea.Devices
                        End If
                        SelectedDevice = DevColl(CStr(Core.SelectedNode.Tag))
                End Select
                If Not SelectedDevice Is Nothing Then
                    ' Upload always reads all data, so the pending download type, the admin flag
                    ' and the trailing strings are left at their defaults.
                    ProgressForm = New ProgressFrm(SelectedDevice, ActionTypeEnum.ATe_Upload, DownloadTypeEnum.DTe_All, False, "", "", "", "")
                    ProgressForm.ShowDialog(Me)
                    NewData = ProgressForm.UploadData
                    ' UploadData is Nothing when the dialog produced no data, in which case the
                    ' lists and SaveEnabled are left as they were.
                    If NewData IsNot Nothing Then
                        FillBatchInfo(NewData.BatchSettings)
                        FillAdminList(NewData.AdminSettings.AdminInfo)
                        FillUserList(NewData.UserSettings.UserInfo)
                        FillLoginList(NewData.LoginModeSettings.LoginModeInfo)

                        ' Sets the flag the Edit popup reads to offer Save instead of Download.
                        SaveEnabled = True
                        WriteEvent(SelectedArea, SelectedDevice.Name, "Upload complete.", EventTypeEnum.ETe_Success, True, "", "")
                        ' An area, and a device under an area, are saved at once, which is why the
                        ' Edit menu labels the latter "Upload and Save". A device under the devices
                        ' folder waits for an explicit Save.
                        If Core.SelectedNode.Parent Is Nothing OrElse Not (Core.SelectedNode.Parent.Tag = DevicesTag_Const) Then
                            SaveSelectedNode()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' SelectedArea is Nothing for a standalone device, so the event is logged with no
            ' area; the device name is included only once a device was resolved.
            If SelectedDevice IsNot Nothing Then WriteEvent(SelectedArea, SelectedDevice.Name, ex.Message, EventTypeEnum.ETe_Error, True, "", "") Else WriteEvent(SelectedArea, "", ex.Message, EventTypeEnum.ETe_Error, True, "", "")
        Finally
            ' The uploaded data is disposed after the lists were filled from it.
            If NewData IsNot Nothing Then NewData.Dispose()
            If AreaUploadFrm IsNot Nothing Then AreaUploadFrm.Dispose()
            Me.Cursor = Cursors.Default
            If ProgressForm IsNot Nothing Then ProgressForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Asks what to send, runs the download for an area or a single device, then recolors the
    ''' affected tree nodes and clears the detail lists.
    ''' </summary>
    Private Sub Download_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Download_Main.Click
        Dim AreaNode As TreeNode
        Dim DeviceNode As TreeNode
        Dim AdminFlag As Boolean
        Dim DownloadType As DownloadTypeEnum
        Dim SelectArea As Area = Nothing
        Dim SelectDevice As Device = Nothing
        Dim DevColl As Devices
        Dim DownloadTypeFrm As DownloadTypeFrm = Nothing
        Dim ProgressForm As ProgressFrm = Nothing
        Dim NodeType As NodeTypeEnum

        Try
            Me.Cursor = Cursors.WaitCursor
            If Core.SelectedNode IsNot Nothing Then
                NodeType = GetNodeType(Nothing)
                DownloadTypeFrm = New DownloadTypeFrm(NodeType)
                DownloadTypeFrm.ShowDialog(Me)
                If DownloadTypeFrm.DialogResult = DialogResult.OK Then
                    ' An unticked All option gives DTe_Pending; the admin check box is passed to
                    ' ProgressFrm unchanged.
                    If Not DownloadTypeFrm.AllChecked Then DownloadType = DownloadTypeEnum.DTe_Pending Else DownloadType = DownloadTypeEnum.DTe_All
                    AdminFlag = DownloadTypeFrm.AdminChecked

                    Select Case NodeType
                        Case NodeTypeEnum.NTe_Area
                            SelectArea = CfgMgr.Areas(CStr(Core.SelectedNode.Tag))
                            ProgressForm = New ProgressFrm(SelectArea, ActionTypeEnum.ATe_Download, DownloadType, AdminFlag, "", "", "", "")
                            ProgressForm.ShowDialog(Me)
                            ' After an area download each device node under the area is recolored:
                            ' black when DeviceCheckEqual reports a match, otherwise the color
                            ' named by DeviceDifferent_Const.
                            For Each DeviceNode In Core.SelectedNode.Nodes
                                SelectDevice = SelectArea.Devices(CStr(DeviceNode.Tag))
                                If DeviceCheckEqual(SelectArea, SelectDevice) Then DeviceNode.ForeColor = Drawing.Color.Black Else DeviceNode.ForeColor = Drawing.Color.FromName(DeviceDifferent_Const)
                            Next
                        Case NodeTypeEnum.NTe_AreaDevice
                            AreaNode = Core.SelectedNode.Parent
                            SelectArea = CfgMgr.Areas(CStr(AreaNode.Tag))
                            DevColl = SelectArea.Devices
                            SelectDevice = DevColl(CStr(Core.SelectedNode.Tag))
                            ProgressForm = New ProgressFrm(SelectDevice, ActionTypeEnum.ATe_Download, DownloadType, AdminFlag, "", "", "", "")
                            ProgressForm.ShowDialog(Me)
                            If DeviceCheckEqual(SelectArea, SelectDevice) Then Core.SelectedNode.ForeColor = Drawing.Color.Black Else Core.SelectedNode.ForeColor = Drawing.Color.FromName(DeviceDifferent_Const)
                        ' A standalone device has no area to compare against, so its node color is
                        ' not changed.
                        Case NodeTypeEnum.NTe_StandaloneDevice
                            DevColl = CfgMgr.Devices
                            SelectDevice = DevColl(CStr(Core.SelectedNode.Tag))
                            ProgressForm = New ProgressFrm(SelectDevice, ActionTypeEnum.ATe_Download, DownloadType, AdminFlag, "", "", "", "")
                            ProgressForm.ShowDialog(Me)
                    End Select
                    ' The lists are emptied after a download, as they showed data from an earlier
                    ' upload.
                    SetTimes()
                    FillBatchInfo(Nothing)
                    FillAdminList(Nothing)
                    FillUserList(Nothing)
                    FillLoginList(Nothing)
                End If
            End If

        Catch ex As Exception
            If SelectDevice IsNot Nothing Then WriteEvent(SelectArea, SelectDevice.Name, ex.Message, EventTypeEnum.ETe_Error, True, "", "") Else WriteEvent(SelectArea, "", ex.Message, EventTypeEnum.ETe_Error, True, "", "")
        Finally
            Me.Cursor = Cursors.Default
            If DownloadTypeFrm IsNot Nothing Then DownloadTypeFrm.Dispose()
            If ProgressForm IsNot Nothing Then ProgressForm.Dispose()
        End Try
    End Sub

    Private Sub Save_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Save_Main.Click
        SaveSelectedNode()
    End Sub

    Private Sub Password_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Password_Main.Click
        ChangePassword()
    End Sub


    ''' <summary>
    ''' Sends the acknowledge-users action for the selected area or device through ProgressFrm.
    ''' </summary>
    Private Sub Acknowledge_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Acknowledge_Main.Click
        Dim SelectedArea As Area = Nothing
        Dim NewProgressFrm As ProgressFrm = Nothing
        ' Typed Object because it holds either an Area or a Device; for any other node type it
        ' stays Nothing when passed to ProgressFrm.
        Dim SelectedObject As Object = Nothing

        Try
            Select Case GetNodeType(Nothing)
                Case NodeTypeEnum.NTe_Area
                    SelectedObject = CfgMgr.Areas(CStr(Me.Main_Tree.SelectedNode.Tag))
                Case NodeTypeEnum.NTe_StandaloneDevice
                    SelectedObject = CfgMgr.Devices(CStr(Me.Main_Tree.SelectedNode.Tag))
                ' A device under an area is looked up in that area's collection, found through the
                ' parent node's Tag.
                Case NodeTypeEnum.NTe_AreaDevice
                    SelectedArea = CfgMgr.Areas(CStr(Me.Main_Tree.SelectedNode.Parent.Tag))
                    SelectedObject = SelectedArea.Devices(CStr(Me.Main_Tree.SelectedNode.Tag))
            End Select

            NewProgressFrm = New ProgressFrm(SelectedObject, ActionTypeEnum.ATe_AcknowledgeUsers, DownloadTypeEnum.DTe_All, False, "", "", "", "")
            NewProgressFrm.ShowDialog(Me)

        Catch ex As Exception
            ' Only a Device supplies a name for the event; for an area the name is left empty, and
            ' SelectedArea is set only in the area-device case.
            If TypeOf SelectedObject Is Device Then
                ' Option Strict Off allows Name to be read late-bound from the Object variable.
                WriteEvent(SelectedArea, CStr(SelectedObject.Name), ex.Message, EventTypeEnum.ETe_Error, True, "", "")
            Else
                WriteEvent(SelectedArea, "", ex.Message, EventTypeEnum.ETe_Error, True, "", "")
            End If
        Finally
            Me.Cursor = Cursors.Default
            If NewProgressFrm IsNot Nothing Then NewProgressFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help file only if it exists in the application's startup folder; a missing file is
    ''' ignored without a message.
    ''' </summary>
    Private Sub Help_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help_Main.Click
        Dim HelpFileName As String
        Try
            HelpFileName = Application.StartupPath & "\IXTEVIO Login Manager help.chm"
            If File.Exists(HelpFileName) Then
                Process.Start(HelpFileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub About_Main_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles About_Main.Click
        Dim NewAboutFrm As AboutFrm = Nothing
        Try
            ' The about form is given the version from the application's assembly information.
            NewAboutFrm = New AboutFrm(Application.ProductVersion)
            NewAboutFrm.ShowDialog(Me)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If NewAboutFrm IsNot Nothing Then NewAboutFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' On the devices folder the context menu adds a standalone device; on any other node it adds a
    ''' device to the selected area.
    ''' </summary>
    Private Sub AddDev_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddDev_Cxt.Click
        Try
            If Core.SelectedNode.Tag = DevicesTag_Const Then
                AddDevice(NodeTypeEnum.NTe_StandaloneDevice)
            Else
                AddDevice(NodeTypeEnum.NTe_AreaDevice)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The context-menu handlers below call the same routines as the Edit menu, each showing any
    ''' exception in a message box.
    ''' </summary>
    Private Sub EditDev_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditDev_Cxt.Click
        Try
            EditDevice()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub RemDev_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemDev_Cxt.Click
        Try
            RemoveDevice()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub EditArea_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditArea_Cxt.Click
        Try
            EditArea()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub RemArea_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemArea_Cxt.Click
        Try
            RemoveArea()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The user entries go to AddUser, EditUser and RemoveUser, which work from the current
    ''' selection.
    ''' </summary>
    Private Sub NewUser_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddUser_Cxt.Click
        Try
            AddUser()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ViewUser_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditUser_Cxt.Click
        Try
            EditUser()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removal is passed straight to RemoveUser, so any checks before deleting are left to that
    ''' routine.
    ''' </summary>
    Private Sub RemUser_Cxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemUser_Cxt.Click
        Try
            RemoveUser()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


#End Region

End Class
