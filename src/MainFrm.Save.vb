' Copies the form's edits back into an area's master device settings, saves the selected area or
' device, and compares devices with their area's master to colour tree nodes. SaveSelectedNode
' resolves the selected tree node to an Area or Device, rebuilds its settings (SaveAreaDictionary
' or SaveDeviceDictionary), calls Save and clears SaveEnabled. It then recolours nodes through
' DeviceCheckEqual and refreshes the time labels through SetTimes. CheckBatchChanged and
' CheckBatch compare the batch combo boxes with stored settings to mark the form as changed and
' pending download. ChangePassword opens a dialog for the selected area or device, and the save
' and password paths log errors through WriteEvent instead of throwing.
Option Explicit On

Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region " Save "

    ''' <summary>
    ''' Rebuilds the master device's batch, admin, user and login-mode settings from the combo boxes
    ''' and list views, and returns the same Area. If any conversion throws, the Catch logs it and
    ''' the function ends without a Return, so the caller gets Nothing and skips saving.
    ''' </summary>
    Private Function SaveAreaDictionary(ByVal MyArea As Area) As Area
        Dim MasterLoop As Integer
        Dim NewItem As ListViewItem
        Dim TempAdminSettings() As AdminData
        Dim TempModeSettings() As ModeData
        Dim TempUserSettings() As UserData
        Try

            With MyArea.MasterDevice.BatchSettings
                .UserIDUse = TextToUseNotEnum(cb_UseUserID.Text)
                .AutoLogout = TextToAutoLogoutEnum(cb_AutoLogout.Text)
                .ScreenChangeOnLogout = TextToOnOffEnum(cb_DisplayChange.Text)
                .EsignUse = TextToUseNotEnum(cb_signRecord.Text)
                .EsignOnStop = TextToOnOffEnum(cb_BatchStop.Text)
                .EsignUserIDUse = TextToUseNotEnum(cb_SignRecordUser.Text)
                ' PendingDownload is set only when the text box shows exactly
                ' DownloadPendingText_Const. Any other text, including an empty box, clears it.
                If txt_Pending.Text = DownloadPendingText_Const Then
                    .PendingDownload = True
                Else
                    .PendingDownload = False
                End If
            End With

            With MyArea.MasterDevice.AdminSettings
                ' A new array sized by NumAdmins_Const replaces AdminInfo, slot by slot. Each slot
                ' keeps its position and ID from the existing entry but takes every other field
                ' from the list row with the same registration number. For example, if
                ' AdminInfo(2) has registration number 3 and a row's text is "3", slot 2 is built
                ' from that row. A slot with no matching row stays at its default value. If
                ' AdminInfo is longer than the constant, the index overflows and the Catch logs
                ' it.
                ReDim TempAdminSettings(NumAdmins_Const - 1)
                For MasterLoop = 0 To .AdminInfo.Length - 1
                    For Each NewItem In Admin_List.Items
                        ' CDbl throws on non-numeric row text, which ends the whole save through
                        ' the Catch. Exit For means only the first matching row is used.
                        If .AdminInfo(MasterLoop).RegistrationNumber = CDbl(NewItem.Text) Then
                            TempAdminSettings(MasterLoop) = GetAdminScreen(NewItem)
                            ' The list row carries no ID, so GetAdminScreen leaves it at its
                            ' default. It is restored from the old entry here.
                            TempAdminSettings(MasterLoop).ID = .AdminInfo(MasterLoop).ID
                            Exit For
                        End If
                    Next
                Next
                .AdminInfo = TempAdminSettings
            End With
            With MyArea.MasterDevice.UserSettings
                ' Users follow the same slot-by-slot rebuild as admins, sized by NumUsers_Const
                ' and matched on registration number.
                ReDim TempUserSettings(NumUsers_Const - 1)
                For MasterLoop = 0 To .UserInfo.Length - 1
                    For Each NewItem In User_List.Items
                        If .UserInfo(MasterLoop).RegistrationNumber = CDbl(NewItem.Text) Then
                            TempUserSettings(MasterLoop) = GetUserScreen(NewItem)
                            TempUserSettings(MasterLoop).ID = .UserInfo(MasterLoop).ID
                            Exit For
                        End If
                    Next
                Next
                .UserInfo = TempUserSettings
            End With

            With MyArea.MasterDevice.LoginModeSettings
                ' Login modes are matched on their mode number (CInt of the row text) rather than
                ' a registration number. The array is sized by NumLoginModes_Const.
                ReDim TempModeSettings(NumLoginModes_Const - 1)
                For MasterLoop = 0 To .LoginModeInfo.Length - 1
                    For Each NewItem In Login_List.Items
                        If .LoginModeInfo(MasterLoop).LoginMode = CInt(NewItem.Text) Then
                            TempModeSettings(MasterLoop) = GetLoginModeScreen(NewItem)
                            TempModeSettings(MasterLoop).ID = .LoginModeInfo(MasterLoop).ID
                            Exit For
                        End If
                    Next
                Next
                .LoginModeInfo = TempModeSettings
            End With

            Return MyArea
        Catch ex As Exception
            WriteEvent(MyArea, "", "Error saving area. " & ex.Message, EventTypeEnum.ETe_Error, True, "", "")
        Finally
            TempAdminSettings = Nothing
            TempUserSettings = Nothing
            TempModeSettings = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds one AdminData from an admin list row by fixed column position: 0 registration number,
    ''' 1 login method, 2 name, 3 user ID, 4 password, 5 reset flag, 6 expiry, 7 pending status.
    ''' Fields not set here, such as ID, keep their default value for the caller to fill. Reordering
    ''' the list view columns requires changing these indexes.
    ''' </summary>
    Private Function GetAdminScreen(ByVal MyListItem As ListViewItem) As AdminData
        With GetAdminScreen
            .RegistrationNumber = CInt(MyListItem.Text)
            .LoginMethod = TextToLoginMethodEnum(UCase(MyListItem.SubItems(1).Text))
            .UserName = MyListItem.SubItems(2).Text
            .UserID = MyListItem.SubItems(3).Text
            .Password = MyListItem.SubItems(4).Text
            ' The reset flag is a case-sensitive exact match against TrueStr_Const. The pending
            ' column below is upper-cased first, so "Pending" and "pending" both count there.
            If MyListItem.SubItems(5).Text = TrueStr_Const Then
                .ResetPassword = True
            Else
                .ResetPassword = False
            End If
            .PasswordExpire = TextToPasswordExpireEnum(UCase(MyListItem.SubItems(6).Text))

            If UCase(MyListItem.SubItems(7).Text) = "PENDING" Then
                .PendingDownload = True
            Else
                .PendingDownload = False
            End If
        End With
    End Function

    ''' <summary>
    ''' Users have no password column, so every index after the user ID shifts down by one compared
    ''' with admins: 4 reset, 5 expiry, 6 login mode, 7 calibration, 8 pending.
    ''' </summary>
    Private Function GetUserScreen(ByVal MyListItem As ListViewItem) As UserData
        With GetUserScreen
            .RegistrationNumber = CInt(MyListItem.Text)
            .LoginMethod = TextToLoginMethodEnum(UCase(MyListItem.SubItems(1).Text))
            .UserName = MyListItem.SubItems(2).Text
            .UserID = MyListItem.SubItems(3).Text
            If MyListItem.SubItems(4).Text = TrueStr_Const Then
                .ResetPassword = True
            Else
                .ResetPassword = False
            End If
            .PasswordExpire = TextToPasswordExpireEnum(UCase(MyListItem.SubItems(5).Text))
            ' CInt throws on empty or non-numeric text. The exception reaches the Catch in
            ' SaveAreaDictionary and aborts the save.
            .LoginMode = CInt(MyListItem.SubItems(6).Text)
            .CalibrationSetting = TextToUseNotEnum(UCase(MyListItem.SubItems(7).Text))

            If UCase(MyListItem.SubItems(8).Text) = "PENDING" Then
                .PendingDownload = True
            Else
                .PendingDownload = False
            End If
        End With
    End Function

    ''' <summary>
    ''' Column 0 holds the mode number and column 1 the sign authority. Columns 2 to 16 each hold
    ''' one key or function permission converted by TextToFreeLockEnum, and column 17 holds the
    ''' pending status.
    ''' </summary>
    Private Function GetLoginModeScreen(ByVal MyListItem As ListViewItem) As ModeData
        With GetLoginModeScreen
            .LoginMode = CInt(MyListItem.Text)

            .SignAuthority = TextToSignAuthorityEnum(MyListItem.SubItems(1).Text)
            .StartKey = TextToFreeLockEnum(MyListItem.SubItems(2).Text)
            .StopKey = TextToFreeLockEnum(MyListItem.SubItems(3).Text)
            .MenuKey = TextToFreeLockEnum(MyListItem.SubItems(4).Text)
            .UserKey = TextToFreeLockEnum(MyListItem.SubItems(5).Text)
            .EnterKey = TextToFreeLockEnum(MyListItem.SubItems(6).Text)
            .AlarmAck = TextToFreeLockEnum(MyListItem.SubItems(7).Text)
            .MediaEject = TextToFreeLockEnum(MyListItem.SubItems(8).Text)
            .Batch = TextToFreeLockEnum(MyListItem.SubItems(9).Text)
            .Message = TextToFreeLockEnum(MyListItem.SubItems(10).Text)
            .Snapshot = TextToFreeLockEnum(MyListItem.SubItems(11).Text)
            .Math = TextToFreeLockEnum(MyListItem.SubItems(12).Text)
            .SaveData = TextToFreeLockEnum(MyListItem.SubItems(13).Text)
            .LoadData = TextToFreeLockEnum(MyListItem.SubItems(14).Text)
            .Email = TextToFreeLockEnum(MyListItem.SubItems(15).Text)
            .Other = TextToFreeLockEnum(MyListItem.SubItems(16).Text)

            If UCase(MyListItem.SubItems(17).Text) = "PENDING" Then
                .PendingDownload = True
            Else
                .PendingDownload = False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns False at the first difference between the area's master settings and the device, and
    ''' True when none is found. Entries are paired by registration number, or by mode number for
    ''' login modes. An entry present on only one side is never compared. PendingDownload is not
    ''' compared anywhere.
    ''' </summary>
    Private Function DeviceCheckEqual(ByVal MyArea As Area, ByVal MyDevice As Device) As Boolean
        Dim MasterLoop As Integer
        Dim DevLoop As Integer

        ' All six batch fields that SaveAreaDictionary writes are compared, but the pending flag
        ' is not.
        With MyArea.MasterDevice.BatchSettings
            If .UserIDUse <> MyDevice.BatchSettings.UserIDUse Or _
            .AutoLogout <> MyDevice.BatchSettings.AutoLogout Or _
            .ScreenChangeOnLogout <> MyDevice.BatchSettings.ScreenChangeOnLogout Or _
            .EsignUserIDUse <> MyDevice.BatchSettings.EsignUserIDUse Or _
            .EsignUse <> MyDevice.BatchSettings.EsignUse Or _
            .EsignOnStop <> MyDevice.BatchSettings.EsignOnStop Then
                Return False
            End If
        End With

        With MyArea.MasterDevice.AdminSettings
            For MasterLoop = 0 To .AdminInfo.Length - 1
                For DevLoop = 0 To MyDevice.AdminSettings.AdminInfo.Length - 1
                    ' The admin with registration number 1 is skipped entirely, so its differences
                    ' never mark a device as different. Users have no such exclusion.
                    If .AdminInfo(MasterLoop).RegistrationNumber _
                    = MyDevice.AdminSettings.AdminInfo(DevLoop).RegistrationNumber And Not _
                    .AdminInfo(MasterLoop).RegistrationNumber = 1 Then
                        ' A differing login method fails at once. When both sides are Off, name,
                        ' expiry and reset are not compared, but the user ID check below still
                        ' runs. Passwords are never compared.
                        If .AdminInfo(MasterLoop).LoginMethod = MyDevice.AdminSettings.AdminInfo(DevLoop).LoginMethod Then
                            If .AdminInfo(MasterLoop).LoginMethod <> LoginMethodEnum.LMe_Off Then
                                If .AdminInfo(MasterLoop).UserName <> MyDevice.AdminSettings.AdminInfo(DevLoop).UserName Or _
                                        .AdminInfo(MasterLoop).PasswordExpire <> MyDevice.AdminSettings.AdminInfo(DevLoop).PasswordExpire Or _
                                        .AdminInfo(MasterLoop).ResetPassword <> MyDevice.AdminSettings.AdminInfo(DevLoop).ResetPassword Then
                                    Return False
                                End If
                            End If
                            ' User IDs are compared only when the device's own batch setting, not
                            ' the master's, has UserIDUse set to Use.
                            If MyDevice.BatchSettings.UserIDUse = UseNotEnum.UNe_Use AndAlso .AdminInfo(MasterLoop).UserID <> MyDevice.AdminSettings.AdminInfo(DevLoop).UserID Then
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End If
                Next
            Next
        End With

        With MyArea.MasterDevice.UserSettings
            For MasterLoop = 0 To .UserInfo.Length - 1
                For DevLoop = 0 To MyDevice.UserSettings.UserInfo.Length - 1
                    ' Users follow the same pattern as admins and also compare LoginMode and
                    ' CalibrationSetting.
                    If .UserInfo(MasterLoop).RegistrationNumber = MyDevice.UserSettings.UserInfo(DevLoop).RegistrationNumber Then
                        If .UserInfo(MasterLoop).LoginMethod = MyDevice.UserSettings.UserInfo(DevLoop).LoginMethod Then
                            If .UserInfo(MasterLoop).LoginMethod <> LoginMethodEnum.LMe_Off Then
                                If .UserInfo(MasterLoop).UserName <> MyDevice.UserSettings.UserInfo(DevLoop).UserName Or _
                                        .UserInfo(MasterLoop).PasswordExpire <> MyDevice.UserSettings.UserInfo(DevLoop).PasswordExpire Or _
                                        .UserInfo(MasterLoop).LoginMode <> MyDevice.UserSettings.UserInfo(DevLoop).LoginMode Or _
                                        .UserInfo(MasterLoop).ResetPassword <> MyDevice.UserSettings.UserInfo(DevLoop).ResetPassword Or _
                                        .UserInfo(MasterLoop).CalibrationSetting <> MyDevice.UserSettings.UserInfo(DevLoop).CalibrationSetting Then
                                    Return False
                                End If
                            End If
                            If MyDevice.BatchSettings.UserIDUse = UseNotEnum.UNe_Use AndAlso .UserInfo(MasterLoop).UserID <> MyDevice.UserSettings.UserInfo(DevLoop).UserID Then
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End If
                Next
            Next
        End With

        With MyArea.MasterDevice.LoginModeSettings
            For MasterLoop = 0 To .LoginModeInfo.Length - 1
                For DevLoop = 0 To MyDevice.LoginModeSettings.LoginModeInfo.Length - 1
                    ' For matching mode numbers, every field GetLoginModeScreen fills except the
                    ' mode number and the pending flag must be equal.
                    If .LoginModeInfo(MasterLoop).LoginMode = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).LoginMode Then
                        If Not .LoginModeInfo(MasterLoop).UserKey = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).UserKey Or _
                        Not .LoginModeInfo(MasterLoop).StopKey = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).StopKey Or _
                        Not .LoginModeInfo(MasterLoop).StartKey = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).StartKey Or _
                        Not .LoginModeInfo(MasterLoop).Snapshot = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).Snapshot Or _
                        Not .LoginModeInfo(MasterLoop).SignAuthority = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).SignAuthority Or _
                        Not .LoginModeInfo(MasterLoop).SaveData = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).SaveData Or _
                        Not .LoginModeInfo(MasterLoop).Other = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).Other Or _
                        Not .LoginModeInfo(MasterLoop).Message = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).Message Or _
                        Not .LoginModeInfo(MasterLoop).MenuKey = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).MenuKey Or _
                        Not .LoginModeInfo(MasterLoop).MediaEject = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).MediaEject Or _
                        Not .LoginModeInfo(MasterLoop).Math = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).Math Or _
                        Not .LoginModeInfo(MasterLoop).LoadData = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).LoadData Or _
                        Not .LoginModeInfo(MasterLoop).EnterKey = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).EnterKey Or _
                        Not .LoginModeInfo(MasterLoop).Email = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).Email Or _
                        Not .LoginModeInfo(MasterLoop).Batch = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).Batch Or _
                        Not .LoginModeInfo(MasterLoop).AlarmAck = MyDevice.LoginModeSettings.LoginModeInfo(DevLoop).AlarmAck Then
                            Return False
                        End If
                    End If
                Next
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Saves whichever area or device is selected in the tree and refreshes the node colours and
    ''' time labels. Other node types exit without doing anything.
    ''' </summary>
    Private Sub SaveSelectedNode()
        Dim MyNode As TreeNode
        Dim MyArea As Area
        Dim MyDevice As Device
        Try

            Select Case GetNodeType(Nothing)
                Case NodeTypeEnum.NTe_Area
                    MyArea = MainMod.CfgMgr.Areas.Item(CStr(Core.SelectedNode.Tag))
                    ' A Nothing result means the error was already logged, so nothing is saved and
                    ' SaveEnabled stays as it was.
                    MyArea = SaveAreaDictionary(MyArea)
                    If Not MyArea Is Nothing Then
                        MyArea.Save()
                        MainMod.SaveEnabled = False
                        ' Each child node's Tag is a key into the area's Devices. After the master
                        ' is saved, each child is drawn black when it matches and in the
                        ' DeviceDifferent_Const colour when it doesn't.
                        For Each MyNode In Core.SelectedNode.Nodes
                            MyDevice = MyArea.Devices.Item(CStr(MyNode.Tag))
                            If DeviceCheckEqual(MyArea, MyDevice) Then
                                MyNode.ForeColor = Color.Black
                            Else
                                MyNode.ForeColor = Color.FromName(DeviceDifferent_Const)
                            End If
                        Next
                        SetTimes()
                        WriteEvent(MyArea, "", "Save complete.", EventTypeEnum.ETe_Success, True, "", "")
                    End If


                Case NodeTypeEnum.NTe_AreaDevice, NodeTypeEnum.NTe_StandaloneDevice
                    ' A parent tagged DevicesTag_Const marks a standalone device. Otherwise the
                    ' parent's Tag is the owning area's key. For a standalone device MyArea stays
                    ' Nothing, so the recolour below is skipped and WriteEvent gets no area.
                    If Core.SelectedNode.Parent.Tag = DevicesTag_Const Then
                        MyDevice = MainMod.CfgMgr.Devices.Item(CStr(Core.SelectedNode.Tag))
                    Else
                        MyArea = MainMod.CfgMgr.Areas.Item(CStr(Core.SelectedNode.Parent.Tag))
                        MyDevice = MyArea.Devices(CStr(Core.SelectedNode.Tag))
                    End If
                    ' As in the area branch, a Nothing result skips the save, the colour update
                    ' and the success event.
                    MyDevice = SaveDeviceDictionary(MyDevice)
                    If Not MyDevice Is Nothing Then
                        MyDevice.Save()
                        MainMod.SaveEnabled = False
                        If Not MyArea Is Nothing Then
                            If DeviceCheckEqual(MyArea, MyDevice) Then
                                Core.SelectedNode.ForeColor = Color.Black
                            Else
                                Core.SelectedNode.ForeColor = Color.FromName(DeviceDifferent_Const)
                            End If
                        End If
                        SetTimes()
                        WriteEvent(MyArea, MyDevice.Name, "Save complete.", EventTypeEnum.ETe_Success, True, "", "")
                    End If

                Case Else
                    Exit Sub
            End Select

        Catch ex As Exception
            ' The device name is included in the error only if the device was resolved before the
            ' failure.
            If Not MyDevice Is Nothing Then
                WriteEvent(MyArea, MyDevice.Name, ex.Message, EventTypeEnum.ETe_Error, True, "", "")
            Else
                WriteEvent(MyArea, "", ex.Message, EventTypeEnum.ETe_Error, True, "", "")
            End If
        End Try
    End Sub
#End Region
#Region " Change Password "
    ''' <summary>
    ''' Opens the password dialog for the selected area or device. Other node types leave Target as
    ''' Nothing, and no dialog is shown.
    ''' </summary>
    Private Sub ChangePassword()
        Dim tempArea As Area
        Dim PasswordFrm As ChangePasswordFrm
        ' Declared as Object because it holds either an Area or a Device. Target.Name below is
        ' resolved at run time.
        Dim Target As Object
        Try
            Select Case GetNodeType(Nothing)
                Case NodeTypeEnum.NTe_Area
                    Target = MainMod.CfgMgr.Areas.Item(CStr(Main_Tree.SelectedNode.Tag))
                Case NodeTypeEnum.NTe_StandaloneDevice
                    Target = MainMod.CfgMgr.Devices.Item(CStr(Main_Tree.SelectedNode.Tag))
                Case NodeTypeEnum.NTe_AreaDevice
                    ' An area device is found through its parent node's area, as in
                    ' SaveSelectedNode.
                    tempArea = MainMod.CfgMgr.Areas.Item(CStr(Main_Tree.SelectedNode.Parent.Tag))
                    Target = tempArea.Devices.Item(CStr(Main_Tree.SelectedNode.Tag))
            End Select
            If Not Target Is Nothing Then
                PasswordFrm = New ChangePasswordFrm(Target)
                PasswordFrm.ShowDialog(Me)
            End If
        Catch ex As Exception
            ' tempArea is set only for area devices, so errors for areas and standalone devices
            ' are logged without an area.
            If TypeOf Target Is Device Then
                WriteEvent(tempArea, Target.Name, ex.Message, EventTypeEnum.ETe_Error, True, "", "")
            Else
                WriteEvent(tempArea, "", ex.Message, EventTypeEnum.ETe_Error, True, "", "")
            End If
        Finally
            Me.Cursor = Cursors.Default
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' even after an error.
            If Not PasswordFrm Is Nothing Then PasswordFrm.Dispose()
        End Try
    End Sub
#End Region
#Region " Sets "

    ''' <summary>
    ''' Makes the time labels visible, then fills them from the selected area or device. A stored
    ''' time equal to InitialDate_Const counts as never downloaded or saved and shows as blank.
    ''' Devices and Users nodes hide the labels again. Other node types leave them visible with
    ''' whatever text they last held.
    ''' </summary>
    Private Sub SetTimes()
        Time_Status.Visible = True
        Download_Label.Visible = True
        DownloadTime_Label.Visible = True
        Save_Label.Visible = True
        SaveTime_Label.Visible = True
        Select Case GetNodeType(Nothing)
            Case NodeTypeEnum.NTe_Area
                Dim MyArea As Area
                MyArea = MainMod.CfgMgr.Areas.Item(CStr(Core.SelectedNode.Tag))
                ' An area that has never been downloaded still holds InitialDate_Const, so its
                ' label is cleared rather than showing that placeholder date.
                If MyArea.LastDownloadTime <> CDate(InitialDate_Const) Then
                    DownloadTime_Label.Text = CStr(MyArea.LastDownloadTime)
                Else
                    DownloadTime_Label.Text = ""
                End If
                If MyArea.LastSaveTime <> CDate(InitialDate_Const) Then
                    SaveTime_Label.Text = CStr(MyArea.LastSaveTime)
                Else
                    SaveTime_Label.Text = ""
                End If
            Case NodeTypeEnum.NTe_AreaDevice, NodeTypeEnum.NTe_StandaloneDevice
                Dim MyDevice As Device
                Dim MyArea As Area
                ' The device is resolved through the parent node exactly as SaveSelectedNode does.
                If Core.SelectedNode.Parent.Tag = DevicesTag_Const Then
                    MyDevice = MainMod.CfgMgr.Devices.Item(CStr(Core.SelectedNode.Tag))
                Else
                    MyArea = MainMod.CfgMgr.Areas.Item(CStr(Core.SelectedNode.Parent.Tag))
                    MyDevice = MyArea.Devices(CStr(Core.SelectedNode.Tag))
                End If
                If MyDevice.LastDownloadTime <> CDate(InitialDate_Const) Then
                    DownloadTime_Label.Text = CStr(MyDevice.LastDownloadTime)
                Else
                    DownloadTime_Label.Text = ""
                End If
                If MyDevice.LastSaveTime <> CDate(InitialDate_Const) Then
                    SaveTime_Label.Text = CStr(MyDevice.LastSaveTime)
                Else
                    SaveTime_Label.Text = ""
                End If
            Case NodeTypeEnum.NTe_Devices, NodeTypeEnum.NTe_Users
                HideStatus()
        End Select

    End Sub

    Private Sub HideStatus()
        Time_Status.Visible = False
        Download_Label.Visible = False
        DownloadTime_Label.Visible = False
        Save_Label.Visible = False
        SaveTime_Label.Visible = False
    End Sub
#End Region
#Region " Checks "

    ''' <summary>
    ''' Runs the comparison only while saving is not yet enabled or no pending text is shown. Once a
    ''' change is found, SaveEnabled and the pending text are set, and later edits skip the check.
    ''' Nothing here ever clears them.
    ''' </summary>
    Private Sub CheckBatchChanged(ByVal MyBatch As BatchSettings)
        Dim Changed As Boolean
        If SaveEnabled = False Or txt_Pending.Text = "" Then
            Changed = CheckBatch(MyBatch)
            If Changed = True Then
                SaveEnabled = True
                txt_Pending.Text = DownloadPendingText_Const
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when any non-empty combo box converts to a value different from the stored
    ''' batch setting. Blank combo boxes are ignored, and after the first difference the remaining
    ''' checks are skipped through Not CheckBatch. For example, a changed cb_UseUserID returns True
    ''' without converting the other five boxes. With no difference, the function's default False is
    ''' returned.
    ''' </summary>
    Private Function CheckBatch(ByVal MyBatch As BatchSettings) As Boolean
        With MyBatch
            If cb_UseUserID.Text <> "" Then
                If TextToUseNotEnum(cb_UseUserID.Text) <> .UserIDUse Then CheckBatch = True
            End If

            If cb_AutoLogout.Text <> "" AndAlso Not CheckBatch Then
                If TextToAutoLogoutEnum(cb_AutoLogout.Text) <> .AutoLogout Then CheckBatch = True
            End If

            If cb_DisplayChange.Text <> "" AndAlso Not CheckBatch Then
                If TextToOnOffEnum(cb_DisplayChange.Text) <> .ScreenChangeOnLogout Then CheckBatch = True
            End If


            If cb_signRecord.Text <> "" AndAlso Not CheckBatch Then
                If TextToUseNotEnum(cb_signRecord.Text) <> .EsignUse Then CheckBatch = True
            End If

            If cb_BatchStop.Text <> "" AndAlso Not CheckBatch Then
                If TextToOnOffEnum(cb_BatchStop.Text) <> .EsignOnStop Then CheckBatch = True
            End If

            If cb_SignRecordUser.Text <> "" AndAlso Not CheckBatch Then
                If TextToUseNotEnum(cb_SignRecordUser.Text) <> .EsignUserIDUse Then CheckBatch = True
            End If

        End With
    End Function
#End Region
End Class
