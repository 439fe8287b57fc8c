''' <summary>
''' Shows a progress window that runs one configuration action (download, upload, password change or
''' user acknowledgement) against an Area or a single Device, then closes itself. The constructor
''' only stores the request in Core and hooks the shared config manager. Load starts Wait_Timer, and
''' its first tick calls PerformAction. While the action runs, the manager's DeviceProcessing events
''' move the progress bar, count finished devices and show status text. After the form closes, the
''' caller reads UploadData to get the result of an upload.
''' </summary>
Public Class ProgressFrm

    ''' <summary>
    ''' Holds the constructor arguments until the timer tick runs the action; UploadData is filled
    ''' only by a successful upload.
    ''' </summary>
    Private Structure Core_Struct
        Dim TargetObject As Object
        Dim ActionType As CfgMan.ActionTypeEnum
        Dim UploadData As Device

        Dim DownloadType As CfgMan.DownloadTypeEnum
        Dim DownloadAdmin As Boolean

        Dim Username As String
        Dim UserID As String
        Dim NewPwd As String
        Dim OldPwd As String
    End Structure

    Private Core As Core_Struct

    ''' <summary>
    ''' Download uses only DownloadType and DownloadAdmin, password change uses only the four
    ''' strings, and upload and acknowledge use neither.
    ''' </summary>
    Public Sub New(ByVal TargetObject As Object, _
                   ByVal ActionType As CfgMan.ActionTypeEnum, _
                   Optional ByVal DownloadType As CfgMan.DownloadTypeEnum = CfgMan.DownloadTypeEnum.DTe_All, _
                   Optional ByVal DownloadAdmin As Boolean = False, _
                   Optional ByVal Username As String = "", _
                   Optional ByVal UserID As String = "", _
                   Optional ByVal OldPwd As String = "", _
                   Optional ByVal NewPwd As String = "")
        InitializeComponent()

        'Create a instance of config manager

        Core_CfgMan = MainMod.CfgMgr

        Core.TargetObject = TargetObject
        Core.ActionType = ActionType

        Core.DownloadType = DownloadType
        Core.DownloadAdmin = DownloadAdmin

        Core.Username = Username
        Core.UserID = UserID
        Core.OldPwd = OldPwd
        Core.NewPwd = NewPwd
    End Sub

    ''' <summary>
    ''' Assigned from MainMod.CfgMgr in the constructor, so this form receives DeviceProcessing
    ''' events from that shared manager while it is open.
    ''' </summary>
    Private WithEvents Core_CfgMan As CfgMan
    Private Sub ProgressBar_change(ByVal Parent As Object, ByVal DeviceName As String, ByVal Message As String, _
                                   ByVal EventType As CfgMan.EventTypeEnum, ByVal StepSize As Double) _
    Handles Core_CfgMan.DeviceProcessing
        Try
            ' A full bar means one device has finished, so the bar restarts and the counter goes
            ' up; with Maximum 100 and Value 100, the next event resets Value to Minimum and the
            ' label goes from 2 to 3. The label text must parse as an integer.
            If Me.ProgressBar.Value >= Me.ProgressBar.Maximum Then
                Me.ProgressBar.Value = Me.ProgressBar.Minimum
                Me.DevCount_Label.Text = CStr(CInt(Me.DevCount_Label.Text) + 1)
            End If
            ' CInt rounds to the nearest even number, so a step of 2.5 adds 2, and Increment stops
            ' at Maximum.
            Me.ProgressBar.Increment(CInt(StepSize))

            ' Blank messages and those starting with RecordSaved_Const are skipped, so the last
            ' meaningful status stays on screen.
            If Not Message.Trim = "" And Not Message.StartsWith(RecordSaved_Const) Then
                Me.Status_Label.Text = Message
            End If
            ' The action runs on the UI thread, so this lets the form repaint between events.
            Application.DoEvents()
        Catch err As System.Exception
            MsgBox(err.Message)
        End Try
    End Sub

    Private Sub Wait_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Wait_Timer.Tick
        ' Disabled first so the action runs once; DoEvents during the action could otherwise let
        ' another tick start it again.
        Wait_Timer.Enabled = False
        PerformAction()
    End Sub

    Private Sub ProgressFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Wait a moment before performing the action.
        Wait_Timer.Enabled = True
    End Sub

    Private Sub PerformAction()
        Try
            Select Case Core.ActionType
                Case CfgMan.ActionTypeEnum.ATe_Download
                    ' For an Area the total label shows its device count; any other object is cast
                    ' to Device, and a non-Device raises an error that the Catch below shows.
                    If TypeOf Core.TargetObject Is Area Then
                        Dim Grp As Area
                        Grp = CType(Core.TargetObject, Area)
                        Me.TotalDevCount_Label.Text = CStr(Grp.Devices.Count)
                        Grp.Download(Core.DownloadType, Core.DownloadAdmin)
                    Else
                        Dim Dev As Device
                        Dev = CType(Core.TargetObject, Device)

                        If Not Dev Is Nothing Then
                            Dev.Download(Core.DownloadType, Core.DownloadAdmin)
                        End If
                    End If
                Case CfgMan.ActionTypeEnum.ATe_Upload
                    Dim Dev As Device
                    Dev = CType(Core.TargetObject, Device)
                    If Not Dev Is Nothing Then
                        ' Stored for the UploadData property, which the caller reads after the
                        ' form closes.
                        Core.UploadData = Dev.Upload
                    End If
                Case CfgMan.ActionTypeEnum.ATe_ChangePassword
                    If TypeOf Core.TargetObject Is Area Then
                        Dim Grp As Area
                        Grp = CType(Core.TargetObject, Area)
                        Me.TotalDevCount_Label.Text = CStr(Grp.Devices.Count)
                        Grp.ChangePassword(Core.Username, Core.UserID, _
                                           Core.OldPwd, Core.NewPwd)
                    Else
                        Dim Dev As Device
                        Dev = CType(Core.TargetObject, Device)
                        Dev.ChangePassword(Core.Username, Core.UserID, _
                           Core.OldPwd, Core.NewPwd)
                    End If
                Case CfgMan.ActionTypeEnum.ATe_AcknowledgeUsers
                    If TypeOf Core.TargetObject Is Area Then
                        Dim Grp As Area
                        Grp = CType(Core.TargetObject, Area)
                        Me.TotalDevCount_Label.Text = CStr(Grp.Devices.Count)
                        Grp.AcknowledgeUsers()
                    Else
                        Dim Dev As Device
                        Dev = CType(Core.TargetObject, Device)
                        Dev.AcknowledgeUsers()
                    End If
                ' Exit Sub still runs the Finally block, so an unhandled action type also closes
                ' the form.
                Case Else
                    Exit Sub
            End Select

        Catch err As System.Exception
            ' The action runs from the timer tick, where no caller can catch an error, so it is
            ' shown here before the form closes.
            MsgBox(err.Message)
        Finally
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Returns Nothing unless an upload ran and returned a device.
    ''' </summary>
    Public ReadOnly Property UploadData() As Device
        Get
            Return Core.UploadData
        End Get
    End Property


End Class
