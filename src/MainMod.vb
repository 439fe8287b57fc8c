Imports System.Data.OleDb

''' <summary>
''' Holds shared state (the configuration manager, database name and main form) and the database
''' settings helpers.
''' </summary>
Module MainMod

#Region " External calls and declarations "
    Public Const AppUserLength_Const As Int32 = 50
    Public Const AppPwdLength_Const As Int32 = 20
    Public Const MinPwdLength_Const As Int32 = 6
    Public Const AdminDataTable_Const As String = "AdminData"
    Public Const UserDataTable_Const As String = "UserData"
    Public Const BatchDataTable_Const As String = "BatchData"
    Public Const LoginModeDataTable_Const As String = "LoginModeData"
    Public Const UserGroup_Const As Int32 = 1
    Public Const AdminGroup_Const As Int32 = 2
    Public Const DummyIP_Const As String = "0.0.0.0"
    ''' <summary>
    ''' An ID of -1 means no area or no device. GetSettings turns it into an IS NULL condition.
    ''' </summary>
    Public Const DummyValue_Const As Int32 = -1
    ''' <summary>
    ''' These counts fix the array sizes used in ResetPendingFlags.
    ''' </summary>
    Public Const NumAdmins_Const As Int32 = 3
    Public Const NumUsers_Const As Int32 = 90
    Public Const NumLoginModes_Const As Int32 = 30
    Public Const TrueStr_Const As String = "True"
    Public Const FalseStr_Const As String = "False"
    Public Const InitialDate_Const As String = "12:00:00 AM"
    Public Const RecordSaved_Const As String = "Record Saved: "

    Private Core As CoreStruct
    Public Enum OperationEnum
        Oe_Add
        Oe_Edit
    End Enum

    Private Structure CoreStruct
        Dim CfgMan As CfgMan
        Dim DBName As String
        Dim MainFrm As MainFrm
        Dim SaveEnabled As Boolean
    End Structure

#End Region

#Region " Properties "

    Public ReadOnly Property DBName() As String
        ' Name of the app. db
        Get
            DBName = Core.DBName
        End Get
    End Property

    Public ReadOnly Property CfgMgr() As CfgMan
        Get
            Return Core.CfgMan
        End Get
    End Property

    Public ReadOnly Property Mainfrm() As MainFrm

        Get
            Return Core.MainFrm
        End Get
    End Property

    Public Property SaveEnabled() As Boolean
        Get
            Return Core.SaveEnabled
        End Get
        Set(ByVal Value As Boolean)
            Core.SaveEnabled = Value
        End Set
    End Property

#End Region

#Region " Methods "

    <STAThread()> _
    Public Sub Main()

        Dim FrmMain As MainFrm
        FrmMain = New MainFrm
        Try
            ' Check the process list to determine is app is active already
            If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
                Exit Sub
            End If
            Core.CfgMan = New CfgMan
            Core.MainFrm = FrmMain
            ' Setup the db name
            Core.DBName = System.Configuration.ConfigurationSettings.AppSettings.Get("DBName")
            ' A missing DBName setting returns Nothing, which VB treats as equal to "". In that
            ' case the default file in the startup folder is used.
            If Core.DBName = "" Then
                Core.DBName = Application.StartupPath & "\" & "IXTEVIO_Login_Mgr.mdb"
            End If
            ' The event source is registered before Load so that later event log writes have a
            ' source.
            InitEventLog()
            Core.CfgMan.Load()
            FrmMain.Show()
            FrmMain.InitTree()
            ' Run is called without a form, so closing the window does not stop the message loop.
            ' Only Application.Exit, as called in EndMain, ends it.
            Application.Run()
        Catch e As Exception
            MsgBox(e.Message)
        Finally
            If FrmMain IsNot Nothing Then
                FrmMain.Dispose()
            End If
        End Try
    End Sub

    Public Sub EndMain()
        ' Description:      Shut the application down
        ' Parameters:       nothing
        ' Returns:          nothing

        If Core.CfgMan IsNot Nothing Then
            ' CfgMan is disposed before the message loop is stopped. Exit closes the main form,
            ' whose Closing handler calls EndMain again; that call finds no CfgMan and returns.
            Dim MyCfgMan As CfgMan = Core.CfgMan
            Core.CfgMan = Nothing
            MyCfgMan.Dispose()
            Application.Exit()
        End If
    End Sub

    Public Function TrimNulls(ByVal InString As String) As String
        ' Description:      Removes nulls from c strings
        ' Parameters:       InString - input string
        ' Returns:          String with nulls removed

        Dim Position As Long

        ' Keeps only the text before the first null character. For example, "abc" & Chr(0) & "xyz"
        ' becomes "abc". A string with no null comes back unchanged.
        Position = InStr(InString, Chr(0))
        If Position > 0 Then
            TrimNulls = Left(InString, CInt(Position - 1))
        Else
            TrimNulls = InString
        End If
    End Function

    Public Function GetSettings(ByVal AreaID As Int32, ByVal DeviceID As Int32) As DataSet
        ' Description:  Recall all settings for a specific area and device
        '               from the database
        ' Parameters:   areaId - area id
        '               deviceId - device id
        ' Returns:      dataset with the batch, admin, user and login mode settings

        Dim DbAdapter As OleDbDataAdapter
        Dim AreaConstraint, AreaConstraintDeviceSettings, DeviceConstraint, DeviceConstraintDeviceSettings, SqlStr As String
        Dim Ds As DataSet
        Try
            ' The IDs are integers written straight into the SQL. Passing -1 selects the rows
            ' where that column is NULL.
            If AreaID = DummyValue_Const Then
                AreaConstraint = "Area_ID IS NULL"
            Else
                AreaConstraint = "Area_ID = " & CStr(AreaID)
            End If
            If DeviceID = DummyValue_Const Then
                DeviceConstraint = "Device_ID IS NULL"
            Else
                DeviceConstraint = "Device_ID = " & CStr(DeviceID)
            End If
            DbAdapter = New OleDbDataAdapter(CfgMgr.CreateCmd)
            Ds = New DataSet
            ' Get batch settings, there should be only one record
            SqlStr = "SELECT * FROM BatchSetting WHERE " & AreaConstraint & " AND " & DeviceConstraint
            DbAdapter.SelectCommand.CommandText = SqlStr
            DbAdapter.Fill(Ds, BatchDataTable_Const)
            ' Get admin settings (retrieve in reg order)
            SqlStr = "SELECT * FROM [User] WHERE User_Group_ID = " & CStr(AdminGroup_Const) & " AND " & AreaConstraint & " AND " & DeviceConstraint
            SqlStr = SqlStr & " ORDER BY Registration_Number"
            DbAdapter.SelectCommand.CommandText = SqlStr
            DbAdapter.Fill(Ds, AdminDataTable_Const)

            ' Get user settings
            AreaConstraintDeviceSettings = "User." & AreaConstraint
            DeviceConstraintDeviceSettings = "User." & DeviceConstraint

            SqlStr = "SELECT User.User_ID, User.Registration_Number," & _
                " User.DeviceUserID, User.UserName, User.ResetPassword, User.PasswordExpire, User." & _
                "LoginMethod, User.CalibrationSetting, LoginMode.LoginMode_Number, User.Pending_Download "
            ' Because this is an inner join, a user whose LoginMode_ID has no LoginMode row is
            ' left out.
            SqlStr = SqlStr & "FROM [User] INNER JOIN LoginMode ON" & _
                " User.LoginMode_ID = LoginMode.LoginMode_ID WHERE User.User_Group_ID = " & CStr(UserGroup_Const) & " AND " & AreaConstraintDeviceSettings & _
                " AND " & DeviceConstraintDeviceSettings
            SqlStr = SqlStr & " ORDER BY User.Registration_Number"
            DbAdapter.SelectCommand.CommandText = SqlStr
            DbAdapter.Fill(Ds, UserDataTable_Const)

            ' Get login mode settings
            SqlStr = "SELECT * FROM LoginMode WHERE " & AreaConstraint & " AND " & DeviceConstraint
            SqlStr = SqlStr & " ORDER BY LoginMode.LoginMode_Number"
            DbAdapter.SelectCommand.CommandText = SqlStr
            DbAdapter.Fill(Ds, LoginModeDataTable_Const)

            ' The dataset holds four tables, named by the BatchData, AdminData, UserData and
            ' LoginModeData constants.
            GetSettings = Ds

        Catch e As Exception
            Throw New Exception(e.Message)
        Finally
            If DbAdapter IsNot Nothing Then
                DbAdapter.Dispose()
            End If
        End Try
    End Function

    Public Sub ResetPendingFlags(ByVal SourceDevice As Device, ByVal Admin1Downloaded As Boolean)
        ' Description:      Resets the pending download flags so that the next time the users
        '                   visit the config the config can compare local data with db data
        ' Parameters:       SourceDevice - device
        '                   Admin1Downloaded - if true, the admin1 record has been downloaded
        ' Returns:          nothing

        Dim AdminArray(NumAdmins_Const - 1) As CfgMan.AdminData
        Dim i As Int32
        Dim LoginModeArray(NumLoginModes_Const - 1) As CfgMan.ModeData
        Dim UserArray(NumUsers_Const - 1) As CfgMan.UserData
        ' Reset the login mode setting pending flags except for sampling
        ' Because they are always read off the device not as a result of a
        ' download
        If Not SourceDevice.SamplingData Then
            SourceDevice.BatchSettings.PendingDownload = False
            For i = 0 To SourceDevice.LoginModeSettings.LoginModeInfo.Length - 1
                LoginModeArray(i) = SourceDevice.LoginModeSettings.LoginModeInfo(i)
                LoginModeArray(i).PendingDownload = False
            Next i
            SourceDevice.LoginModeSettings.LoginModeInfo = LoginModeArray
        End If
        ' Reset admin pending flags
        For i = 0 To SourceDevice.AdminSettings.AdminInfo.Length - 1
            AdminArray(i) = SourceDevice.AdminSettings.AdminInfo(i)
            ' Registration number 1 keeps its pending flag unless Admin1Downloaded is True.
            If (AdminArray(i).RegistrationNumber <> 1) Or Admin1Downloaded Then
                AdminArray(i).PendingDownload = False
            End If
        Next i
        SourceDevice.AdminSettings.AdminInfo = AdminArray
        ' Reset user pending flags
        For i = 0 To SourceDevice.UserSettings.UserInfo.Length - 1
            UserArray(i) = SourceDevice.UserSettings.UserInfo(i)
            UserArray(i).PendingDownload = False
        Next i
        SourceDevice.UserSettings.UserInfo = UserArray
    End Sub

#End Region

#Region " Private Methods "


    Private Sub InitEventLog()
        ' The source is registered on the local machine only when it is missing. Creating an event
        ' source needs administrative rights.
        If (Not System.Diagnostics.EventLog.SourceExists("SelsaVia", ".")) Then
            System.Diagnostics.EventLog.CreateEventSource("SelsaVia", _
                "SelsaViaLog", ".")
        End If
    End Sub

#End Region

End Module
