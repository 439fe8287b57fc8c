' Keeps the form's event list and tree in step with the configuration and the Windows event log.
' WriteEvent is the single way messages enter the form: for new events it may append a formatted
' entry to the event log through WriteEventLogEntry, and it adds a coloured row to Msg_List.
' InitEventList reads the newest log entries back, parses their prefixed fields and passes each to
' WriteEvent with LogEntry False, so reloaded rows are shown but not logged again. Both share one
' EventLog instance that GetEventLog creates on first use. ProcessLogin rebuilds the tree and the
' list after a successful login, because InitTree's layout depends on whether a current user is
' set.
Imports System.Data.OleDb

Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region " External calls and declarations "

    Public Enum NodeTypeEnum
        NTe_Area
        NTe_AreaDevice
        NTe_StandaloneDevice
        NTe_Users
        NTe_Devices
    End Enum
    Private Enum TabEnum
        Te_BatchSystemSettings
        Te_AdminSettings
        Te_UserSettings
        Te_LoginModeSettings
    End Enum

    ''' <summary>
    ''' Per-form state behind the private properties; MyEventLog is filled on first use by
    ''' GetEventLog, and EventColumnWidth is the width ClearMessages restores to column 4.
    ''' </summary>
    Private Structure Core_Struct
        ''' <summary>
        ''' Also used by InitTree to hold the area node whose devices are being added; InitTree
        ''' leaves it Nothing when it ends.
        ''' </summary>
        Dim SelectedNode As TreeNode
        Dim OledbCmd As OleDbCommand
        Dim EventColumnWidth As Int32
        Dim MyEventLog As System.Diagnostics.EventLog
    End Structure

    ''' <summary>
    ''' Thin wrappers over Core, so the rest of the form reads and sets this state by name.
    ''' </summary>
    Private Property SelectedNode() As TreeNode
        Get
            Return Core.SelectedNode
        End Get
        Set(ByVal Value As TreeNode)
            Core.SelectedNode = Value
        End Set
    End Property

    Private Property OledbCmd() As OleDbCommand
        Get
            Return Core.OledbCmd
        End Get
        Set(ByVal Value As OleDbCommand)
            Core.OledbCmd = Value
        End Set
    End Property
#End Region

#Region " Functions and Subs "

    ''' <summary>
    ''' Routing rule: an entry reaches the event log only when it is new, is either not Information
    ''' or a record-saved message, and has a device or area name. A row reaches Msg_List for every
    ''' non-empty message that is not a record-saved message, so record-saved messages go to the log
    ''' only.
    ''' </summary>
    Private Sub WriteEvent(ByVal Parent As Object, ByVal DevName As String, _
                           ByVal Msg As String, ByVal EventType As CfgMan.EventTypeEnum, _
                           Optional ByVal LogEntry As Boolean = True, _
                           Optional ByVal DateTime As String = "", Optional ByVal User As String = "")
        ' Description:      Writes an event in the message list and/or eventlog
        ' Parameters:       Parent - entity the log entry relates to.
        '                   NOTE: This is either a String or an Area object which, if not
        '                         an area object will not be displayed in the event list.
        '                   DevName - Device name
        '                   Msg - the Message to be written to the eventlog
        '                   EventType - an enumerated value of Information, Success or Error
        '                               only used to log messages in the eventlog
        '                   LogEntry - True for a new event, False when loading from the eventlog
        '                   DateTime - date and time of the event (only used when loading from file)
        '                   User - System User
        ' Returns:          nothing
        Dim SourceArea As String
        ' For new events only an Area parent yields an area name; any other parent leaves
        ' SourceArea as Nothing, which VB string comparison treats as equal to an empty string, so
        ' no area field is written or shown.
        If LogEntry Then
            If TypeOf Parent Is Area Then
                SourceArea = CStr(Parent.Name)
            End If
        Else
            ' implies the Parent is an area object in string format
            SourceArea = CStr(Parent)
        End If
        ' An empty message is dropped after the area name is resolved, producing neither a log
        ' entry nor a row.
        If Msg = "" Then
            Exit Sub
        End If
        Dim NewEntry As String
        ' Write event to eventlog if it is not a routine event
        If LogEntry AndAlso (EventType <> CfgMan.EventTypeEnum.ETe_Information Or _
            Msg.StartsWith(RecordSaved_Const)) AndAlso (DevName <> "" Or SourceArea <> "") Then
            ' Fields are appended in a fixed order (device, area, user, event), each with its own
            ' prefix, because InitEventList recognises them by those prefixes after splitting the
            ' message on commas. NewEntry starts as Nothing, which the concatenation treats as
            ' empty.
            If DevName <> "" Then
                NewEntry &= LogEntryDevice_Const & DevName & LogEntrySeparator_Const
            End If
            If SourceArea <> "" Then
                NewEntry &= LogEntryArea_Const & SourceArea & LogEntrySeparator_Const
            End If
            If MainMod.CfgMgr.CurrentUser IsNot Nothing Then
                NewEntry &= LogEntryUser_Const & MainMod.CfgMgr.CurrentUser.UserName & LogEntrySeparator_Const
            Else
                ' Keeps the entry well formed when no user is logged in; this piece has no user
                ' prefix, so InitEventList leaves the user column empty for it.
                NewEntry &= "NO SYSTEM USER, "
            End If
            NewEntry &= LogEntryEvent_Const & Msg
            WriteEventLogEntry(NewEntry, EventType)
        End If
        If Not Msg.StartsWith(RecordSaved_Const) Then
            Dim MsgItem As New ListViewItem
            ' New rows take the current time; reloaded rows keep the time the log recorded.
            If LogEntry Then
                MsgItem.Text = CStr(Now)
            Else
                MsgItem.Text = DateTime
            End If

            ' Extra columns
            If Msg_List.Columns.Count > 1 Then
                ' One subitem per column after the first, filled in the order device, area, user,
                ' message. For example, five columns give four subitems, while three columns give
                ' only device and area.
                Dim OtherCols(Msg_List.Columns.Count - 2) As ListViewItem.ListViewSubItem
                OtherCols(0) = New ListViewItem.ListViewSubItem
                OtherCols(0).Text = DevName
                If OtherCols.Length > 1 Then
                    OtherCols(1) = New ListViewItem.ListViewSubItem
                    OtherCols(1).Text = SourceArea
                    If OtherCols.Length > 2 Then
                        OtherCols(2) = New ListViewItem.ListViewSubItem
                        ' New rows show the current user name, or nothing with no user; reloaded
                        ' rows show the user parsed from the log.
                        If LogEntry Then
                            If MainMod.CfgMgr.CurrentUser IsNot Nothing Then
                                OtherCols(2).Text = MainMod.CfgMgr.CurrentUser.UserName
                            End If
                        Else
                            OtherCols(2).Text = User
                        End If
                        If OtherCols.Length > 3 Then
                            OtherCols(3) = New ListViewItem.ListViewSubItem
                            OtherCols(3).Text = Msg
                        End If
                    End If
                End If
                ' The event column only ever widens, to fit the longest message measured in the
                ' list's font; ClearMessages is what shrinks it back.
                Dim MyGraphics As Graphics = Me.CreateGraphics
                Dim CellContentWidth As Int32 = CInt(MyGraphics.MeasureString(Msg, Msg_List.Font).Width)
                MyGraphics.Dispose()
                If CellContentWidth > Event_Col.Width Then
                    Event_Col.Width = CellContentWidth
                End If
                MsgItem.SubItems.AddRange(OtherCols)
            End If
            If LogEntry Then
                Select Case EventType
                    Case CfgMan.EventTypeEnum.ETe_Information
                        MsgItem.ForeColor = System.Drawing.Color.Black
                    Case CfgMan.EventTypeEnum.ETe_Success
                        MsgItem.ForeColor = System.Drawing.Color.Green
                    Case CfgMan.EventTypeEnum.ETe_Error
                        MsgItem.ForeColor = System.Drawing.Color.Red
                End Select
            Else
                ' Reloaded rows are only red or black, so a success shown green when written
                ' appears black after a reload.
                If EventType = CfgMan.EventTypeEnum.ETe_Error Then
                    MsgItem.ForeColor = System.Drawing.Color.Red
                Else
                    MsgItem.ForeColor = System.Drawing.Color.Black
                End If
            End If
            Msg_List.Items.Add(MsgItem)

            ' Ensure that there is only a limited amount of events displayed
            If Msg_List.Items.Count > MaxEvents_Const Then
                ' Exactly one row is added per call, so removing the single oldest row keeps the
                ' count at MaxEvents_Const at most.
                Msg_List.Items.RemoveAt(0)
            End If
            If Msg_List.Items.Count > 0 Then
                ' Scrolls so the newest row, which is always last, is on screen.
                Msg_List.Items(Msg_List.Items.Count - 1).EnsureVisible()
            End If
        End If
    End Sub

    Private Sub ClearMessages()
        ' Restores column 4 to the stored width, undoing the widening WriteEvent applies, before
        ' the rows are removed.
        If Msg_List.Columns.Item(4) IsNot Nothing Then
            Msg_List.Columns(4).Width = Core.EventColumnWidth
        End If
        Msg_List.Items.Clear()
    End Sub

    ''' <summary>
    ''' Shows the login dialog modally. Only an OK result hides the user-mode panel and rebuilds the
    ''' tree and event list, since the tree's users folder and device colouring depend on the
    ''' current user.
    ''' </summary>
    Private Sub ProcessLogin()
        Dim LoginForm As LoginFrm
        Try

            LoginForm = New LoginFrm
            LoginForm.ShowDialog(Me)

            If LoginForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                UserMode_Panel.Visible = False
                InitTree()
                InitEventList()
            End If
        Finally
            ' LoginForm stays Nothing if its constructor throws, so this is checked before
            ' disposing; otherwise the dialog is disposed whether or not the login succeeded.
            If LoginForm IsNot Nothing Then
                LoginForm.Dispose()
            End If
        End Try
    End Sub

    Private Function GetEventLog() As System.Diagnostics.EventLog
        Dim SourceID, LogName, MachineName As String
        SourceID = "IXTEVIO Login Manager"
        LogName = "SelsaViaLog"
        MachineName = "."
        ' Created once and kept in Core, so WriteEventLogEntry and InitEventList share one
        ' instance on the local machine, which "." denotes.
        If Core.MyEventLog Is Nothing Then
            Core.MyEventLog = New System.Diagnostics.EventLog(LogName, MachineName, SourceID)
        End If
        Return Core.MyEventLog
    End Function

    Private Sub WriteEventLogEntry(ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum)
        ' Translates the three event kinds to log entry types; Success is stored as SuccessAudit,
        ' which InitEventList maps back to Success.
        Dim EventLogEntryType As System.Diagnostics.EventLogEntryType
        ' Map the EventTypeEnum value to the EventLogEntryType needed for the eventlog write
        Select Case EventType
            Case CfgMan.EventTypeEnum.ETe_Information
                EventLogEntryType = System.Diagnostics.EventLogEntryType.Information
            Case CfgMan.EventTypeEnum.ETe_Success
                EventLogEntryType = System.Diagnostics.EventLogEntryType.SuccessAudit
            Case CfgMan.EventTypeEnum.ETe_Error
                EventLogEntryType = System.Diagnostics.EventLogEntryType.Error
        End Select
        ' Get the event log
        Dim EventLog As System.Diagnostics.EventLog
        EventLog = GetEventLog()
        EventLog.WriteEntry(Message, EventLogEntryType)
    End Sub

    ''' <summary>
    ''' Rebuilds Msg_List from the newest log entries, oldest first, so the list reads in the order
    ''' the events were written.
    ''' </summary>
    Private Sub InitEventList()
        Dim Area, Dev, UserText, EventText As String
        Dim CurrentEntry As System.Diagnostics.EventLogEntry
        Dim NewEntry As String
        Dim EntryArray() As String
        Dim EventType As CfgMan.EventTypeEnum
        Dim i As Int32
        Dim EventLog As System.Diagnostics.EventLog
        EventLog = GetEventLog()

        ClearMessages()
        Dim StartIndex As Integer
        If EventLog.Entries.Count > 0 Then
            ' Starts late enough to read only the last MaxEvents_Const entries. For example, with
            ' 250 entries and a limit of 100 it reads indexes 150 to 249.
            If EventLog.Entries.Count > MaxEvents_Const Then
                StartIndex = EventLog.Entries.Count - MaxEvents_Const
            End If
            For i = StartIndex To EventLog.Entries.Count - 1
                CurrentEntry = EventLog.Entries(i)
                ' Information entries are skipped. WriteEvent logs Information only for
                ' record-saved messages, which it never shows, so the reloaded list holds only the
                ' kinds of rows that were shown originally.
                If CurrentEntry.EntryType <> Diagnostics.EventLogEntryType.Information Then
                    Dev = ""
                    Area = ""
                    UserText = ""
                    EventText = ""
                    ' Each comma-separated piece is matched by its prefix, which is then removed.
                    ' Pieces with no known prefix, such as the no-user marker, are ignored, and
                    ' their field stays empty.
                    EntryArray = CurrentEntry.Message.Split(","c)
                    For Each NewEntry In EntryArray
                        NewEntry = NewEntry.Trim
                        If NewEntry.StartsWith(LogEntryDevice_Const) Then
                            Dev = NewEntry.Replace(LogEntryDevice_Const, "")
                        ElseIf NewEntry.StartsWith(LogEntryArea_Const) Then
                            Area = NewEntry.Replace(LogEntryArea_Const, "")
                        ElseIf NewEntry.StartsWith(LogEntryUser_Const) Then
                            UserText = NewEntry.Replace(LogEntryUser_Const, "")
                        ElseIf NewEntry.StartsWith(LogEntryEvent_Const) Then
                            EventText = NewEntry.Replace(LogEntryEvent_Const, "")
                        End If
                    Next

                    Select Case CurrentEntry.EntryType
                        Case System.Diagnostics.EventLogEntryType.Information
                            EventType = CfgMan.EventTypeEnum.ETe_Information
                        Case System.Diagnostics.EventLogEntryType.SuccessAudit
                            EventType = CfgMan.EventTypeEnum.ETe_Success
                        Case System.Diagnostics.EventLogEntryType.Error
                            EventType = CfgMan.EventTypeEnum.ETe_Error
                    End Select
                    ' Passed with LogEntry False so the entry is only displayed, with the area as
                    ' a string and the logged time and user, and is not written back to the log.
                    WriteEvent(Area, Dev, EventText, EventType, False, CStr(CurrentEntry.TimeGenerated), UserText)
                End If
                ' Bail out if all entries have been processed
                If i >= EventLog.Entries.Count - 1 Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree from the configuration: an optional users folder, a standalone-devices
    ''' folder holding each standalone device, then one root node per area with that area's devices
    ''' beneath it. A node's Tag holds either a folder tag constant or the item's Key, and that
    ''' value is what identifies the node.
    ''' </summary>
    Public Sub InitTree()
        ' Description:      Initialise the TreeView control
        ' Parameters:       nothing
        ' Returns:          nothing
        ' Disable tooltip
        Device_ToolTip.SetToolTip(Main_Tree, "Device settings differ from area")
        ' The tooltip text is set here but the tooltip is left inactive.
        Device_ToolTip.Active = False
        Dim tnode As TreeNode
        Dim StandaloneDevice As Device
        Dim AnArea As Area
        Dim Devices As Devices
        Dim Areas As Areas
        Dim CfgMgr As CfgMan
        CfgMgr = Core_CfgMan
        Devices = CfgMgr.Devices
        Areas = CfgMgr.Areas
        ' Initialise the tree
        Main_Tree.Nodes.Clear()
        ' If user has logged in in user mode then create the users folder
        If MainMod.CfgMgr.CurrentUser IsNot Nothing Then
            ' Initialise the system users sub-folder
            tnode = New TreeNode
            With tnode
                .Tag = UserTag_Const
                .Text = "System Users"
                .ImageIndex = UsersImageIndex_Const
                .SelectedImageIndex = UsersImageIndex_Const
            End With
            Main_Tree.Nodes.Add(tnode)
        End If
        ' Initialise the standalone devices sub-folder
        tnode = New TreeNode
        With tnode
            .Tag = DevicesTag_Const
            .Text = "Standalone Devices"
            .ImageIndex = ClosedImageIndex_Const
            .SelectedImageIndex = OpenImageIndex_Const
        End With
        Main_Tree.Nodes.Add(tnode)

        ' Index of the standalone folder, used to add each device beneath it; Idx is reused later
        ' for each area node.
        Dim Idx As Int32 = Main_Tree.Nodes.IndexOf(tnode)

        ' Display the standalone devices
        Dim DeviceItem As DictionaryEntry
        For Each DeviceItem In Devices
            StandaloneDevice = Devices(CStr(DeviceItem.Key))
            ' Add the devices
            tnode = New TreeNode
            With tnode
                .Tag = StandaloneDevice.Key
                .Text = StandaloneDevice.Name
                .ImageIndex = DeviceImageIndex_Const
                .SelectedImageIndex = DeviceImageIndex_Const
            End With
            With Main_Tree
                .Nodes(Idx).Nodes.Add(tnode)
            End With
        Next

        '*************************************************************************************
        ' Get area details

        Dim AreaItem As DictionaryEntry
        For Each AreaItem In Areas
            AnArea = Areas(CStr(AreaItem.Key))
            ' Add the area
            tnode = New TreeNode
            With tnode
                .Tag = AnArea.Key
                .Text = AnArea.Name
                .ImageIndex = AreaImageIndex_Const
                .SelectedImageIndex = AreaSelectedImageIndex_Const
            End With
            Main_Tree.Nodes.Add(tnode)
            ' If the area has any devices
            Idx = Main_Tree.Nodes.IndexOf(tnode)
            ' The area node is held in Core.SelectedNode while its devices are added, and is
            ' cleared again at the end of each area.
            Core.SelectedNode = Main_Tree.Nodes(Idx)
            Dim AreaDeviceItem As DictionaryEntry
            For Each AreaDeviceItem In AnArea.Devices
                Dim myDevice As Device
                myDevice = AnArea.Devices(CStr(AreaDeviceItem.Key))
                Dim DevNode As TreeNode
                ' Add the device
                DevNode = New TreeNode
                With DevNode
                    .Tag = myDevice.Key
                    .Text = myDevice.Name
                    .ImageIndex = DeviceImageIndex_Const
                    .SelectedImageIndex = DeviceImageIndex_Const
                End With
                'If the current user is set, device settings do differ from area, show
                'in red
                If MainMod.CfgMgr.CurrentUser IsNot Nothing Then
                    If Not DeviceCheckEqual(AnArea, myDevice) Then
                        ' The colour comes from the name held in DeviceDifferent_Const, resolved
                        ' through Color.FromName.
                        DevNode.ForeColor = Color.FromName(DeviceDifferent_Const)
                    End If
                End If

                Core.SelectedNode.Nodes.Add(DevNode)

            Next
            Core.SelectedNode = Nothing
        Next
        ' Signal that the frmmain is not changing selected node
        Main_Tree.SelectedNode = Nothing
    End Sub

#End Region

End Class
