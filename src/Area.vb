Public Class Area
    Implements IDisposable           ' This class provides custom destruction
    ' ------------------------------------------------------
    '   Private structure for storing variables
    ' ------------------------------------------------------
    Private Structure Core_Struct
        Dim ID As Long
        Dim Name As String
        Dim MasterDevice As Device
        Dim Devices As Devices
        Dim LastSaveTime As Date
        Dim LastDownloadTime As Date
        Dim Parent As CfgMan            ' Reference to CfgMan
        Dim Dirty As Boolean            ' Has class changed since loading or saving?
    End Structure
    Private Core As Core_Struct

    ' ------------------------------------------------------
    '   Class events
    ' ------------------------------------------------------
    Public Event DeviceError(ByVal Name As String, ByVal Message As String)
    Public Event DeviceProcessing(ByVal Parent As Object, ByVal DeviceName As String, ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)

    ' ------------------------------------------------------
    '   Create a fire event wrapper (called from child classes)
    '   Note: Because of the way events work, you must use this 
    '         wrapper to fire an event from any collection or class
    '         or these higher level classes cannot process your
    '         event.
    '   Overload 1: DeviceProcessing event
    ' ------------------------------------------------------
    Public Sub Fire_DeviceProcessing(ByVal Parent As Object, ByVal DeviceName As String, ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)
        ' Parent is Nothing after the parameterless constructor or after Dispose, so this throws a
        ' NullReferenceException there.
        Core.Parent.Fire_DeviceProcessing(Parent, DeviceName, Message, EventType, PercentDone)


    End Sub

    ' ------------------------------------------------------
    '   Create a fire event wrapper (called from child classes)
    '   Note: Because of the way events work, you must use this 
    '         wrapper to fire an event from any collection or class
    '         or these higher level classes cannot process your
    '         event.
    '   Overload 2: DeviceError event
    ' ------------------------------------------------------
    Public Sub Fire_DeviceError(ByVal Name As String, ByVal Message As String)
        Core.Parent.Fire_DeviceError(Name, Message)
    End Sub

    ' ------------------------------------------------------
    '   Class initialization
    ' ------------------------------------------------------
    Public Sub New()
    End Sub

    ' ------------------------------------------------------
    '   Class initialization
    ' ------------------------------------------------------
    Public Sub New(ByVal ID As Long, ByVal Name As String, ByVal Parent As CfgMan)

        ' Initialize structures
        Core.ID = ID
        Core.Name = Name
        Core.Parent = Parent
        ' A new area starts with an empty master device and default admin data.
        Core.MasterDevice = New Device(DummyValue_Const, "", DummyIP_Const, DummyValue_Const, New CfgMan.AdminData, Me)
        Core.Devices = New Devices(Me)
    End Sub

    ' -----------------------------------------------------
    '   This function loads an area class from a database
    ' -----------------------------------------------------
    Public Sub Load(ByVal ID As Long, ByVal Name As String, ByVal LastDownloadTime As Date, ByVal LastSaveTime As Date, ByVal Parent As CfgMan)
        Dim rsData As DataSet
        Try
            Core.ID = ID
            Core.Name = Name
            Core.LastDownloadTime = LastDownloadTime
            Core.LastSaveTime = LastSaveTime
            Core.Parent = Parent

            ' Retrieve the area settings record

            rsData = GetSettings(CInt(ID), DummyValue_Const)
            ' Load the Master Device - Get the area setting for the Master device

            Core.MasterDevice = New Device

            ' The master device is filled from the area settings record, not from a device row,
            ' and holds the settings pushed to every device.
            Core.MasterDevice.Load(DummyValue_Const, "", DummyIP_Const, DummyValue_Const, Nothing, Nothing, rsData, Me)

            ' Load subordinate devices
            Core.Devices = New Devices

            Core.Devices.Load(Me)


        Catch ex As Exception
            ' Callers get a plain Exception carrying only the message; the original exception type
            ' is not passed on.
            Throw New Exception(ex.Message)
        Finally
            If Not rsData Is Nothing Then rsData.Dispose()

        End Try

    End Sub

    ' -----------------------------------------------------
    '   This function downloads an area from all devices
    ' -----------------------------------------------------
    Public Sub Download(ByVal DownloadType As CfgMan.DownloadTypeEnum, ByVal DownloadAdmin As Boolean)


        Dim cmd As OleDb.OleDbCommand
        Dim oEntry As DictionaryEntry
        Dim nDevice As Device
        Dim bIsDirty As Boolean

        Try

            'Evaluate each device
            For Each oEntry In Core.Devices

                nDevice = CType(oEntry.Value, Device)

                nDevice.Download(Core.MasterDevice, DownloadType, DownloadAdmin)

                ' SamplingData is read from the master after each device, and one True is enough
                ' to keep bIsDirty True for the rest of the loop.
                If Core.MasterDevice.SamplingData = True Then bIsDirty = True


                ' Reports 100 percent after each device, not a running total for the area.
                MainMod.CfgMgr.Fire_DeviceProcessing(nDevice.Parent, nDevice.Name, "", CfgMan.EventTypeEnum.ETe_Information, 100)

            Next

            ' Set area to dirty mode to update area settings table (if necessary)
            Core.MasterDevice.SamplingData = bIsDirty

            ' Runs before Save so the settings written next reflect the reset flags.
            ResetPendingFlags(Core.MasterDevice, DownloadAdmin)


            ' If Save throws, Last_Download_Time is left unchanged.
            Save()

            '*** Update area time in database ***

            cmd = MainMod.CfgMgr.CreateCmd

            Core.LastDownloadTime = Now

            ' Update the area save/download time in the database
            Dim sSQL As String = "UPDATE Area SET Last_Download_Time = '" & Core.LastDownloadTime & "' WHERE Area_ID = " & Core.ID

            cmd.CommandText = sSQL


            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw New Exception(ex.Message)

        Finally

            If Not cmd Is Nothing Then cmd.Dispose()

        End Try

    End Sub

    ' -----------------------------------------------------
    '   This function saves an area to the database
    ' -----------------------------------------------------
    Public Sub Save()

        Dim progress_message As String
        Dim cmd As OleDb.OleDbCommand


        Try

            ' Core.Dirty tracks a name change and Dirty tracks the master device, so the area row
            ' is written if either changed.
            If Core.Dirty Or Dirty = True Then

                '++++++++++++++++++++++++++++++++++++++++
                '   Save area data
                '++++++++++++++++++++++++++++++++++++++++

                cmd = MainMod.CfgMgr.CreateCmd

                ' Update the save time
                If Dirty = True Then
                    ' The save time moves only when the master device changed; a rename alone
                    ' keeps the old time.
                    Core.LastSaveTime = Now
                End If

                ' Update the area name and save time in the database
                Dim sSQL As String = "UPDATE Area SET Area_Name = ?, Last_Save_Time = '" & Core.LastSaveTime & "' WHERE Area_ID = " & Core.ID

                cmd.CommandText = sSQL
                ' OleDb binds "?" placeholders by position, not by name, so this must stay the
                ' only parameter. A Nothing name is stored as "".
                cmd.Parameters.AddWithValue("@Area_Name", If(Core.Name, ""))

                cmd.ExecuteNonQuery()

                ' The progress event is raised only for a rename.
                If Core.Dirty = True Then
                    progress_message = RecordSaved_Const & "Area Name: " & Core.Name

                    ' Raise event
                    Fire_DeviceProcessing(Me, "", progress_message, CfgMan.EventTypeEnum.ETe_Information, 0)

                End If


                ' Only the rename flag is cleared here; Dirty reads the master device's own flag.
                Core.Dirty = False
            End If

            ' Save area settings
            Core.MasterDevice.AdminSettings.Save()
            ' The four settings saves run on every call, even when nothing was marked dirty.
            Core.MasterDevice.LoginModeSettings.Save()
            Core.MasterDevice.UserSettings.Save()
            Core.MasterDevice.BatchSettings.Save()

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

            If Not cmd Is Nothing Then cmd.Dispose()

        End Try

    End Sub

    ' -----------------------------------------------------
    '   This function changes a password in all devices
    ' -----------------------------------------------------
    Public Sub ChangePassword(ByVal Username As String, ByVal UserID As String, ByVal OldPwd As String, ByVal NewPwd As String)

        Dim oEntry As DictionaryEntry
        Dim nDevice As Device

        Try

            'Evaluate each device
            For Each oEntry In Core.Devices

                nDevice = CType(oEntry.Value, Device)

                ' A failure on one device stops the loop; devices earlier in the collection keep
                ' the new password. Download and AcknowledgeUsers behave the same way.
                nDevice.ChangePassword(Username, UserID, OldPwd, NewPwd)


                MainMod.CfgMgr.Fire_DeviceProcessing(nDevice.Parent, nDevice.Name, "", CfgMan.EventTypeEnum.ETe_Information, 100)
            Next


        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Sub

    ' -----------------------------------------------------
    '   This function acknowledges all users in all devices
    ' -----------------------------------------------------
    Public Sub AcknowledgeUsers()

        Dim oEntry As DictionaryEntry
        Dim nDevice As Device

        Try

            'Evaluate each device
            For Each oEntry In Core.Devices

                nDevice = CType(oEntry.Value, Device)

                nDevice.AcknowledgeUsers()

                MainMod.CfgMgr.Fire_DeviceProcessing(nDevice.Parent, nDevice.Name, "", CfgMan.EventTypeEnum.ETe_Information, 100)
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Sub

    ' ------------------------------------------------------
    '   Free resources allocated, clear reference to anything else
    ' ------------------------------------------------------
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Dispose any devices
        If Not Core.MasterDevice Is Nothing Then Core.MasterDevice.Dispose()
        If Not Core.Devices Is Nothing Then Core.Devices.Dispose()
        ' Clear reference to the configuration manager
        Core.Parent = Nothing

    End Sub

    ' -----------------------------------------------------
    '   Create property procedures to access variables
    ' -----------------------------------------------------
    Public ReadOnly Property ID() As Long
        Get
            ID = Core.ID
        End Get
    End Property
    Public Property Name() As String
        Get
            Name = Core.Name
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as "", so setting "" on an unnamed area does not
            ' mark it dirty.
            If Core.Name <> Value Then
                Core.Name = Value
                Core.Dirty = True
            End If
        End Set
    End Property
    Public ReadOnly Property Devices() As Devices
        Get
            Devices = Core.Devices
        End Get
    End Property
    Public ReadOnly Property MasterDevice() As Device
        Get
            MasterDevice = Core.MasterDevice
        End Get
    End Property
    ''' <summary>
    ''' Example: ID 42 gives "Area_42".
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Key = Area_KeyPrefix & CStr(Core.ID)
        End Get
    End Property
    Public ReadOnly Property Parent() As CfgMan
        Get
            Parent = Core.Parent
        End Get
    End Property
    Public ReadOnly Property Dirty() As Boolean
        Get
            ' Throws if MasterDevice is Nothing, as after the parameterless constructor.
            If Core.MasterDevice.Dirty = True Then Return True
            Return False
        End Get
    End Property
    Public ReadOnly Property LastDownloadTime() As Date
        Get
            LastDownloadTime = Core.LastDownloadTime
        End Get
    End Property
    Public ReadOnly Property LastSaveTime() As Date
        Get
            LastSaveTime = Core.LastSaveTime
        End Get
    End Property

End Class
