Imports System.Net
Imports System.Net.Sockets
Imports SelsaVia.CfgMan

''' <summary>
''' Represents one networked device: its identity, its four settings objects, and the text-command
''' protocol used to read settings from it and write them back. Each network operation opens its own
''' TCP session through ConnectToDevice, exchanges command lines through StreamProcess, and closes
''' the session in a Finally block. Every public operation except Dispose catches its own exceptions
''' and reports them as DeviceProcessing error events instead of throwing. Callers therefore learn
''' of failures through events, and from Upload also through a Nothing result.
''' </summary>
Public Class Device
    Implements IDisposable

    'Private Variables
    Private Structure Core_Struct
        ''' <summary>
        ''' Database key of the device; used in the WHERE clause of every UPDATE here and in the Key
        ''' property.
        ''' </summary>
        Dim ID As Long
        Dim Name As String
        Dim IPAddress As String
        ''' <summary>
        ''' Kept as Long but narrowed with CInt when connecting, so a value outside the Integer
        ''' range fails at connect time rather than when it is set.
        ''' </summary>
        Dim Port As Long
        Dim LastDownloadTime As DateTime
        ''' <summary>
        ''' Set to Now by Save only when child settings are dirty, but written to the Device row on
        ''' every row update.
        ''' </summary>
        Dim LastSaveTime As DateTime
        Dim AdminSettings As AdminSettings
        Dim UserSettings As UserSettings
        Dim LoginModeSettings As LoginModeSettings
        Dim BatchSettings As BatchSettings
        ''' <summary>
        ''' Late-bound owner. When set, events are not raised here but forwarded to
        ''' Parent.Fire_DeviceProcessing and Parent.Fire_DeviceError, so the object must expose
        ''' methods with those names and argument lists. Download also checks whether it is an Area.
        ''' </summary>
        Dim Parent As Object
        ''' <summary>
        ''' Set by the Name, IPAddress and Port setters when a value actually changes, and cleared
        ''' by Save after the row UPDATE succeeds. It is separate from the public Dirty property,
        ''' which reflects only the child settings.
        ''' </summary>
        Dim Dirty As Boolean
        ''' <summary>
        ''' Set by DownloadToDevice from the "EE SYS" reply on the object whose settings are being
        ''' downloaded. DownloadToDevice and SetDeviceSettings read it to skip the batch and
        ''' login-mode sections.
        ''' </summary>
        Dim SamplingData As Boolean
    End Structure
    Private Core As Core_Struct

    'Private Constants
    'Connection attempt failed
    Private Const ConnectMsg_Const As String _
        = "A connection attempt failed because the connected party did not properly respond after" _
        & " a period of time, or established connection failed because connected host has failed to respond"
    'Connection refused
    Private Const InvalidPort_Const As String _
        = "No connection could be made because the target machine actively refused it"
    ''' <summary>
    ''' Reply-code prefixes compared with StartsWith or InStr against device replies; the match is
    ''' on exact text, so these must stay identical to what the device sends.
    ''' </summary>
    Private Const InvalidUser_Const As String = "E1 450"
    Private Const NoAdmins_Const As String = "E1 302"
    Private Const PasswordExpired_Const As String = "E1 407"
    ''' <summary>
    ''' DownloadAdmin1Sampling_Const and InvalidSetting_Const hold the same text. DownloadToDevice
    ''' treats that prefix as an Admin 1 sampling refusal only while the device is sampling, and
    ''' AcknowledgeUsers treats it as acknowledgement not required.
    ''' </summary>
    Private Const DownloadAdmin1Sampling_Const As String = "E1 353"
    ''' <summary>
    ''' ConnectToDevice repeats its whole connect-and-login cycle while the login reply starts with
    ''' this code, up to three attempts in total.
    ''' </summary>
    Private Const UserLoggedIn_Const As String = "E1 451"
    ''' <summary>
    ''' DeviceLogin sends the UserID only when the reply to the user name contains this code;
    ''' otherwise it goes straight to the password.
    ''' </summary>
    Private Const UserIDPrompt_Const As String = "E1 405"
    Private Const InvalidSetting_Const As String = "E1 353"

    ''' <summary>
    ''' Serves both as the user-facing text and as a signal. ConnectToDevice throws exactly this
    ''' text when the login reply starts with PasswordExpired_Const, and ChangePassword recognises
    ''' the expired case by comparing the exception message to it.
    ''' </summary>
    Private Const PasswordExpiredMsg_Const As String = "The password has been reset. Please change the password."
    ''' <summary>
    ''' Thrown by GetData after 10 seconds without data. ConnectToDevice and the reconnect loops in
    ''' DownloadToDevice compare result strings to this text to decide to sleep and retry instead of
    ''' counting a failed attempt.
    ''' </summary>
    Private Const DeviceBusyErr_Const As String = "Error receiving data - device might be busy saving data."

    'Public Events
    Public Event DeviceProcessing(ByVal Parent As Object, ByVal DeviceName As String _
        , ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)
    ''' <summary>
    ''' Routes a progress or error event to the top of the ownership chain. With no Parent the event
    ''' is raised here. Otherwise it is passed up, after substituting this device's Parent for a
    ''' Nothing Parent and this device's Name for an empty DeviceName, so events from nested objects
    ''' arrive labelled with the nearest device.
    ''' </summary>
    Public Sub Fire_DeviceProcessing(ByVal Parent As Object, ByVal DeviceName As String _
        , ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)
        If Core.Parent Is Nothing Then
            RaiseEvent DeviceProcessing(Parent, DeviceName, Message, EventType, PercentDone)
        Else
            If Parent Is Nothing Then
                Parent = Core.Parent
            End If
            If DeviceName = "" Then
                DeviceName = Core.Name
            End If
            Call Core.Parent.Fire_DeviceProcessing(Parent, DeviceName, Message, EventType, PercentDone)
        End If
    End Sub
    Public Event DeviceError(ByVal Name As String, ByVal Message As String)
    ''' <summary>
    ''' Same routing as Fire_DeviceProcessing, but Name and Message are passed up exactly as given,
    ''' with no defaults filled in.
    ''' </summary>
    Public Sub Fire_DeviceError(ByVal Name As String, ByVal Message As String)
        If Core.Parent Is Nothing Then
            RaiseEvent DeviceError(Name, Message)
        Else
            Call Core.Parent.Fire_DeviceError(Name, Message)
        End If
    End Sub

#Region "Device Constructor"
    ''' <summary>
    ''' Creates settings objects that have no owner reference. Upload uses this form as a scratch
    ''' container filled from device replies, and Load relies on these objects already existing.
    ''' </summary>
    Public Sub New()
        Core.AdminSettings = New SelsaVia.AdminSettings
        Core.UserSettings = New SelsaVia.UserSettings
        Core.LoginModeSettings = New SelsaVia.LoginModeSettings
        Core.BatchSettings = New SelsaVia.BatchSettings
    End Sub
    ''' <summary>
    ''' Creates a device with its identity and links each settings object back to this instance;
    ''' AdminSettings also receives the first admin record. Fields are assigned directly, so
    ''' Core.Dirty stays False.
    ''' </summary>
    Public Sub New(ByVal ID As Long, ByVal Name As String, ByVal IPAddress As String _
        , ByVal Port As Long, ByVal Admin1 As AdminData, ByVal Parent As Object)
        Core.ID = ID
        Core.Name = Name
        Core.IPAddress = IPAddress
        Core.Port = Port
        Core.Parent = Parent

        Core.AdminSettings = New SelsaVia.AdminSettings(Me, Admin1)
        Core.LoginModeSettings = New SelsaVia.LoginModeSettings(Me)
        Core.UserSettings = New SelsaVia.UserSettings(Me)
        Core.BatchSettings = New SelsaVia.BatchSettings(Me)
    End Sub
    ''' <summary>
    ''' Restores identity and timestamps from stored values, then has each settings object load its
    ''' part from MyDataSet. The settings objects must already exist, which both constructors
    ''' ensure. Core fields are assigned directly rather than through the property setters, so the
    ''' device itself is not marked dirty.
    ''' </summary>
    Public Sub Load(ByVal ID As Long, ByVal Name As String, ByVal IPAddress As String, ByVal Port As Long, _
                    ByVal LastDownloadTime As Date, ByVal LastSaveTime As Date, ByVal MyDataSet As DataSet, _
                    ByVal Parent As Object)
        Core.ID = ID
        Core.Name = Name
        Core.IPAddress = IPAddress
        Core.Port = Port
        Core.LastDownloadTime = LastDownloadTime
        Core.LastSaveTime = LastSaveTime
        Core.Parent = Parent

        Core.AdminSettings.Load(MyDataSet, Me)
        Core.UserSettings.Load(MyDataSet, Me)
        Core.LoginModeSettings.Load(MyDataSet, Me)
        Core.BatchSettings.Load(MyDataSet, Me)
    End Sub
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Writes settings to the physical device and then records the result. When the owner is an
    ''' Area, the area's MasterDevice settings are sent to this device's address and then copied
    ''' into this device's own settings. Otherwise this device's own settings are sent and its
    ''' pending flags are reset. SetDownloadTime runs only if nothing before it threw. Save reports
    ''' its own errors as events and does not throw, so a failed save still leads to the download
    ''' time being recorded.
    ''' </summary>
    Public Sub Download(ByVal DownloadType As DownloadTypeEnum,
                    ByVal DownloadAdmin As Boolean)
        Try
            ' A Parent of any other type, or Nothing, takes the second branch and downloads this
            ' device's own settings.
            If TypeOf Core.Parent Is Area Then
                Dim MyArea As Area = Core.Parent
                Call DownloadToDevice(MyArea.MasterDevice, DownloadType, DownloadAdmin)
                Call SetDeviceSettings(MyArea.MasterDevice, DownloadType, DownloadAdmin)
                Call Save()
            Else
                Call DownloadToDevice(Me, DownloadType, DownloadAdmin)
                Call ResetPendingFlags(Me, DownloadAdmin)
                Call Save()
            End If
            Call SetDownloadTime()
        Catch ex As Exception
            ' Any failure, including a device reply rethrown by DownloadToDevice, ends up as one
            ' error event carrying its message; nothing is thrown to the caller.
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Used when the caller already holds the master device. It behaves like the Area branch above:
    ''' MasterDevice's settings are sent to this device's address using this device's Admin #1
    ''' login, then copied into this device.
    ''' </summary>
    Public Sub Download(ByVal MasterDevice As Device, ByVal DownloadType As DownloadTypeEnum,
                        ByVal DownloadAdmin As Boolean)
        Try
            Call DownloadToDevice(MasterDevice, DownloadType, DownloadAdmin)
            Call SetDeviceSettings(MasterDevice, DownloadType, DownloadAdmin)
            Call Save()
            Call SetDownloadTime()
        Catch ex As Exception
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Persists the device row and its children. The row is updated when either the device's own
    ''' fields (Core.Dirty) or any child settings (the Dirty property) have changed. LastSaveTime
    ''' moves only in the second case, and the audit event is raised only in the first. The child
    ''' Save calls run even when nothing here was dirty.
    ''' </summary>
    Public Sub Save()
        Dim strSQL As String
        Dim dbCmd As OleDb.OleDbCommand
        Dim EventStr As String
        Try
            If Core.Dirty Or Me.Dirty Then
                dbCmd = CfgMgr.CreateCmd
                If Me.Dirty Then
                    Core.LastSaveTime = Now
                End If
                ' OleDb binds ? placeholders by position, not by name, so the two AddWithValue
                ' calls must stay in the same order as Device_Name and IP_Address appear in the
                ' text. Port, Last_Save_Time and Device_ID are concatenated into the text instead.
                strSQL = "UPDATE Device SET Device_Name = ?, IP_Address = ?, " _
                    & "Port = '" & Core.Port _
                    & "', Last_Save_Time = '" & Core.LastSaveTime _
                    & "' WHERE Device_ID = " & Core.ID
                dbCmd.CommandText = strSQL
                ' If(x, "") writes an empty string instead of Nothing when the name or address has
                ' never been set.
                dbCmd.Parameters.AddWithValue("@Device_Name", If(Core.Name, ""))
                dbCmd.Parameters.AddWithValue("@IP_Address", If(Core.IPAddress, ""))
                dbCmd.ExecuteNonQuery()

                If Core.Dirty Then
                    'Write Audit Trail (Device updated)
                    EventStr = RecordSaved_Const & "Device Name: " & Core.Name _
                        & ", IP Address: " & Core.IPAddress & ", Port: " & Core.Port
                    Call Fire_DeviceProcessing(Core.Parent, Core.Name, EventStr, EventTypeEnum.ETe_Information, 0)
                End If
                ' Cleared only after ExecuteNonQuery returns, so a failed write leaves the flag
                ' set and the next Save tries the row again.
                Core.Dirty = False
            End If
            'Save children settings
            Call Core.AdminSettings.Save()
            ' An exception from one child's Save skips the remaining children for this call and is
            ' reported as an error event.
            Call Core.BatchSettings.Save()
            Call Core.UserSettings.Save()
            Call Core.LoginModeSettings.Save()
        Catch ex As Exception
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
        Finally
            ' dbCmd is assigned only when a row write was needed; otherwise it is still Nothing
            ' here and disposal is skipped.
            If Not dbCmd Is Nothing Then
                dbCmd.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds a brand-new Device from the replies; the current instance only supplies the address,
    ''' the login credentials and event routing. After any failure the partial device is disposed
    ''' and the function falls through, returning Nothing.
    ''' </summary>
    Public Function Upload() As Device
        'Purpose: Uploads the settings of the actual device.
        ' Used when inserting a new Device (Device gets it setting from actual device)
        Dim tcpClient As TcpClient
        Dim NetStream As NetworkStream
        Dim BFstr As String
        Dim BKstr As String
        Dim BMstr As String
        Dim BWstr As String
        Dim EKstr As String
        Dim ELstr As String
        Dim EIstr As String
        Dim BNstr As String
        Dim BSstr As String
        Dim NewDevice As Device
        Try
            ' With no user name given, DeviceLogin logs in with this device's Admin #1
            ' credentials.
            Call ConnectToDevice(NetStream, tcpClient, CfgMan.LoginFunctionEnum.LFe_Setting)

            'Process BN, BS, EL, EI, BW, BK, BM, BF, EK, and CC commands
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Retrieving information...", EventTypeEnum.ETe_Information, 13)

            ' Listing queries keep their line breaks and read until a final "EN" line arrives, or
            ' until an E1 error line does. The Get*Data parsers split these replies on line feeds.
            BNstr = StreamProcess(tcpClient, NetStream, False, "BN?", "EN" & vbCrLf)
            BSstr = StreamProcess(tcpClient, NetStream, False, "BS?", "EN" & vbCrLf)
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "", EventTypeEnum.ETe_Information, 25)
            ELstr = StreamProcess(tcpClient, NetStream, False, "EL?", "EN" & vbCrLf)
            EIstr = StreamProcess(tcpClient, NetStream, False, "EI?", "EN" & vbCrLf)
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "", EventTypeEnum.ETe_Information, 25)
            BWstr = StreamProcess(tcpClient, NetStream, False, "BW?", "EN" & vbCrLf)
            BKstr = StreamProcess(tcpClient, NetStream, False, "BK?", "EN" & vbCrLf)
            BMstr = StreamProcess(tcpClient, NetStream, False, "BM?", "EN" & vbCrLf)
            BFstr = StreamProcess(tcpClient, NetStream, False, "BF?", "EN" & vbCrLf)
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "", EventTypeEnum.ETe_Information, 20)
            EKstr = StreamProcess(tcpClient, NetStream, False, "EK?", "EN" & vbCrLf)
            ' The reply to "CC 0" is not examined; only an exception from StreamProcess would
            ' abort the upload at this point.
            StreamProcess(tcpClient, NetStream, True, "CC 0")

            'Get Upload Data
            NewDevice = New Device
            ' Batch data must be parsed first. GetUserData and GetAdminData read
            ' NewDevice.BatchSettings.UserIDUse to know whether each record carries a User ID
            ' field.
            Call GetBatchData(BNstr, BSstr, NewDevice.BatchSettings)
            Call GetUserData(ELstr, EIstr, NewDevice)
            Call GetAdminData(EKstr, NewDevice)
            Call GetModeData(BWstr, BKstr, BMstr, BFstr, NewDevice)

            Return NewDevice
        Catch ex As Exception
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
            ' NewDevice is still Nothing if the failure happened before parsing began.
            If Not NewDevice Is Nothing Then
                Call NewDevice.Dispose()
            End If
        Finally
            'Cleanup
            If Not tcpClient Is Nothing Then
                tcpClient.Close()
                tcpClient = Nothing
            End If
            If Not NetStream Is Nothing Then
                NetStream.Close()
                NetStream = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Changes a user's password on the device after logging in in monitor mode with the old
    ''' password. If login reports the password as expired, the session opened before the exception
    ''' is reused and NewPassword is sent twice. Otherwise an EJ command carries the old password
    ''' and the new one twice. Only a final reply of exactly "E0" counts as success; any other reply
    ''' text is reported as the error message.
    ''' </summary>
    Public Sub ChangePassword(ByVal Username As String, ByVal UserID As String, ByVal OldPassword As String, ByVal NewPassword As String)
        Dim tcpClient As TcpClient
        Dim NetStream As NetworkStream
        Dim EventStr As String
        Dim responseStr As String
        Dim myCmd As String
        Dim PasswordExpired As Boolean
        Try
            Try
                ' tcpClient and NetStream are ByRef, so they still refer to the open session when
                ' ConnectToDevice throws after the login exchange. The expired-password path
                ' relies on that session.
                Call ConnectToDevice(NetStream, tcpClient, LoginFunctionEnum.LFe_Monitor, Username, UserID, OldPassword)
            Catch ex As Exception
                If ex.Message = PasswordExpiredMsg_Const Then
                    PasswordExpired = True
                Else
                    ' Other login failures are rethrown to the outer handler, which turns them
                    ' into an error event.
                    Throw New Exception(ex.Message)
                End If
            End Try
            If PasswordExpired Then
                ' Only the second reply is kept and checked.
                responseStr = StreamProcess(tcpClient, NetStream, True, NewPassword)
                responseStr = StreamProcess(tcpClient, NetStream, True, NewPassword)
            Else
                ' Example: old password "a1" and new "b2" give the command "EJa1,b2,b2".
                myCmd = "EJ" & OldPassword & "," & NewPassword & "," & NewPassword
                responseStr = StreamProcess(tcpClient, NetStream, True, myCmd)
            End If
            If responseStr = "E0" Then
                EventStr = "Password Change complete. User name: " _
                    & Username
                Call Fire_DeviceProcessing(Core.Parent, Core.Name, EventStr, EventTypeEnum.ETe_Success, 80)
            Else
                Call Fire_DeviceProcessing(Core.Parent, Core.Name, responseStr, EventTypeEnum.ETe_Error, 0)
            End If
        Catch ex As Exception
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
        Finally
            If Not tcpClient Is Nothing Then
                tcpClient.Close()
                tcpClient = Nothing
            End If
            If Not NetStream Is Nothing Then
                NetStream.Close()
                NetStream = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sends "BQ 0" in a setting-mode session opened with Admin #1's credentials and sorts the
    ''' reply into three outcomes. A reply starting with InvalidSetting_Const and an exact "E0" are
    ''' both reported as success with different texts; anything else is reported as an error
    ''' carrying the reply.
    ''' </summary>
    Public Sub AcknowledgeUsers()
        Dim tcpClient As TcpClient
        Dim NetStream As NetworkStream
        Dim myCmd As String
        Dim responseStr As String
        Try
            Call ConnectToDevice(NetStream, tcpClient)
            myCmd = "BQ 0"
            responseStr = StreamProcess(tcpClient, NetStream, True, myCmd)
            If responseStr.StartsWith(InvalidSetting_Const) Then
                'Info = Acknowledgement not required.
                Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Acknowledgement not required.", EventTypeEnum.ETe_Success, 80)
            ElseIf responseStr = "E0" Then
                'Info = Acknowledgement complete.
                Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Acknowledgement complete.", EventTypeEnum.ETe_Success, 80)
            Else
                'Error msg
                Call Fire_DeviceProcessing(Core.Parent, Core.Name, responseStr, EventTypeEnum.ETe_Error, 0)
            End If
        Catch ex As Exception
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
        Finally
            'Cleanup
            If Not tcpClient Is Nothing Then
                tcpClient.Close()
                tcpClient = Nothing
            End If
            If Not NetStream Is Nothing Then
                NetStream.Close()
                NetStream = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Checks that the stored address, port and Admin #1 credentials are accepted by opening a
    ''' setting-mode session and sending "CC 0". The result is reported only through events: an
    ''' Information event then a Success event, or a single Error event with the failure text. The
    ''' String return value is never assigned.
    ''' </summary>
    Public Function ConnectivityTest() As String
        Dim NetStream As NetworkStream
        Dim tcpClient As TcpClient
        Try
            'Connect to Device with admin info.
            Call ConnectToDevice(NetStream, tcpClient, LoginFunctionEnum.LFe_Setting, "", "", "")

            Call StreamProcess(tcpClient, NetStream, True, "CC 0")

            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Admin User is OK.", EventTypeEnum.ETe_Information, 0)
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Test complete.", EventTypeEnum.ETe_Success, 0)
        Catch ex As Exception
            Call Fire_DeviceProcessing(Core.Parent, Core.Name, ex.Message, EventTypeEnum.ETe_Error, 0)
        End Try
    End Function
    ''' <summary>
    ''' Disposes the four settings objects and drops Parent, after which events would be raised here
    ''' instead of being forwarded. Network sessions are local to each operation and closed there.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Core.AdminSettings Is Nothing Then
            Core.AdminSettings.Dispose()
        End If
        If Not Core.BatchSettings Is Nothing Then
            Core.BatchSettings.Dispose()
        End If
        If Not Core.LoginModeSettings Is Nothing Then
            Core.LoginModeSettings.Dispose()
        End If
        If Not Core.UserSettings Is Nothing Then
            Core.UserSettings.Dispose()
        End If
        Core.Parent = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' Runs the login exchange on a freshly connected client and returns the device's reply to the
    ''' password, which ConnectToDevice compares with "E0". With an empty Username, the credentials
    ''' of the admin with RegistrationNumber 1 replace the arguments. If no such admin exists, the
    ''' empty strings are sent as given. NetStream is assigned here (ByRef) so the caller keeps
    ''' using the same stream.
    ''' </summary>
    Private Function DeviceLogin(ByRef tcpClient As System.Net.Sockets.TcpClient _
            , ByRef NetStream As System.Net.Sockets.NetworkStream _
            , Optional ByVal LoginFunction As LoginFunctionEnum = LoginFunctionEnum.LFe_Setting _
            , Optional ByVal Username As String = "", Optional ByVal UserID As String = "" _
            , Optional ByVal Password As String = "") As String
        Dim AdminInfo As AdminData
        Dim FunctionName As String
        Dim Result As String
        Dim WelcomeStr As String
        Try
            If Username = "" Then
                For Each AdminInfo In Core.AdminSettings.AdminInfo
                    If AdminInfo.RegistrationNumber = 1 Then
                        If AdminInfo.UserName = "" Then
                            Throw New Exception("Please enter a user ID for the first Admin user.")
                        End If
                        If AdminInfo.Password = "" Then
                            Throw New Exception("Please enter a password for the first Admin user.")
                        End If
                        Username = AdminInfo.UserName
                        UserID = AdminInfo.UserID

                        ' Stored admin passwords are Base64 text of UTF-8 bytes. A value that is
                        ' not valid Base64 throws FormatException, whose message becomes the login
                        ' result and then part of ConnectToDevice's error text.
                        Dim byteArray() As Byte = Convert.FromBase64String(AdminInfo.Password)
                        Password = System.Text.Encoding.UTF8.GetString(byteArray)

                        Exit For
                    End If
                Next
            End If

            'Read the device's greeting
            Dim bytes(tcpClient.ReceiveBufferSize) As Byte
            ' The greeting is read once, taking whatever arrived in a single Read, and is only
            ' trimmed. Its content is not checked, and Result is overwritten by the next exchange.
            ' The buffer has ReceiveBufferSize + 1 elements because VB array bounds are upper
            ' bounds.
            NetStream = tcpClient.GetStream()

            NetStream.Read(bytes, 0, CInt(tcpClient.ReceiveBufferSize))
            WelcomeStr = System.Text.Encoding.ASCII.GetString(bytes)
            Result = MainMod.TrimNulls(WelcomeStr.Replace(vbCrLf, ""))

            'Determine LoginFunction
            If LoginFunction = LoginFunctionEnum.LFe_Setting Then
                FunctionName = "setting"
            Else
                FunctionName = "monitor"
            End If

            'Login to device
            Result = StreamProcess(tcpClient, NetStream, True, FunctionName)
            ' Each step sends one line and receives the reply with CR LF removed.
            Result = StreamProcess(tcpClient, NetStream, True, Username)
            ' InStr returns a position, or 0 when absent; a nonzero position converts to True, so
            ' the prompt code may appear anywhere in the reply.
            If InStr(Result, UserIDPrompt_Const) Then
                Result = StreamProcess(tcpClient, NetStream, True, UserID)
            End If
            Result = StreamProcess(tcpClient, NetStream, True, Password)
            Return Result
        Catch ex As Exception
            ' Rethrowing as a new Exception keeps only the message. ConnectToDevice relies on the
            ' message text, for example DeviceBusyErr_Const, rather than on the exception type.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends one command line and collects the reply in chunks. Reading stops when the text ends
    ''' with EndStr, or is an error line (starts with "E1" and ends with CR LF), or 10 whole seconds
    ''' have passed since the write. Example: for "BN?" with EndStr "EN"+CR LF, chunks are appended
    ''' until the last line is "EN", while an "E1 ..." reply stops after its first line. If the loop
    ''' ended on time alone, "Error Processing Data" is thrown.
    ''' </summary>
    Private Function StreamProcess(ByRef TcpClient As System.Net.Sockets.TcpClient _
        , ByRef NetStream As System.Net.Sockets.NetworkStream, ByVal StripCrLf As Boolean _
        , ByVal myCmd As String, Optional ByVal EndStr As String = vbCrLf) As String
        Dim StartTime As DateTime
        Dim byteData() As Byte
        Dim bytes() As Byte
        Dim tempstr As String
        Dim ReturnVal As String
        Try
            'Write command
            byteData = System.Text.Encoding.ASCII.GetBytes(myCmd & vbCrLf)
            NetStream.Write(byteData, 0, byteData.Length)

            ' A fresh buffer before each read keeps bytes left over from an earlier, longer chunk
            ' from being decoded again.
            ReDim bytes(CInt(TcpClient.ReceiveBufferSize))

            StartTime = Now
            tempstr = GetData(TcpClient, NetStream, bytes)
            If tempstr = DeviceBusyErr_Const Then
                Return tempstr
            End If

            'Process the rest
            Do While tempstr.EndsWith(EndStr) = False And (tempstr.StartsWith("E1") _
               And tempstr.EndsWith(vbCrLf)) = False _
               And DateDiff(DateInterval.Second, StartTime, Now) < 10
                ReDim bytes(CInt(TcpClient.ReceiveBufferSize))

                ' The 10-second limit is checked only between reads, and each GetData call may
                ' itself wait up to 10 seconds, so one exchange can take longer than 10 seconds in
                ' total.
                tempstr = tempstr & GetData(TcpClient, NetStream, bytes)
                If tempstr = DeviceBusyErr_Const Then
                    Return tempstr
                End If
            Loop

            If tempstr.EndsWith(EndStr) = False And (tempstr.StartsWith("E1") _
               And tempstr.EndsWith(vbCrLf)) = False Then
                Throw New Exception("Error Processing Data")
            End If

            ReturnVal = tempstr
            ' Stripping removes every CR LF, not just the last one, so a single-line reply "E0"+CR
            ' LF becomes "E0" for the equality checks callers make. Multi-line listings are
            ' requested with StripCrLf False.
            If StripCrLf = True Then
                ReturnVal = tempstr.Replace(vbCrLf, "")
            End If

            Return ReturnVal
        Catch ex As Exception
            ' The busy timeout from GetData passes through here as a plain Exception whose message
            ' is still DeviceBusyErr_Const.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Polls DataAvailable every 10 ms and throws DeviceBusyErr_Const once 10000 ms of sleeps have
    ''' accumulated, which is 1000 polls. It then reads whatever is available, up to
    ''' ReceiveBufferSize bytes, and returns it decoded as ASCII with nul characters trimmed.
    ''' </summary>
    Private Function GetData(ByRef TCPClient As System.Net.Sockets.TcpClient _
        , ByRef NetStream As System.Net.Sockets.NetworkStream _
        , ByRef bytes() As Byte) As String
        Dim TotalWait As Integer
        Dim SleepTime As Integer = 10

        Do While NetStream.DataAvailable <> True
            System.Threading.Thread.Sleep(SleepTime)
            TotalWait = TotalWait + SleepTime
            If TotalWait >= 10000 Then
                Throw New Exception(DeviceBusyErr_Const)
            End If
        Loop
        NetStream.Read(bytes, 0, CInt(TCPClient.ReceiveBufferSize))
        Return MainMod.TrimNulls(System.Text.Encoding.ASCII.GetString(bytes))
    End Function

    ''' <summary>
    ''' Opens a TCP session and logs in, retrying under two separate budgets. A busy result sleeps
    ''' 100 ms and retries until 10000 ms of sleeps have accumulated (100 retries). Any other result
    ''' counts as one attempt, and the loop repeats only while the result starts with
    ''' UserLoggedIn_Const, for at most three attempts. Example: a first reply of "E0" makes
    ''' RetryCnt 1 and ends the loop. On success both objects stay open for the caller to use and
    ''' close.
    ''' </summary>
    Private Sub ConnectToDevice(ByRef NetStream As System.Net.Sockets.NetworkStream, ByRef tcpClient As System.Net.Sockets.TcpClient, _
                        Optional ByVal LoginFunction As LoginFunctionEnum = LoginFunctionEnum.LFe_Setting, _
                        Optional ByVal Username As String = "", Optional ByVal UserID As String = "", _
                        Optional ByVal Password As String = "")
        Dim ResultStr As String
        Dim RetryCnt As Integer
        Dim NetWorkErrCnt As Integer
        Dim RetryDelay As Integer = 100
        Dim ErrorStr As String
        Try
            Do
                ' Closing the previous objects before each attempt means a retry never leaves an
                ' earlier session open.
                If Not tcpClient Is Nothing Then
                    tcpClient.Close()
                End If
                If Not NetStream Is Nothing Then
                    NetStream.Close()
                End If

                tcpClient = New TcpClient
                ' Progress events are raised only on the first pass, so retries do not repeat
                ' them.
                If NetWorkErrCnt = 0 And RetryCnt = 0 Then
                    'Connect
                    Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Connecting to device...", EventTypeEnum.ETe_Information, 1)
                End If
                tcpClient.Connect(Core.IPAddress, CInt(Core.Port))

                If NetWorkErrCnt = 0 And RetryCnt = 0 Then
                    'Login with authorized Admin
                    Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Authenticating administrator...", EventTypeEnum.ETe_Information, 13)
                End If
                ' Exceptions from the login exchange, including the busy timeout and socket errors
                ' after Connect, become ResultStr here so the retry rules below can inspect their
                ' message. Only Connect itself raises a SocketException to the outer handler.
                Try
                    ResultStr = DeviceLogin(tcpClient, NetStream, LoginFunction, Username, UserID, Password)
                Catch ex As Exception
                    ResultStr = ex.Message
                End Try

                If ResultStr = DeviceBusyErr_Const Then
                    System.Threading.Thread.Sleep(RetryDelay)
                    NetWorkErrCnt = NetWorkErrCnt + RetryDelay
                    If NetWorkErrCnt >= 10000 Then
                        Throw New Exception("Error logging on to device.")
                    End If
                Else
                    RetryCnt = RetryCnt + 1
                    If RetryCnt >= 3 Then
                        Exit Do
                    End If
                End If
            Loop While ResultStr = DeviceBusyErr_Const Or ResultStr.StartsWith(UserLoggedIn_Const)

            If ResultStr <> "E0" Then
                ErrorStr = "Error - "
                If ResultStr.StartsWith(InvalidUser_Const) Then
                    ErrorStr = ErrorStr & "Please verify that the User name and User ID are correct and another user is not logged in. " _
                        & ResultStr

                ElseIf ResultStr.StartsWith(NoAdmins_Const) Then
                    ErrorStr = ErrorStr & "Please verify that Admin #1 is setup on the device. " _
                        & ResultStr

                ElseIf ResultStr.StartsWith(PasswordExpired_Const) Then
                    ' The expired case replaces the "Error - " text rather than appending to it,
                    ' so ChangePassword can match the message exactly.
                    ErrorStr = PasswordExpiredMsg_Const
                Else
                    ErrorStr = ErrorStr & ResultStr
                End If
                ' Any final result other than "E0" becomes an exception whose hint is chosen by
                ' reply prefix, followed by the raw reply.
                Throw New Exception(ErrorStr)
            End If
        Catch ex As System.Net.Sockets.SocketException
            ' Socket messages are matched as exact text against ConnectMsg_Const and
            ' InvalidPort_Const to add an address or port hint. Any other socket message gets only
            ' "Error - " prefixed. Other exception types thrown above pass through without this
            ' handler.
            ErrorStr = "Error - "
            If ex.Message = ConnectMsg_Const Then
                ErrorStr = ErrorStr & "Please verify that the IP Address is correct. "
            ElseIf ex.Message = InvalidPort_Const Then
                ErrorStr = ErrorStr & "Please verify that the Port is correct. "
            End If
            Throw New Exception(ErrorStr & ex.Message)
        End Try
    End Sub

    Private Sub GetBatchData(ByVal BNstr As String, ByVal BSstr As String _
            , ByRef MyBatch As SelsaVia.BatchSettings)
        Dim InfoN() As String
        Dim InfoS() As String
        Dim ReturnedData() As String
        If BNstr <> "" Then
            'Remove BN? from string.
            BNstr = BNstr.Replace(vbCr, "")
            InfoN = BNstr.Split(New Char() {vbLf})
            InfoN(1) = InfoN(1).Substring(2)
            'Set Batch Tab values
            ReturnedData = InfoN(1).Split(New Char() {","})
            ' BN fields in order: UserIDUse, AutoLogout, ScreenChangeOnLogout, each upper-cased
            ' before conversion.
            MyBatch.UserIDUse = CfgMan.TextToUseNotEnum(UCase(ReturnedData(0)))
            MyBatch.AutoLogout = CfgMan.TextToAutoLogoutEnum(UCase(ReturnedData(1)))
            MyBatch.ScreenChangeOnLogout = CfgMan.TextToOnOffEnum(UCase(ReturnedData(2)))
        End If
        If BSstr <> "" Then
            'Remove BS? from string.
            BSstr = BSstr.Replace(vbCr, "")
            InfoS = BSstr.Split(New Char() {vbLf})
            InfoS(1) = InfoS(1).Substring(2)
            'Set E-Sign Tab values
            ReturnedData = InfoS(1).Split(New Char() {","})
            ' The BS fields after EsignUse are read only when e-sign is in use, and the third one
            ' only when UserIDUse is Use. Otherwise EsignOnStop and EsignUserIDUse keep their
            ' previous values.
            MyBatch.EsignUse = CfgMan.TextToUseNotEnum(UCase(ReturnedData(0)))
            If MyBatch.EsignUse = CfgMan.UseNotEnum.UNe_Use Then
                If MyBatch.UserIDUse = CfgMan.UseNotEnum.UNe_Use Then
                    MyBatch.EsignOnStop = CfgMan.TextToOnOffEnum(UCase(ReturnedData(1)))
                    MyBatch.EsignUserIDUse = CfgMan.TextToUseNotEnum(UCase(ReturnedData(2)))
                Else
                    MyBatch.EsignOnStop = CfgMan.TextToOnOffEnum(UCase(ReturnedData(1)))
                End If
            End If
        End If
    End Sub
    Private Sub GetUserData(ByVal ELstr As String, ByVal EIstr As String, ByRef MyDevice As Device)
        Dim UserCounter As Integer = 0
        'Remove EL? and EI? from string.
        ELstr = ELstr.Replace(vbCr, "")
        EIstr = EIstr.Replace(vbCr, "")
        Dim LstrAry() As String = ELstr.Split(New Char() {vbLf})
        Dim IstrAry() As String = EIstr.Split(New Char() {vbLf})
        Dim ReturnedData() As String
        'Gets the EL and EI data
        For I As Integer = 1 To LstrAry.Length - 3
            LstrAry(I) = LstrAry(I).Substring(2)
            ReturnedData = LstrAry(I).Split(New Char() {","})
            With MyDevice.UserSettings
                ReDim Preserve .UserInfo(UserCounter)
            End With
            Call FillUserData(MyDevice.UserSettings.UserInfo(UserCounter), ReturnedData, MyDevice.BatchSettings.UserIDUse)
            UserCounter = UserCounter + 1
        Next I
        'Set EI (calibration setting)
        For J As Integer = 0 To MyDevice.UserSettings.UserInfo.Length - 1
            MyDevice.UserSettings.UserInfo(J).CalibrationSetting = CfgMan.UseNotEnum.UNe_Not
        Next J

        For X As Integer = 1 To IstrAry.Length - 3
            IstrAry(X) = IstrAry(X).Substring(2)
            ReturnedData = IstrAry(X).Split(New Char() {","})
            For Y As Integer = 0 To MyDevice.UserSettings.UserInfo.Length - 1
                ' EI lines are matched to users by registration number (field 0) rather than by
                ' position, and only the first match is updated.
                If MyDevice.UserSettings.UserInfo(Y).RegistrationNumber = CInt(ReturnedData(0)) Then
                    MyDevice.UserSettings.UserInfo(Y).CalibrationSetting = CfgMan.TextToUseNotEnum(UCase(ReturnedData(1)))
                    Exit For
                End If
            Next
        Next X
    End Sub
    ''' <summary>
    ''' Fills one user record from EL fields; fewer than three fields marks an unused slot, reset to
    ''' Off with LoginMode 1. With User IDs in use the fields are registration, method, name, ID, an
    ''' unread field, expiry and mode, so expiry is index 5 and mode index 6. Without User IDs
    ''' everything after the name shifts down one, giving indexes 4 and 5, and UserID is left
    ''' unchanged. The unread field sits where DownloadToDevice writes "*".
    ''' </summary>
    Private Sub FillUserData(ByRef MyUserData As UserData, ByVal ELstr() As String _
        , ByVal IDused As CfgMan.UseNotEnum)
        MyUserData.RegistrationNumber = CInt(ELstr(0))

        If ELstr.Length < 3 Then
            'Not used
            MyUserData.LoginMethod = CfgMan.LoginMethodEnum.LMe_Off
            MyUserData.UserName = ""
            MyUserData.UserID = ""
            MyUserData.CalibrationSetting = CfgMan.UseNotEnum.UNe_Not
            MyUserData.LoginMode = 1
        Else
            MyUserData.LoginMethod = CfgMan.TextToLoginMethodEnum(ELstr(1))
            MyUserData.UserName = ELstr(2).Trim
            If IDused = CfgMan.UseNotEnum.UNe_Use Then
                MyUserData.UserID = ELstr(3).Trim
                MyUserData.PasswordExpire = CfgMan.TextToPasswordExpireEnum(UCase(ELstr(5)))
                MyUserData.LoginMode = CInt(ELstr(6))
            Else
                MyUserData.PasswordExpire = CfgMan.TextToPasswordExpireEnum(UCase(ELstr(4)))
                MyUserData.LoginMode = CInt(ELstr(5))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds AdminSettings.AdminInfo from the EK listing, using the same line range (1 to Length −
    ''' 3) and two-character prefix removal as GetUserData. Each line becomes one entry in reply
    ''' order, and the User ID layout follows the already-parsed BatchSettings.UserIDUse.
    ''' </summary>
    Private Sub GetAdminData(ByVal EKstr As String, ByRef MyDevice As Device)
        'Remove EK? from string.
        EKstr = EKstr.Replace(vbCr, "")
        Dim ReturnedData() As String = EKstr.Split(New Char() {vbLf})
        Dim AdminCounter As Integer = 0

        For I As Integer = 1 To ReturnedData.Length - 3
            With MyDevice.AdminSettings
                ReDim Preserve .AdminInfo(AdminCounter)
            End With
            ReturnedData(I) = ReturnedData(I).Substring(2)
            FillAdminData(MyDevice.AdminSettings.AdminInfo(AdminCounter), ReturnedData(I).Split(New Char() {","}), MyDevice.BatchSettings.UserIDUse)
            AdminCounter = AdminCounter + 1
        Next I
    End Sub
    ''' <summary>
    ''' Uses the same field layout as FillUserData but has no login-mode field. Password is cleared
    ''' only for unused slots; for a filled record, the field where downloads send "*" is not read,
    ''' so the record keeps whatever Password it already had.
    ''' </summary>
    Private Sub FillAdminData(ByRef MyAdminData As AdminData, ByVal EKstr() As String _
        , ByVal IDused As CfgMan.UseNotEnum)
        MyAdminData.RegistrationNumber = CInt(EKstr(0))

        If EKstr.Length < 3 Then
            'Not used
            MyAdminData.LoginMethod = CfgMan.LoginMethodEnum.LMe_Off
            MyAdminData.UserID = ""
            MyAdminData.UserName = ""
            MyAdminData.Password = ""
            MyAdminData.PasswordExpire = CfgMan.PasswordExpireEnum.PEe_Off
        Else
            MyAdminData.LoginMethod = CfgMan.TextToLoginMethodEnum(UCase(EKstr(1)))
            MyAdminData.UserName = Trim(EKstr(2))
            If IDused = CfgMan.UseNotEnum.UNe_Use Then
                MyAdminData.UserID = Trim(EKstr(3))
                MyAdminData.PasswordExpire = CfgMan.TextToPasswordExpireEnum(UCase(EKstr(5)))
            Else
                MyAdminData.PasswordExpire = CfgMan.TextToPasswordExpireEnum(UCase(EKstr(4)))
            End If
        End If
    End Sub
    Private Sub GetModeData(ByVal BWstr As String, ByVal BKstr As String, ByVal BMstr As String _
        , ByVal BFstr As String, ByRef MyDevice As Device)
        Dim ModeCounter As Integer = 0
        'Remove BW?, BK?, BM?, BF?  from string.
        BWstr = BWstr.Replace(vbCr, "")
        BKstr = BKstr.Replace(vbCr, "")
        BMstr = BMstr.Replace(vbCr, "")
        BFstr = BFstr.Replace(vbCr, "")
        Dim BWstrAry() As String = BWstr.Split(New Char() {vbLf})
        Dim BKstrAry() As String = BKstr.Split(New Char() {vbLf})
        Dim BMstrAry() As String = BMstr.Split(New Char() {vbLf})
        Dim BFstrAry() As String = BFstr.Split(New Char() {vbLf})
        'Determine if the number of login modes are the same in all 4 strings.
        If BWstrAry.Length = BKstrAry.Length And BWstrAry.Length = BMstrAry.Length _
        And BWstrAry.Length = BFstrAry.Length Then

            For I As Integer = 1 To BWstrAry.Length - 3
                ' Substring(2) drops the first two characters of each line, as the other parsers
                ' do.
                BWstrAry(I) = BWstrAry(I).Substring(2)
                BKstrAry(I) = BKstrAry(I).Substring(2)
                BMstrAry(I) = BMstrAry(I).Substring(2)
                BFstrAry(I) = BFstrAry(I).Substring(2)
                With MyDevice.LoginModeSettings
                    ReDim Preserve .LoginModeInfo(ModeCounter)
                End With
                FillModeData(MyDevice.LoginModeSettings.LoginModeInfo(ModeCounter) _
                    , BWstrAry(I).Split(New Char() {","}) _
                    , BKstrAry(I).Split(New Char() {","}) _
                    , BMstrAry(I).Split(New Char() {","}) _
                    , BFstrAry(I).Split(New Char() {","}))
                ModeCounter = ModeCounter + 1
            Next I
        Else
            'Mismatch
            Throw New Exception("An unexpected error was encountered retrieving " _
                & "data from this device.")
        End If
    End Sub
    ''' <summary>
    ''' Field positions mirror the download commands. BW gives mode and sign authority. BK gives
    ''' mode, then the Start, Stop, Menu, User and Enter keys. BM gives mode, alarm acknowledge and
    ''' media eject, and BF gives mode followed by eight function settings. Index 0 of BK, BM and BF
    ''' is not read. A line with fewer fields than these throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub FillModeData(ByRef MyModeData As ModeData, ByVal BWstr() As String _
        , ByVal BKstr() As String, ByVal BMstr() As String, ByVal BFstr() As String)
        MyModeData.LoginMode = CInt(BWstr(0))
        MyModeData.SignAuthority = CfgMan.TextToSignAuthorityEnum(BWstr(1))
        MyModeData.StartKey = CfgMan.TextToFreeLockEnum(BKstr(1))
        MyModeData.StopKey = CfgMan.TextToFreeLockEnum(BKstr(2))
        MyModeData.MenuKey = CfgMan.TextToFreeLockEnum(BKstr(3))
        MyModeData.UserKey = CfgMan.TextToFreeLockEnum(BKstr(4))
        MyModeData.EnterKey = CfgMan.TextToFreeLockEnum(BKstr(5))
        MyModeData.AlarmAck = CfgMan.TextToFreeLockEnum(BMstr(1))
        MyModeData.MediaEject = CfgMan.TextToFreeLockEnum(BMstr(2))
        MyModeData.Batch = CfgMan.TextToFreeLockEnum(BFstr(1))
        MyModeData.Message = CfgMan.TextToFreeLockEnum(BFstr(2))
        MyModeData.Snapshot = CfgMan.TextToFreeLockEnum(BFstr(3))
        MyModeData.Math = CfgMan.TextToFreeLockEnum(BFstr(4))
        MyModeData.SaveData = CfgMan.TextToFreeLockEnum(BFstr(5))
        MyModeData.LoadData = CfgMan.TextToFreeLockEnum(BFstr(6))
        MyModeData.Email = CfgMan.TextToFreeLockEnum(BFstr(7))
        MyModeData.Other = CfgMan.TextToFreeLockEnum(BFstr(8))
    End Sub

    ''' <summary>
    ''' Sends DownloadSettings (this device's own settings or a master's) to this device's address
    ''' in phases: mode check, batch, admins, login modes, users, then a final store command. The
    ''' connection and every re-login use this device's address and Admin #1 credentials, not those
    ''' of DownloadSettings. DownloadType Pending limits each phase to entries marked
    ''' PendingDownload; any other value sends everything. A failure after the batch store tries to
    ''' restore the earlier batch settings before rethrowing.
    ''' </summary>
    Private Sub DownloadToDevice(ByVal DownloadSettings As SelsaVia.Device, ByVal DownloadType As DownloadTypeEnum, ByVal DownloadAdmin As Boolean)
        Dim doDownload As Boolean = False
        Dim BWstr As String
        Dim BKstr As String
        Dim BMstr As String
        Dim BFstr As String
        Dim ELstr As String
        Dim EIstr As String
        Dim i As Integer
        Dim batchChanged As Boolean
        Dim Downloaded As Boolean
        Dim ModeCounter As Integer
        Dim tcpClient As TcpClient
        Dim NetStream As NetworkStream
        Dim responseStr As String
        Dim CmdResponse As String
        Dim RetryCnt As Integer
        Dim SleepMS As Integer = 100
        Dim NetWorkErrCnt As Integer
        Dim MyBatch As SelsaVia.BatchSettings
        Dim TempBatch As SelsaVia.BatchSettings
        Try
            Call ConnectToDevice(NetStream, tcpClient)

            ' "EE SYS" is tried first; a reply containing "E1 151" marks the source as sampling,
            ' and "EE ENG" is sent instead. Whichever reply comes last must be exactly "E0". While
            ' sampling, the batch and login-mode phases are skipped and only admins and users are
            ' written.
            responseStr = StreamProcess(tcpClient, NetStream, True, "EE SYS")
            If InStr(responseStr, "E1 151") Then
                ' SetDeviceSettings later reads this flag from the same source object to decide
                ' which sections to copy.
                DownloadSettings.SamplingData = True
                Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Device is currently sampling data.  Admin and User settings will be downloaded.", EventTypeEnum.ETe_Information, 1)
                responseStr = StreamProcess(tcpClient, NetStream, True, "EE ENG")
            Else
                DownloadSettings.SamplingData = False
            End If

            If responseStr <> "E0" Then
                Throw New Exception(responseStr)
            End If

            If Not DownloadSettings.SamplingData Then
                'Write and check BN command
                'Determine if batch content is to be downloaded
                doDownload = False
                If DownloadType = CfgMan.DownloadTypeEnum.DTe_Pending Then
                    If DownloadSettings.BatchSettings.PendingDownload Then
                        doDownload = True
                    End If
                Else
                    doDownload = True
                End If
                If doDownload Then
                    Downloaded = True
                    CmdResponse = StreamProcess(tcpClient, NetStream, False, "BN?")
                    'Get current batch settings (restored if the download fails)
                    TempBatch = New BatchSettings
                    ' Passing "" for BS makes GetBatchData read only BN. TempBatch then holds the
                    ' device's current UserIDUse, AutoLogout and ScreenChangeOnLogout, which the
                    ' Catch block writes back.
                    Call GetBatchData(CmdResponse, "", TempBatch)

                    ' "BN " followed by the three batch values, comma separated, in the order
                    ' GetBatchData reads them.
                    CmdResponse = "BN "
                    CmdResponse = CmdResponse & CfgMan.UseNotEnumToText(DownloadSettings.BatchSettings.UserIDUse) & ","
                    CmdResponse = CmdResponse & CfgMan.AutoLogoutEnumToText(DownloadSettings.BatchSettings.AutoLogout) & ","
                    CmdResponse = CmdResponse & CfgMan.OnOffEnumToText(DownloadSettings.BatchSettings.ScreenChangeOnLogout)
                    responseStr = StreamProcess(tcpClient, NetStream, True, CmdResponse)
                    If responseStr <> "E0" Then
                        responseStr = "Error (Batch) - " & responseStr
                        Throw New Exception(responseStr)
                    End If

                    'Store changes command
                    responseStr = StreamProcess(tcpClient, NetStream, True, "YE STORE")
                    If responseStr <> "E0" Then
                        Throw New Exception(responseStr)
                    End If

                    'Write and check BS command
                    batchChanged = True
                    ' From here on a failure triggers restoration, because BN has already been
                    ' stored. The loop drops the session, logs in again from scratch and repeats
                    ' "EE SYS" before BS is sent. Busy results sleep 100 ms up to 10000 ms in
                    ' total, and other non-"E0" results get three attempts. This "EE SYS" reply is
                    ' not checked for "E1 151".
                    responseStr = ""
                    NetWorkErrCnt = 0
                    RetryCnt = 0
                    While responseStr <> "E0"
                        tcpClient.Close()
                        NetStream.Close()
                        tcpClient = New TcpClient
                        tcpClient.Connect(Core.IPAddress, CInt(Core.Port))

                        responseStr = DeviceLogin(tcpClient, NetStream)
                        If responseStr = "E0" Then
                            responseStr = StreamProcess(tcpClient, NetStream, True, "EE SYS")
                        End If
                        If responseStr = DeviceBusyErr_Const Then
                            System.Threading.Thread.Sleep(SleepMS)
                            NetWorkErrCnt = NetWorkErrCnt + SleepMS
                            If NetWorkErrCnt >= 10000 Then
                                Throw New Exception("Error logging on to device.")
                            End If
                        Else
                            RetryCnt = RetryCnt + 1
                            If RetryCnt >= 3 Then
                                Throw New Exception("Error - " & responseStr)
                            End If
                        End If
                    End While
                    ' BS always sends all three e-sign values, whereas the parser reads the later
                    ' ones only conditionally.
                    CmdResponse = "BS "
                    CmdResponse = CmdResponse & CfgMan.UseNotEnumToText(DownloadSettings.BatchSettings.EsignUse) & ","
                    CmdResponse = CmdResponse & CfgMan.OnOffEnumToText(DownloadSettings.BatchSettings.EsignOnStop) & ","
                    CmdResponse = CmdResponse & CfgMan.UseNotEnumToText(DownloadSettings.BatchSettings.EsignUserIDUse)
                    responseStr = StreamProcess(tcpClient, NetStream, True, CmdResponse)
                    If responseStr <> "E0" Then
                        responseStr = "Error (Batch) - " & responseStr
                        Throw New Exception(responseStr)
                    End If
                End If
                If Downloaded Then
                    Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Batch information downloaded.", EventTypeEnum.ETe_Information, 1)
                End If
                ' Lets the Windows Forms message loop process pending messages so the interface
                ' can update during this blocking call.
                System.Windows.Forms.Application.DoEvents()
            End If

            ' In Pending mode an admin needs PendingDownload. In either mode, the admin with
            ' RegistrationNumber 1 is sent only when DownloadAdmin is True. Example: Full mode
            ' with DownloadAdmin False sends every admin except registration 1.
            With DownloadSettings.AdminSettings
                Downloaded = False
                For AdminCounter As Integer = 0 To .AdminInfo.Length - 1
                    doDownload = False
                    If DownloadType = CfgMan.DownloadTypeEnum.DTe_Pending Then
                        If .AdminInfo(AdminCounter).PendingDownload Then
                            If .AdminInfo(AdminCounter).RegistrationNumber = 1 Then
                                If DownloadAdmin Then
                                    doDownload = True
                                End If
                            Else
                                doDownload = True
                            End If
                        End If
                    Else
                        If .AdminInfo(AdminCounter).RegistrationNumber = 1 Then
                            If DownloadAdmin Then
                                doDownload = True
                            End If
                        Else
                            doDownload = True
                        End If
                    End If
                    If doDownload Then
                        Downloaded = True
                        'Get current batch settings (used to determine if userID is used in all other commands)
                        If MyBatch Is Nothing Then
                            ' BN is queried once, before the first admin is sent, so the User ID
                            ' decision follows the device's current setting, including a BN value
                            ' just written in the batch phase.
                            CmdResponse = StreamProcess(tcpClient, NetStream, False, "BN?")
                            MyBatch = New BatchSettings
                            Call GetBatchData(CmdResponse, "", MyBatch)
                        End If

                        'Write and check EK command
                        CmdResponse = "EK "
                        ' EK layout: registration, method and name, then the User ID only when the
                        ' device uses IDs, with a single space sent for an empty ID. "*" and the
                        ' password expiry follow. Example with IDs in use and no ID: "EK
                        ' 2,<method>,<name>, ,*,<expiry>".
                        CmdResponse = CmdResponse & .AdminInfo(AdminCounter).RegistrationNumber & ","
                        CmdResponse = CmdResponse & CfgMan.LoginMethodEnumToText(.AdminInfo(AdminCounter).LoginMethod) & ","
                        CmdResponse = CmdResponse & .AdminInfo(AdminCounter).UserName & ","
                        If MyBatch.UserIDUse = CfgMan.UseNotEnum.UNe_Use Then
                            If .AdminInfo(AdminCounter).UserID = "" Then
                                CmdResponse = CmdResponse & " ,"
                            Else
                                CmdResponse = CmdResponse & .AdminInfo(AdminCounter).UserID & ","
                            End If
                        End If
                        CmdResponse = CmdResponse & "*,"
                        CmdResponse = CmdResponse & CfgMan.PasswordExpireEnumToText(.AdminInfo(AdminCounter).PasswordExpire)
                        responseStr = StreamProcess(tcpClient, NetStream, True, CmdResponse)
                        If responseStr <> "E0" Then
                            If responseStr.StartsWith(DownloadAdmin1Sampling_Const) _
                            And DownloadSettings.SamplingData Then
                                ' AdminCounter + 1 is the position in the array, not the
                                ' registration number. The sampling-specific text is used only
                                ' when the reply has the DownloadAdmin1Sampling_Const prefix and
                                ' the device was found sampling.
                                responseStr = "Error (Admin " & AdminCounter + 1 _
                                    & ") - Cannot download Admin 1 while device is sampling data. " _
                                    & responseStr
                            Else
                                responseStr = "Error (Admin " & AdminCounter + 1 & ") - " & responseStr
                            End If
                            Throw New Exception(responseStr)
                        End If
                    End If
                Next
            End With
            'Cleanup
            MyBatch = Nothing

            If Downloaded Then
                Call Fire_DeviceProcessing(Core.Parent, Core.Name _
                    , "Admin information downloaded.", EventTypeEnum.ETe_Information, 25)
            End If

            If Not DownloadSettings.SamplingData Then
                'Write and check BW, BK, BM, and BF commands
                With DownloadSettings.LoginModeSettings
                    Downloaded = False
                    ' Each login mode produces four commands (BW, BK, BM, BF), each keyed by the
                    ' mode's LoginMode number and each required to return "E0". Error texts use
                    ' ModeCounter + 1, the array position.
                    For ModeCounter = 0 To .LoginModeInfo.Length - 1
                        doDownload = False
                        If DownloadType = CfgMan.DownloadTypeEnum.DTe_Pending Then
                            If .LoginModeInfo(ModeCounter).PendingDownload Then
                                doDownload = True
                            End If
                        Else
                            doDownload = True
                        End If
                        If doDownload Then
                            Downloaded = True
                            ' BWstr
                            BWstr = "BW "
                            BWstr = BWstr & .LoginModeInfo(ModeCounter).LoginMode & ","
                            BWstr = BWstr & CfgMan.SignAuthorityEnumToText(.LoginModeInfo(ModeCounter).SignAuthority)
                            responseStr = StreamProcess(tcpClient, NetStream, True, BWstr)
                            If responseStr <> "E0" Then
                                responseStr = "Error (Login Mode " & ModeCounter + 1 & ") - " & responseStr
                                Throw New Exception(responseStr)
                            End If

                            'BKstr
                            BKstr = "BK "
                            BKstr = BKstr & .LoginModeInfo(ModeCounter).LoginMode & ","
                            BKstr = BKstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).StartKey) & ","
                            BKstr = BKstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).StopKey) & ","
                            BKstr = BKstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).MenuKey) & ","
                            BKstr = BKstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).UserKey) & ","
                            BKstr = BKstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).EnterKey)
                            responseStr = StreamProcess(tcpClient, NetStream, True, BKstr)
                            If responseStr <> "E0" Then
                                responseStr = "Error (Login Mode " & ModeCounter + 1 & ") - " & responseStr
                                Throw New Exception(responseStr)
                            End If

                            'BMstr 
                            BMstr = "BM " & .LoginModeInfo(ModeCounter).LoginMode & ","
                            BMstr = BMstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).AlarmAck) & ","
                            BMstr = BMstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).MediaEject)
                            responseStr = StreamProcess(tcpClient, NetStream, True, BMstr)
                            If responseStr <> "E0" Then
                                responseStr = "Error (Login Mode " & ModeCounter + 1 & ") - " & responseStr
                                Throw New Exception(responseStr)
                            End If

                            'BFstr
                            BFstr = "BF " & .LoginModeInfo(ModeCounter).LoginMode & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).Batch) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).Message) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).Snapshot) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).Math) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).SaveData) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).LoadData) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).Email) & ","
                            BFstr = BFstr & CfgMan.FreeLockEnumToText(.LoginModeInfo(ModeCounter).Other)
                            responseStr = StreamProcess(tcpClient, NetStream, True, BFstr)
                            If responseStr <> "E0" Then
                                responseStr = "Error (Login Mode " & ModeCounter + 1 & ") - " & responseStr
                                Throw New Exception(responseStr)
                            End If
                        End If
                    Next
                End With
                If Downloaded Then
                    Call Fire_DeviceProcessing(Core.Parent, Core.Name _
                        , "Login mode information downloaded.", EventTypeEnum.ETe_Information, 25)
                End If
            End If

            With DownloadSettings.UserSettings
                Downloaded = False
                ' Pending mode sends only users marked PendingDownload; any other mode sends all
                ' users. This phase runs whether or not the device is sampling.
                For I = 0 To .UserInfo.Length - 1
                    doDownload = False
                    If DownloadType = CfgMan.DownloadTypeEnum.DTe_Pending Then
                        If .UserInfo(I).PendingDownload Then
                            doDownload = True
                        End If
                    Else
                        doDownload = True
                    End If
                    If doDownload Then
                        Downloaded = True
                        'Get current batch settings (used to determine if userID is used in all other commands)
                        If MyBatch Is Nothing Then
                            ' MyBatch was set to Nothing after the admin phase, so BN is queried
                            ' again for the first user sent.
                            CmdResponse = StreamProcess(tcpClient, NetStream, False, "BN?")
                            MyBatch = New BatchSettings
                            Call GetBatchData(CmdResponse, "", MyBatch)
                        End If

                        ' ELstr
                        ELstr = "EL " & .UserInfo(I).RegistrationNumber & ","
                        ELstr = ELstr & CfgMan.LoginMethodEnumToText(.UserInfo(I).LoginMethod) & ","
                        ELstr = ELstr & .UserInfo(I).UserName & ","
                        If MyBatch.UserIDUse = CfgMan.UseNotEnum.UNe_Use Then
                            If .UserInfo(I).UserID = "" Then
                                ELstr = ELstr & " ,"
                            Else
                                ELstr = ELstr & .UserInfo(I).UserID & ","
                            End If
                        End If
                        ELstr = ELstr & "*,"
                        ELstr = ELstr & CfgMan.PasswordExpireEnumToText(.UserInfo(I).PasswordExpire) & ","
                        ELstr = ELstr & .UserInfo(I).LoginMode
                        responseStr = StreamProcess(tcpClient, NetStream, True, ELstr)
                        If responseStr <> "E0" Then
                            responseStr = "Error (User " & I + 1 & ") - " & responseStr
                            Throw New Exception(responseStr)
                        End If

                        ' EI (calibration) is sent only for users whose LoginMethod is not Off.
                        If .UserInfo(I).LoginMethod <> CfgMan.LoginMethodEnum.LMe_Off Then
                            'EIstr
                            EIstr = "EI " & .UserInfo(I).RegistrationNumber & ","
                            EIstr = EIstr & CfgMan.UseNotEnumToText(.UserInfo(I).CalibrationSetting)
                            responseStr = StreamProcess(tcpClient, NetStream, True, EIstr)
                            If responseStr <> "E0" Then
                                responseStr = "Error (User " & I + 1 & ") - " & responseStr
                                Throw New Exception(responseStr)
                            End If
                        End If
                    End If
                Next
            End With
            If Downloaded Then
                Call Fire_DeviceProcessing(Core.Parent, Core.Name _
                    , "User information downloaded.", EventTypeEnum.ETe_Information, 24)
            End If

            ' The closing store command depends on whether the device is sampling: "BE STORE" when
            ' it is, "YE STORE" otherwise. Its reply must be "E0" before completion is reported.
            If DownloadSettings.SamplingData Then
                responseStr = StreamProcess(tcpClient, NetStream, True, "BE STORE")
            Else
                responseStr = StreamProcess(tcpClient, NetStream, True, "YE STORE")
            End If
            If responseStr <> "E0" Then
                Throw New Exception(responseStr)
            End If

            Call Fire_DeviceProcessing(Core.Parent, Core.Name, "Download complete.", EventTypeEnum.ETe_Success, 1)
        Catch ex As Exception
            'Undo any changes
            If batchChanged Then
                ' Runs only once BN has been stored. "YE ABORT" is sent on the current session,
                ' and a new session is built with the same retry rules used before BS. TempBatch's
                ' values are then written back as BN and stored, with those replies left
                ' unchecked. An exception raised during this restoration leaves the block in place
                ' of the original error.
                responseStr = StreamProcess(tcpClient, NetStream, True, "YE ABORT")
                NetWorkErrCnt = 0
                responseStr = ""
                RetryCnt = 0
                While responseStr <> "E0"
                    tcpClient.Close()
                    NetStream.Close()
                    tcpClient = New TcpClient
                    tcpClient.Connect(Core.IPAddress, CInt(Core.Port))

                    responseStr = DeviceLogin(tcpClient, NetStream)
                    If responseStr = "E0" Then
                        responseStr = StreamProcess(tcpClient, NetStream, True, "EE SYS")
                    End If
                    If responseStr = DeviceBusyErr_Const Then
                        System.Threading.Thread.Sleep(SleepMS)
                        NetWorkErrCnt = NetWorkErrCnt + SleepMS
                        If NetWorkErrCnt >= 10000 Then
                            Throw New Exception("Error logging on to device.")
                        End If
                    Else
                        RetryCnt = RetryCnt + 1
                        If RetryCnt >= 3 Then
                            Throw New Exception("Error - " & responseStr)
                        End If
                    End If
                End While
                CmdResponse = "BN "
                CmdResponse = CmdResponse & CfgMan.UseNotEnumToText(TempBatch.UserIDUse) & ","
                CmdResponse = CmdResponse & CfgMan.AutoLogoutEnumToText(TempBatch.AutoLogout) & ","
                CmdResponse = CmdResponse & CfgMan.OnOffEnumToText(TempBatch.ScreenChangeOnLogout)
                responseStr = StreamProcess(tcpClient, NetStream, True, CmdResponse)
                responseStr = StreamProcess(tcpClient, NetStream, True, "YE STORE")
            End If
            ' The original error is rethrown as a new Exception carrying only its message, which
            ' Download reports as an error event.
            Throw New Exception(ex.Message)
        Finally
            'Cleanup
            If Not tcpClient Is Nothing Then
                tcpClient.Close()
                tcpClient = Nothing
            End If
            If Not NetStream Is Nothing Then
                NetStream.Close()
                NetStream = Nothing
            End If
            ' TempBatch exists only if the batch phase ran; MyBatch here refers only to the
            ' instance created in the user phase, if any.
            If Not TempBatch Is Nothing Then
                TempBatch.Dispose()
            End If
            If Not MyBatch Is Nothing Then
                MyBatch.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Stamps LastDownloadTime with Now and writes it to the Device row. The date is concatenated
    ''' into the SQL text, so it is converted to text with the current culture's default date
    ''' format.
    ''' </summary>
    Private Sub SetDownloadTime()
        'Set Last Download Time
        Dim strSQL As String
        Dim dbCmd As OleDb.OleDbCommand
        Try
            dbCmd = CfgMgr.CreateCmd
            Core.LastDownloadTime = Now
            strSQL = "UPDATE Device SET Last_Download_Time = '" & Core.LastDownloadTime _
                    & "' WHERE Device_ID = " & Core.ID
            dbCmd.CommandText = strSQL
            dbCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If Not dbCmd Is Nothing Then
                dbCmd.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Copies SourceDevice's settings into this device after a download from a master. Each copied
    ''' entry keeps this device's own ID and has PendingDownload cleared. Batch and login modes are
    ''' copied only when the source was not sampling, matching the phases DownloadToDevice skipped.
    ''' Entries are matched by array index, each loop running over this device's array length and
    ''' reading the source at the same positions.
    ''' </summary>
    Private Sub SetDeviceSettings(ByVal SourceDevice As Device, ByVal DownloadType As CfgMan.DownloadTypeEnum, ByVal DownloadAdmin As Boolean)
        Dim MyAdmins() As AdminData
        Dim okay As Boolean
        Dim I As Integer
        Dim MyModes() As ModeData
        Dim MyUsers() As UserData
        Try
            If SourceDevice.SamplingData = False Then
                'Get Batch settings
                With SourceDevice.BatchSettings
                    Core.BatchSettings.UserIDUse = .UserIDUse
                    Core.BatchSettings.ScreenChangeOnLogout = .ScreenChangeOnLogout
                    Core.BatchSettings.AutoLogout = .AutoLogout
                    Core.BatchSettings.EsignUserIDUse = .EsignUserIDUse
                    Core.BatchSettings.EsignUse = .EsignUse
                    Core.BatchSettings.EsignOnStop = .EsignOnStop
                    Core.BatchSettings.PendingDownload = False
                End With

                'Get Login Modes
                ReDim MyModes(NumLoginModes_Const - 1)
                ' MyModes is sized by NumLoginModes_Const while the loop runs over this device's
                ' current array, so a slot past that array's length keeps its default value.
                For I = 0 To Core.LoginModeSettings.LoginModeInfo.Length - 1
                    MyModes(I) = SourceDevice.LoginModeSettings.LoginModeInfo(I)
                    MyModes(I).ID = Core.LoginModeSettings.LoginModeInfo(I).ID
                    MyModes(I).PendingDownload = False
                Next
                Core.LoginModeSettings.LoginModeInfo = MyModes
            End If

            'Get Admins
            ReDim MyAdmins(NumAdmins_Const - 1)
            ' The registration 1 admin follows DownloadToDevice's rule: it is copied only with
            ' DownloadAdmin and, in Pending mode, only if the source marked it pending. Otherwise
            ' this device keeps its own entry. Every other admin is copied whatever the
            ' DownloadType.
            For I = 0 To Core.AdminSettings.AdminInfo.Length - 1
                If Core.AdminSettings.AdminInfo(I).RegistrationNumber = 1 Then
                    If DownloadAdmin Then
                        If DownloadType = CfgMan.DownloadTypeEnum.DTe_Pending Then
                            If SourceDevice.AdminSettings.AdminInfo(I).PendingDownload Then
                                okay = True
                            Else
                                okay = False
                            End If
                        Else
                            okay = True
                        End If
                        If okay Then
                            MyAdmins(I) = SourceDevice.AdminSettings.AdminInfo(I)
                            MyAdmins(I).ID = Core.AdminSettings.AdminInfo(I).ID
                            MyAdmins(I).PendingDownload = False
                        End If
                    Else
                        okay = False
                    End If
                    If Not okay Then
                        MyAdmins(I) = Core.AdminSettings.AdminInfo(I)
                    End If
                Else
                    MyAdmins(I) = SourceDevice.AdminSettings.AdminInfo(I)
                    MyAdmins(I).ID = Core.AdminSettings.AdminInfo(I).ID
                    MyAdmins(I).PendingDownload = False
                End If
            Next
            Core.AdminSettings.AdminInfo = MyAdmins

            ' Users are all copied, whatever the DownloadType or sampling state.
            ReDim MyUsers(NumUsers_Const - 1)
            For I = 0 To Core.UserSettings.UserInfo.Length - 1
                MyUsers(I) = SourceDevice.UserSettings.UserInfo(I)
                MyUsers(I).ID = Core.UserSettings.UserInfo(I).ID
                MyUsers(I).PendingDownload = False
            Next
            Core.UserSettings.UserInfo = MyUsers

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            MyAdmins = Nothing
            MyUsers = Nothing
            MyModes = Nothing
        End Try
    End Sub

#Region "Public Properties"
    ''' <summary>
    ''' Set only by the second constructor or by Load.
    ''' </summary>
    Public ReadOnly Property ID() As Long
        Get
            Return Core.ID
        End Get
    End Property

    Public Property Name() As String
        Get
            Return Core.Name
        End Get
        Set(ByVal value As String)
            ' Assigning the same value leaves Core.Dirty unchanged, so Save skips the row update.
            If Core.Name <> value Then
                Core.Name = value
                Core.Dirty = True
            End If
        End Set
    End Property

    Public Property IPAddress() As String
        Get
            Return Core.IPAddress
        End Get
        Set(ByVal value As String)
            If Core.IPAddress <> value Then
                Core.IPAddress = value
                Core.Dirty = True
            End If
        End Set
    End Property

    Public Property Port() As Long
        Get
            Return Core.Port
        End Get
        Set(ByVal value As Long)
            ' A changed port marks the row dirty; the CInt narrowing happens only when connecting.
            If Core.Port <> value Then
                Core.Port = value
                Core.Dirty = True
            End If
        End Set
    End Property

    Public ReadOnly Property AdminSettings() As AdminSettings
        Get
            Return Core.AdminSettings
        End Get
    End Property

    Public ReadOnly Property UserSettings() As UserSettings
        Get
            Return Core.UserSettings
        End Get
    End Property

    Public ReadOnly Property LoginModeSettings() As LoginModeSettings
        Get
            Return Core.LoginModeSettings
        End Get
    End Property

    Public ReadOnly Property BatchSettings() As BatchSettings
        Get
            Return Core.BatchSettings
        End Get
    End Property

    ''' <summary>
    ''' Combines Device_KeyPrefix with the numeric ID; for ID 42 the key is the prefix followed by
    ''' "42".
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return Device_KeyPrefix & Core.ID
        End Get
    End Property

    ''' <summary>
    ''' Replacing Parent changes where events go immediately; Nothing makes this device raise its
    ''' own events.
    ''' </summary>
    Public Property Parent() As Object
        Get
            Return Core.Parent
        End Get
        Set(ByVal value As Object)
            Core.Parent = value
        End Set
    End Property

    ''' <summary>
    ''' Reflects only the four settings objects. Changes to Name, IPAddress or Port are tracked
    ''' separately in Core.Dirty, which is why Save tests both.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean
        Get
            If Core.AdminSettings.Dirty Or Core.BatchSettings.Dirty _
            Or Core.UserSettings.Dirty Or Core.LoginModeSettings.Dirty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property LastDownloadTime() As Date
        Get
            Return Core.LastDownloadTime
        End Get
    End Property

    Public ReadOnly Property LastSaveTime() As Date
        Get
            Return Core.LastSaveTime
        End Get
    End Property

    ''' <summary>
    ''' Written by DownloadToDevice on the source object and read by SetDeviceSettings; it is not
    ''' part of the row Save writes.
    ''' </summary>
    Public Property SamplingData() As Boolean
        Get
            Return Core.SamplingData
        End Get
        Set(ByVal value As Boolean)
            Core.SamplingData = value
        End Set
    End Property

#End Region

End Class
