' CfgMan holds the shared state for a configuration program: the area and device collections, the
' logged-in user, and one OLE DB connection to a Jet database that is opened on first use. Load
' fills Areas and then Devices, passing this instance to each collection's Load. Commands come
' from CreateCmd, which reads the Connection property, so a closed or broken connection is
' replaced before a command gets it. Other objects report progress and errors through the public
' Fire_ methods, and Dispose releases both collections before closing the connection. The nested
' enums come with text converters that turn each value into a label and back again.
Imports System.Data.OleDb

Public Class CfgMan : Implements IDisposable
#Region "Members and Properties"
    Public Const Device_KeyPrefix As String = "Device_"
    Public Const Area_KeyPrefix As String = "Area_"

    ''' <summary>
    ''' All mutable state lives in this one structure. Core is a field, not a property, so
    ''' assignments such as Core.CurrentUser = x change the stored value in place; copying Core into
    ''' a local and changing that would leave the instance untouched.
    ''' </summary>
    Private Structure Core_Struct
        Public MyDevices As Devices
        Public MyAreas As Areas
        Public CurrentUser As User
        Public Connection As OleDbConnection
    End Structure
    Private Core As Core_Struct
#End Region

#Region "Events"
    Public Event DeviceError(ByVal Name As String, ByVal Message As String)
    Public Event DeviceProcessing(ByVal Parent As Object, _
            ByVal DeviceName As String, _
            ByVal Message As String, _
            ByVal EventType As EventTypeEnum, _
            ByVal PercentDone As Double)

    ''' <summary>
    ''' RaiseEvent only works inside the declaring class, so this public wrapper lets collections
    ''' and devices raise DeviceProcessing on this object's subscribers.
    ''' </summary>
    Public Sub Fire_DeviceProcessing(ByVal Parent As Object, ByVal DeviceName As String, ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)
        RaiseEvent DeviceProcessing(Parent, DeviceName, Message, EventType, PercentDone)
    End Sub

    Public Sub Fire_DeviceError(ByVal Name As String, ByVal Message As String)
        RaiseEvent DeviceError(Name, Message)
    End Sub
#End Region

#Region "Public Interface"
    ''' <summary>
    ''' Returns Nothing until Load has run.
    ''' </summary>
    Public ReadOnly Property Devices() As Devices
        Get
            Return Core.MyDevices
        End Get
    End Property

    Public ReadOnly Property Areas() As Areas
        Get
            Return Core.MyAreas
        End Get
    End Property

    ''' <summary>
    ''' The user is logged in here
    ''' </summary>
    ''' <param name="UserName"></param>
    ''' <param name="Password"></param>
    ''' <returns>null=no error, else "error description"</returns>
    ''' <remarks></remarks>
    Public Function LoginUser(ByVal UserName As String, ByVal Password As String) As Object
        ' Clearing first means that if the User constructor throws, no earlier user stays logged
        ' in.
        Core.CurrentUser = Nothing
        Dim MyUser As New User(UserName, Password)
        Core.CurrentUser = MyUser
    End Function

    Public Sub LogoutUser()
        Core.CurrentUser = Nothing
    End Sub

    Public ReadOnly Property CurrentUser() As User
        Get
            Return Core.CurrentUser
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Each call reads the Connection property, which can open a new connection. The caller sets
    ''' CommandText and owns the command.
    ''' </summary>
    Public Function CreateCmd() As OleDbCommand
        Dim MyCmd As New OleDbCommand

        MyCmd.Connection = Connection
        MyCmd.CommandType = CommandType.Text

        Return MyCmd
    End Function

    Public ReadOnly Property Connection() As OleDbConnection
        Get
            ' The connection is created lazily, so the first access to Connection or CreateCmd
            ' opens the database.
            If Core.Connection Is Nothing Then
                Core.Connection = CreateConnection()
            End If
            ' A connection in any other state, such as Open or Executing, is returned unchanged. A
            ' Closed or Broken one is replaced with a newly opened one.
            If Core.Connection.State = ConnectionState.Broken Or _
                    Core.Connection.State = ConnectionState.Closed Then
                Core.Connection = CreateConnection()
            End If

            Return Core.Connection
        End Get
    End Property

    ''' <summary>
    ''' The connection is opened at once, so any error from Open (for example, an unreadable
    ''' database file) comes out of the Connection getter and CreateCmd. With DBName "cfg.mdb", the
    ''' string is "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=cfg.mdb;".
    ''' </summary>
    Private Function CreateConnection() As OleDbConnection
        Dim MyConnection As New OleDbConnection()
        Dim MyConnStr As String

        MyConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBName & ";"
        MyConnection.ConnectionString = MyConnStr
        MyConnection.Open()

        Return MyConnection
    End Function

    ''' <summary>
    ''' Areas are created and loaded before Devices. Until this runs, both the Areas and Devices
    ''' properties return Nothing.
    ''' </summary>
    Friend Sub Load()
        Core.MyAreas = New Areas
        Core.MyAreas.Load(Me)
        Core.MyDevices = New Devices
        Core.MyDevices.Load(Me)
    End Sub

    ''' <summary>
    ''' The collections are disposed before the connection is closed. Setting Core.Connection to
    ''' Nothing means a later read of Connection would open a new one instead of returning the
    ''' disposed object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Core.MyAreas IsNot Nothing Then
            Core.MyAreas.Dispose()
        End If

        If Core.MyDevices IsNot Nothing Then
            Core.MyDevices.Dispose()
        End If

        If Core.Connection IsNot Nothing Then
            Core.Connection.Close()
            Core.Connection.Dispose()
        End If

        Core.Connection = Nothing
    End Sub
#End Region

#Region "Enumerates"
    ''' <summary>
    ''' These enums take implicit values counting from 0 in declaration order. For example,
    ''' AutoLogoutEnum runs from ALe_Off = 0 to ALe_10min = 4, so its numbers are positions, not
    ''' minutes.
    ''' </summary>
    Public Enum SaveTypeEnum As Integer
        STe_All
        STe_BatchSettings
        STe_LoginModeSettings
        STe_UserSettings
        STe_AdminSettings
    End Enum

    Public Enum DownloadTypeEnum As Integer
        DTe_All
        DTe_Pending
    End Enum

    Public Enum ActionTypeEnum As Integer
        ATe_Upload
        ATe_Download
        ATe_ChangePassword
        ATe_AcknowledgeUsers
    End Enum

    Public Enum NodeTypeEnum As Integer
        NTe_Area
        NTe_AreaDevice
        NTe_StandaloneDevice
        NTe_Users
    End Enum

    Public Enum EventTypeEnum As Integer
        ETe_Information
        ETe_Error
        ETe_Success
    End Enum

    Public Enum LoginMethodEnum As Integer
        LMe_Off
        LMe_Key
        LMe_Com
        LMe_KeyCom
    End Enum

    ''' <summary>
    ''' There is no Case Else, so a value outside the four members falls through and the function
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function LoginMethodEnumToText(ByVal MyLoginMethodEnum As LoginMethodEnum) As String
        Select Case MyLoginMethodEnum
            Case LoginMethodEnum.LMe_Com : Return "Com"
            Case LoginMethodEnum.LMe_Key : Return "Key"
            Case LoginMethodEnum.LMe_KeyCom : Return "Key+Com"
            Case LoginMethodEnum.LMe_Off : Return "Off"
        End Select
    End Function

    ''' <summary>
    ''' The match ignores case because of UCase: "key+com" becomes "KEY+COM" and maps to LMe_KeyCom.
    ''' Unmatched text falls through to the enum's default of 0, which is LMe_Off.
    ''' </summary>
    Public Shared Function TextToLoginMethodEnum(ByVal MyLoginText As String) As LoginMethodEnum
        Select Case UCase(MyLoginText)
            Case "COM" : Return LoginMethodEnum.LMe_Com
            Case "KEY" : Return LoginMethodEnum.LMe_Key
            Case "KEY+COM" : Return LoginMethodEnum.LMe_KeyCom
            Case "OFF" : Return LoginMethodEnum.LMe_Off
        End Select
    End Function

    Public Enum PasswordExpireEnum As Integer
        PEe_Off
        PEe_1month
        PEe_3month
        PEe_6month
    End Enum

    Public Shared Function PasswordExpireEnumToText(ByVal MyPwdExpEnum As PasswordExpireEnum) As String
        Select Case MyPwdExpEnum
            Case PasswordExpireEnum.PEe_1month : Return "1month"
            Case PasswordExpireEnum.PEe_3month : Return "3month"
            Case PasswordExpireEnum.PEe_6month : Return "6month"
            Case PasswordExpireEnum.PEe_Off : Return "Off"
        End Select
    End Function

    ''' <summary>
    ''' Unmatched text returns 0, which is PEe_Off. "3Month" matches after UCase and gives
    ''' PEe_3month.
    ''' </summary>
    Public Shared Function TextToPasswordExpireEnum(ByVal MyPwdExpText As String) As PasswordExpireEnum
        Select Case UCase(MyPwdExpText)
            Case "1MONTH" : Return PasswordExpireEnum.PEe_1month
            Case "3MONTH" : Return PasswordExpireEnum.PEe_3month
            Case "6MONTH" : Return PasswordExpireEnum.PEe_6month
            Case "OFF" : Return PasswordExpireEnum.PEe_Off
        End Select
    End Function

    Public Enum UseNotEnum As Integer
        UNe_Use
        UNe_Not
    End Enum

    Public Shared Function UseNotEnumToText(ByVal MyUseNotEnum As UseNotEnum) As String
        Select Case MyUseNotEnum
            Case UseNotEnum.UNe_Not : Return "Not"
            Case UseNotEnum.UNe_Use : Return "Use"
        End Select
    End Function

    ''' <summary>
    ''' Unmatched text returns 0, which here is UNe_Use, not UNe_Not, because UNe_Use is declared
    ''' first.
    ''' </summary>
    Public Shared Function TextToUseNotEnum(ByVal MyUseEnumText As String) As UseNotEnum
        Select Case UCase(MyUseEnumText)
            Case "NOT" : Return UseNotEnum.UNe_Not
            Case "USE" : Return UseNotEnum.UNe_Use
        End Select
    End Function

    Public Enum OnOffEnum As Integer
        OOe_On
        OOe_Off
    End Enum

    Public Shared Function OnOffEnumToText(ByVal MyOnOffEnum As OnOffEnum) As String
        Select Case MyOnOffEnum
            Case OnOffEnum.OOe_Off : Return "Off"
            Case OnOffEnum.OOe_On : Return "On"
        End Select
    End Function

    ''' <summary>
    ''' Unmatched text returns 0, which is OOe_On because OOe_On is declared before OOe_Off.
    ''' </summary>
    Public Shared Function TextToOnOffEnum(ByVal MyOnOffText As String) As OnOffEnum
        Select Case UCase(MyOnOffText)
            Case "OFF" : Return OnOffEnum.OOe_Off
            Case "ON" : Return OnOffEnum.OOe_On
        End Select
    End Function

    Public Enum AutoLogoutEnum As Integer
        ALe_Off
        ALe_1min
        ALe_2min
        ALe_5min
        ALe_10min
    End Enum

    Public Shared Function AutoLogoutEnumToText(ByVal MyAutoLogoutEnum As AutoLogoutEnum) As String
        Select Case MyAutoLogoutEnum
            Case AutoLogoutEnum.ALe_10min : Return "10min"
            Case AutoLogoutEnum.ALe_5min : Return "5min"
            Case AutoLogoutEnum.ALe_2min : Return "2min"
            Case AutoLogoutEnum.ALe_1min : Return "1min"
            Case AutoLogoutEnum.ALe_Off : Return "Off"
        End Select
    End Function

    ''' <summary>
    ''' Unlike the other parsers, this one has an explicit Case Else. It gives the same result as
    ''' the default would, since ALe_Off is 0.
    ''' </summary>
    Public Shared Function TextToAutoLogoutEnum(ByVal MyAutoLogoutText As String) As AutoLogoutEnum
        Select Case UCase(MyAutoLogoutText)
            Case "10MIN" : Return AutoLogoutEnum.ALe_10min
            Case "5MIN" : Return AutoLogoutEnum.ALe_5min
            Case "2MIN" : Return AutoLogoutEnum.ALe_2min
            Case "1MIN" : Return AutoLogoutEnum.ALe_1min
            Case Else : Return AutoLogoutEnum.ALe_Off
        End Select
    End Function

    Public Enum SignAuthorityEnum As Integer
        SA_Off
        SA_Sign1
        SA_Sign2
        SA_Sign3
    End Enum

    ''' <summary>
    ''' The labels are "Signature1" to "Signature3", not the member names, and
    ''' TextToSignAuthorityEnum accepts exactly these labels in any case.
    ''' </summary>
    Public Shared Function SignAuthorityEnumToText(ByVal MySignAuthorityEnum As SignAuthorityEnum) As String
        Select Case MySignAuthorityEnum
            Case SignAuthorityEnum.SA_Off : Return "Off"
            Case SignAuthorityEnum.SA_Sign1 : Return "Signature1"
            Case SignAuthorityEnum.SA_Sign2 : Return "Signature2"
            Case SignAuthorityEnum.SA_Sign3 : Return "Signature3"
        End Select
    End Function

    ''' <summary>
    ''' Unmatched text returns 0, which is SA_Off.
    ''' </summary>
    Public Shared Function TextToSignAuthorityEnum(ByVal MySignAuthorityText As String) As SignAuthorityEnum
        Select Case UCase(MySignAuthorityText)
            Case "OFF" : Return SignAuthorityEnum.SA_Off
            Case "SIGNATURE1" : Return SignAuthorityEnum.SA_Sign1
            Case "SIGNATURE2" : Return SignAuthorityEnum.SA_Sign2
            Case "SIGNATURE3" : Return SignAuthorityEnum.SA_Sign3
        End Select

    End Function

    Public Enum FreeLockEnum As Integer
        FLe_Free
        FLe_Lock
    End Enum

    Public Shared Function FreeLockEnumToText(ByVal MyFreeEnum As FreeLockEnum) As String
        Select Case MyFreeEnum
            Case FreeLockEnum.FLe_Free : Return "Free"
            Case FreeLockEnum.FLe_Lock : Return "Lock"
        End Select
    End Function

    ''' <summary>
    ''' Unmatched text returns 0, which is FLe_Free.
    ''' </summary>
    Public Shared Function TextToFreeLockEnum(ByVal MyFreeEnumText As String) As FreeLockEnum
        Select Case UCase(MyFreeEnumText)
            Case "FREE" : Return FreeLockEnum.FLe_Free
            Case "LOCK" : Return FreeLockEnum.FLe_Lock
        End Select
    End Function

    Public Enum IDTypeEnum As Integer
        IDe_Area
        IDe_Device
    End Enum

    Public Enum LoginFunctionEnum As Integer
        LFe_Setting
        LFe_Monitor
    End Enum
#End Region

#Region "Structures"
    ''' <summary>
    ''' This is a value type, so a copy taken from a collection or array and then changed leaves the
    ''' stored original as it was; write the copy back to keep the change.
    ''' </summary>
    Public Structure UserData
        Public ID As Long
        Public UserName As String
        Public UserID As String
        Public LoginMode As Integer
        Public ResetPassword As Boolean
        Public LoginMethod As LoginMethodEnum
        Public PasswordExpire As PasswordExpireEnum
        Public CalibrationSetting As UseNotEnum
        Public RegistrationNumber As Integer
        Public PendingDownload As Boolean
        Public Dirty As Boolean
    End Structure

    ''' <summary>
    ''' Differs from UserData by carrying a Password and by having no LoginMode or
    ''' CalibrationSetting.
    ''' </summary>
    Public Structure AdminData
        Public ID As Long
        Public UserName As String
        Public UserID As String
        Public Password As String
        Public ResetPassword As Boolean
        Public LoginMethod As LoginMethodEnum
        Public PasswordExpire As PasswordExpireEnum
        Public RegistrationNumber As Integer
        Public PendingDownload As Boolean
        Public Dirty As Boolean
    End Structure

    ''' <summary>
    ''' Holds one FreeLockEnum per key or function, each of which FreeLockEnumToText turns into
    ''' "Free" or "Lock". Like the other structures, it is copied by value.
    ''' </summary>
    Public Structure ModeData
        Public ID As Long
        Public LoginMode As Integer
        Public SignAuthority As SignAuthorityEnum
        Public StartKey As FreeLockEnum
        Public StopKey As FreeLockEnum
        Public MenuKey As FreeLockEnum
        Public UserKey As FreeLockEnum
        Public EnterKey As FreeLockEnum
        Public AlarmAck As FreeLockEnum
        Public MediaEject As FreeLockEnum
        Public Batch As FreeLockEnum
        Public Message As FreeLockEnum
        Public Snapshot As FreeLockEnum
        Public Math As FreeLockEnum
        Public SaveData As FreeLockEnum
        Public LoadData As FreeLockEnum
        Public Email As FreeLockEnum
        Public Other As FreeLockEnum
        Public PendingDownload As Boolean
        Public Dirty As Boolean
    End Structure
#End Region
End Class
