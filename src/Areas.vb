' Keeps two kinds of configuration in step with an OleDb database through MainMod.CfgMgr. Areas is
' a keyed collection of Area objects: it is filled from the Area table, adds and deletes rows as
' areas are added or removed, and passes device events up to its CfgMan parent. BatchSettings
' holds one BatchSetting row for a device. It either inserts a row with defaults and reads it
' back, or loads from a dataset the caller supplies. Its setters mark it dirty, and Save writes
' the row back only when it is dirty. The parent reference has to be set, by Load or by the
' constructor, before events reach anyone beyond local handlers.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Public Class Areas
    Inherits System.Collections.DictionaryBase : Implements IDisposable
    ''' <summary>
    ''' Parent is set by Load and cleared by Dispose; while it is Nothing, the Fire_ methods raise
    ''' events only to handlers attached to this collection.
    ''' </summary>
    Private Structure Core_Struct
        Dim Parent As CfgMan
    End Structure
    Delegate Sub DeviceErrorEventHandler(ByVal Name As String, ByVal Message As String)
    Event DeviceError As DeviceErrorEventHandler
    Delegate Sub DeviceProcessingEventHandler(ByVal AreaName As String, ByVal DeviceName As String, ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)
    Event DeviceProcessing As DeviceProcessingEventHandler
    Dim Core As Core_Struct
    ''' <summary>
    ''' Raises the event to local handlers first and then forwards the same arguments to the CfgMan
    ''' parent, so listeners at both levels get every notification once.
    ''' </summary>
    Public Sub Fire_DeviceProcessing(ByVal AreaName As String, ByVal DeviceName As String, ByVal Message As String, ByVal EventType As CfgMan.EventTypeEnum, ByVal PercentDone As Double)
        'Relay Event if set
        RaiseEvent DeviceProcessing(AreaName, DeviceName, Message, EventType, PercentDone)
        If Not Core.Parent Is Nothing Then Core.Parent.Fire_DeviceProcessing(AreaName, DeviceName, Message, EventType, PercentDone)
    End Sub
    Public Sub Fire_DeviceError(ByVal Name As String, ByVal Message As String)
        'Relay Event if set
        RaiseEvent DeviceError(Name, Message)
        If Not Core.Parent Is Nothing Then Core.Parent.Fire_DeviceError(Name, Message)
    End Sub
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reads every Area row by column position: 0 is the ID, 1 the name, 2 the last download text
    ''' and 3 the last save text. Each row becomes an Area that gets the same Parent. The query runs
    ''' on MainMod.CfgMgr.Connection, not on the Parent argument.
    ''' </summary>
    Public Sub Load(ByVal Parent As CfgMan)
        Dim MyDataSet As System.Data.DataSet
        Dim Name As String
        Dim LastDownloadTime As Date
        Dim LastSaveTime As Date
        Dim TempString As String
        Dim MyDataAdapter As System.Data.OleDb.OleDbDataAdapter
        Try
            Core.Parent = Parent
            Dim SearchCriteria As String
            SearchCriteria = "SELECT * FROM Area"
            MyDataAdapter = New OleDb.OleDbDataAdapter(SearchCriteria, MainMod.CfgMgr.Connection)
            MyDataSet = New System.Data.DataSet
            MyDataAdapter.Fill(MyDataSet)
            For Each MyRecord As DataRow In MyDataSet.Tables(0).Rows
                ' A null name cell gives Nothing rather than an empty string.
                If Not MyRecord.Item(1) Is DBNull.Value Then Name = CType(MyRecord.Item(1), String) Else Name = Nothing
                If Not MyRecord.Item(2) Is DBNull.Value Then
                    TempString = CStr(MyRecord.Item(2))
                    ' A null cell and text equal to InitialDate_Const both map to the same initial
                    ' date, so an area that was never downloaded looks the same either way. Other
                    ' text goes through Date.Parse, which follows the current culture.
                    If TempString = InitialDate_Const Then
                        LastDownloadTime = CDate(InitialDate_Const)
                    Else
                        LastDownloadTime = Date.Parse(TempString)
                    End If
                Else
                    LastDownloadTime = CDate(InitialDate_Const)
                End If
                If Not MyRecord.Item(3) Is DBNull.Value Then
                    TempString = CStr(MyRecord.Item(3))
                    If TempString = InitialDate_Const Then
                        LastSaveTime = CDate(InitialDate_Const)
                    Else
                        LastSaveTime = Date.Parse(TempString)
                    End If
                Else
                    LastSaveTime = CDate(InitialDate_Const)
                End If
                Dim NewArea As New Area
                Call NewArea.Load(CLng(MyRecord.Item(0)), Name, LastDownloadTime, LastSaveTime, Parent)
                ' Dictionary.Add throws on a duplicate Key. That ends the loop with the earlier
                ' areas still in the collection.
                Dictionary.Add(NewArea.Key, NewArea)
            Next
        Catch ex As Exception
            ' Callers receive a plain System.Exception that carries only the original message; the
            ' original type and stack trace are not kept.
            Throw New System.Exception(ex.Message)
        Finally
            If Not MyDataAdapter Is Nothing Then
                MyDataAdapter.Dispose()
            End If
            If Not MyDataSet Is Nothing Then
                MyDataSet.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a row with the name, storing an empty string when Name is Nothing. The new ID is
    ''' then taken as the highest Area_ID in the table after the insert. Returns the Key under which
    ''' the new Area was stored.
    ''' </summary>
    Public Function Add(ByVal Name As String) As String
        Dim MyCommand As OleDbCommand
        Dim MyReader As OleDbDataReader
        Try
            MyCommand = MainMod.CfgMgr.CreateCmd
            Dim SQL As String
            SQL = "INSERT into Area (Area_Name) VALUES (?)"
            MyCommand.CommandText = SQL
            MyCommand.Parameters.AddWithValue("?", If(Name, ""))
            MyCommand.ExecuteNonQuery()
            ' The placeholder value is cleared so that the following SELECT, which has no
            ' parameters, runs without it.
            MyCommand.Parameters.Clear()
            SQL = "SELECT MAX(Area_ID) FROM Area"
            MyCommand.CommandText = SQL
            MyReader = MyCommand.ExecuteReader
            MyReader.Read()
            Dim NewID As Long
            NewID = CLng(MyReader.Item(0))
            MyReader.Close()
            ' The in-memory Area keeps Name as passed, so it can hold Nothing while the row holds
            ' an empty string.
            Dim NewArea As New Area(NewID, Name, MainMod.CfgMgr)
            Dictionary.Add(NewArea.Key, NewArea)
            Return NewArea.Key
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        Finally
            If Not MyCommand Is Nothing Then
                MyCommand.Dispose()
            End If
            ' The reader is closed here as well so that it is released when a step after
            ' ExecuteReader throws.
            If Not MyReader Is Nothing Then
                MyReader.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' A key that is not present gives Nothing from Item, so nothing is deleted and no error is
    ''' raised. Rows that refer to the area are deleted from User, LoginMode, BatchSetting and
    ''' Device before the Area row itself. Each delete is a separate command, so a failure part way
    ''' through leaves the earlier deletes done and the area still in the collection.
    ''' </summary>
    Public Sub Remove(ByVal Key As String)
        Dim MyCommand As New OleDbCommand
        Try
            Dim MyArea As Area
            MyArea = Me(Key)
            MyCommand.Connection = MainMod.CfgMgr.Connection
            Dim SQL As String
            If Not MyArea Is Nothing Then
                ' User is bracketed because it is a reserved word in Access SQL; the ID is numeric
                ' text, so it needs no quoting.
                SQL = "DELETE * FROM [User] WHERE Area_ID = " & CStr(MyArea.ID) & ";"
                MyCommand.CommandText = SQL
                MyCommand.ExecuteNonQuery()
                SQL = "DELETE * FROM LoginMode WHERE Area_ID = " & CStr(MyArea.ID) & ";"
                MyCommand.CommandText = SQL
                MyCommand.ExecuteNonQuery()
                SQL = "DELETE * FROM BatchSetting WHERE Area_ID = " & CStr(MyArea.ID) & ";"
                MyCommand.CommandText = SQL
                MyCommand.ExecuteNonQuery()
                SQL = "DELETE * FROM Device WHERE Area_ID = " & CStr(MyArea.ID) & ";"
                MyCommand.CommandText = SQL
                MyCommand.ExecuteNonQuery()
                SQL = "DELETE * FROM Area WHERE Area_ID = " & CStr(MyArea.ID) & ";"
                MyCommand.CommandText = SQL
                MyCommand.ExecuteNonQuery()
                MyArea.Dispose()
                Dictionary.Remove(Key)
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        Finally
            If Not MyCommand Is Nothing Then
                MyCommand.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Disposes each Area while enumerating and clears the dictionary only afterwards, because
    ''' changing a Hashtable during For Each throws.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dim MyArea As Area
        Dim Entry As System.Collections.DictionaryEntry
        For Each Entry In Dictionary
            MyArea = CType(Entry.Value, Area)
            MyArea.Dispose()
        Next
        Dictionary.Clear()
        Core.Parent = Nothing
    End Sub
    ''' <summary>
    ''' Returns Nothing for an unknown key instead of throwing, which Remove depends on.
    ''' </summary>
    Default ReadOnly Property Item(ByVal Key As String) As Area
        Get
            Item = CType(Dictionary(Key), Area)
        End Get
    End Property
    Public ReadOnly Property AreaCount() As Integer
        Get
            AreaCount = Dictionary.Count
        End Get
    End Property
    Public ReadOnly Property Parent() As CfgMan
        Get
            Parent = Core.Parent
        End Get
    End Property
End Class

Public Class BatchSettings
    Implements IDisposable
    Private Structure Core_Struct
        Dim ID As Long
        Dim Parent As Device
        Dim UserIDUse As CfgMan.UseNotEnum
        Dim AutoLogout As CfgMan.AutoLogoutEnum
        Dim ScreenChangeOnLogout As CfgMan.OnOffEnum
        Dim EsignUse As CfgMan.UseNotEnum
        Dim EsignOnStop As CfgMan.OnOffEnum
        Dim EsignUserIDUse As CfgMan.UseNotEnum
        Dim PendingDownload As Boolean
        ''' <summary>
        ''' Dirty becomes True only through a property setter that changes a value, and Save clears
        ''' it after a successful write. CreateBatch never touches it.
        ''' </summary>
        Dim Dirty As Boolean
    End Structure
    Dim Core As Core_Struct
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Inserts a BatchSetting row with a 5 minute auto logout and screen change off, then reads it
    ''' back into Core. When the device's parent is an Area, the row is keyed by that area's ID plus
    ''' the device ID; otherwise it is keyed by Device_ID alone. For example, area 3 with device 12
    ''' gives columns "Area_ID, Device_ID" with values "3, 12", and the read uses "WHERE Area_ID = 3
    ''' AND Device_ID = 12". IDs go through CInt, so values beyond the Integer range throw.
    ''' </summary>
    Public Sub New(ByVal Parent As Device)
        Dim MyDataSet As System.Data.DataSet
        Dim ParentColumn As String
        Dim DeviceColumn As String
        Dim DeviceValue As String
        Dim ID As Integer
        Dim SQL As String
        Dim MyDataAdapter As OleDbDataAdapter
        Dim InsertCmd As OleDbCommand
        Try
            Core.Parent = Parent
            If TypeOf Parent.Parent Is Area Then
                ParentColumn = "Area_ID"
                ID = CInt(CType(Parent.Parent, Area).ID)
                ' A device ID of -1 leaves DeviceColumn and DeviceValue as Nothing, which add nothing
                ' to the strings, so the row is keyed by Area_ID alone.
                If Parent.ID <> DummyValue_Const Then
                    DeviceColumn = ", Device_ID"
                    DeviceValue = ", " & CStr(Parent.ID)
                End If
            Else
                ParentColumn = "Device_ID"
                ID = CInt(Parent.ID)
            End If
            SQL = "INSERT into BatchSetting (Auto_Logout, Screen_Change_On_Logout, " & ParentColumn & DeviceColumn & ") VALUES (" & CStr(CInt(CfgMan.AutoLogoutEnum.ALe_5min)) & ", " & CStr(CInt(CfgMan.OnOffEnum.OOe_Off)) & ", " & CStr(ID) & DeviceValue & ")"
            InsertCmd = MainMod.CfgMgr.CreateCmd
            InsertCmd.CommandText = SQL
            InsertCmd.ExecuteNonQuery()
            Dim DeviceCondition As String
            If Not DeviceColumn Is Nothing Then
                ' Remove(0, 2) strips the leading ", " that was added for the column lists,
                ' turning ", Device_ID" into Device_ID and ", 12" into 12.
                DeviceCondition = " AND " & DeviceColumn.Remove(0, 2) & " = " & DeviceValue.Remove(0, 2)
            End If
            ' If more than one row matches, CreateBatch keeps only the first row the query
            ' returns.
            SQL = "SELECT * FROM BatchSetting WHERE " & ParentColumn & " = " & CStr(ID) & DeviceCondition

            MyDataAdapter = New OleDbDataAdapter(SQL, MainMod.CfgMgr.Connection)
            MyDataSet = New System.Data.DataSet
            MyDataAdapter.Fill(MyDataSet)
            CreateBatch(MyDataSet.Tables(0))
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        Finally
            If Not InsertCmd Is Nothing Then
                InsertCmd.Dispose()
                InsertCmd = Nothing
            End If
            If Not MyDataAdapter Is Nothing Then
                MyDataAdapter.Dispose()
            End If
            If Not MyDataSet Is Nothing Then
                MyDataSet.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The caller must supply a dataset that is already filled with a table named by
    ''' BatchDataTable_Const and whose columns are in the positions CreateBatch expects.
    ''' </summary>
    Public Sub Load(ByVal MyDataSet As System.Data.DataSet, ByVal Parent As Device)
        Core.Parent = Parent
        CreateBatch(MyDataSet.Tables(BatchDataTable_Const))
    End Sub
    ''' <summary>
    ''' Does nothing unless Dirty is set. Enum values are written as their integer codes, and CStr
    ''' of the Boolean puts True or False into the SQL as a bare word. The information event goes
    ''' through the parent device with an empty device name and 0 percent. Dirty is cleared last, so
    ''' a failed update or event leaves it set and a later Save writes again.
    ''' </summary>
    Public Sub Save()
        Dim TempSQL As String
        Dim RecordEdit As OleDbCommand
        Try
            If Not Core.Dirty Then Exit Sub
            TempSQL = "UPDATE BatchSetting SET UserID_Use = " & CStr(CInt(Core.UserIDUse)) & ", Auto_Logout = " & CStr(CInt(Core.AutoLogout))
            TempSQL &= ", Screen_Change_On_Logout = " & CStr(CInt(Core.ScreenChangeOnLogout)) & ", [E-Sign_Use] = " & CStr(CInt(Core.EsignUse))
            TempSQL &= ", [E-Sign_On_Stop] = " & CStr(CInt(Core.EsignOnStop)) & ", [E-Sign_UserID_Use] = " & CStr(CInt(Core.EsignUserIDUse))
            TempSQL &= ", Pending_Download = " & CStr(Core.PendingDownload)
            TempSQL &= " WHERE BatchSetting_ID = " & CStr(Core.ID)
            RecordEdit = MainMod.CfgMgr.CreateCmd
            RecordEdit.CommandText = TempSQL
            RecordEdit.ExecuteNonQuery()
            Dim Message As String
            Message = RecordSaved_Const & "(Batch) User ID Use/Not: " & CfgMan.UseNotEnumToText(Core.UserIDUse) & ", Auto Logout: " & CfgMan.AutoLogoutEnumToText(Core.AutoLogout) & ", Display change without Login: " & CfgMan.OnOffEnumToText(Core.ScreenChangeOnLogout) & ", Sign record Use/Not: " & CfgMan.UseNotEnumToText(Core.EsignUse) & ", Batch stop sign record: " & CfgMan.OnOffEnumToText(Core.EsignOnStop) & ", Sign record User ID: " & CfgMan.UseNotEnumToText(Core.EsignUserIDUse)
            ' Needs Core.Parent, which the constructor or Load sets and Dispose clears; after
            ' Dispose, saving dirty settings ends in the wrapped exception.
            Core.Parent.Fire_DeviceProcessing(Nothing, "", Message, CfgMan.EventTypeEnum.ETe_Information, 0)
            Core.Dirty = False
        Catch ex As Exception
            Throw New System.Exception("Error saving batch settings to database " & ex.Message)
        Finally
            If Not RecordEdit Is Nothing Then
                RecordEdit.Dispose()
                RecordEdit = Nothing
            End If
        End Try
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Core.Parent = Nothing
    End Sub
    ''' <summary>
    ''' Reads only the first row, by position: 0 is the ID, 1 to 6 are the six settings and 9 is the
    ''' pending flag; columns 7 and 8 are not read. A null cell leaves the current field unchanged.
    ''' An empty table leaves every field at its default, including ID 0.
    ''' </summary>
    Private Sub CreateBatch(ByVal BatchTable As System.Data.DataTable)
        If BatchTable.Rows.Count > 0 Then
            With BatchTable.Rows(0)
                If Not .Item(0) Is DBNull.Value Then Core.ID = CLng(.Item(0))
                If Not .Item(1) Is DBNull.Value Then Core.UserIDUse = CType(CInt(.Item(1)), CfgMan.UseNotEnum)
                If Not .Item(2) Is DBNull.Value Then Core.AutoLogout = CType(CInt(.Item(2)), CfgMan.AutoLogoutEnum)
                If Not .Item(3) Is DBNull.Value Then Core.ScreenChangeOnLogout = CType(CInt(.Item(3)), CfgMan.OnOffEnum)
                If Not .Item(4) Is DBNull.Value Then Core.EsignUse = CType(CInt(.Item(4)), CfgMan.UseNotEnum)
                If Not .Item(5) Is DBNull.Value Then Core.EsignOnStop = CType(CInt(.Item(5)), CfgMan.OnOffEnum)
                If Not .Item(6) Is DBNull.Value Then Core.EsignUserIDUse = CType(CInt(.Item(6)), CfgMan.UseNotEnum)
                If Not .Item(9) Is DBNull.Value Then Core.PendingDownload = CBool(.Item(9))
            End With
        End If
    End Sub
    Public ReadOnly Property ID() As Long
        Get
            ID = Core.ID
        End Get
    End Property
    Public ReadOnly Property Parent() As Device
        Get
            Parent = Core.Parent
        End Get
    End Property

    ''' <summary>
    ''' Each setter marks the object dirty only when the value actually changes, so assigning back
    ''' the value that is already held never triggers a write in Save.
    ''' </summary>
    Public Property UserIDUse() As CfgMan.UseNotEnum
        Get
            UserIDUse = Core.UserIDUse
        End Get
        Set(ByVal Value As CfgMan.UseNotEnum)
            If Core.UserIDUse <> Value Then
                Core.UserIDUse = Value
                Core.Dirty = True
            End If
        End Set
    End Property
    Public Property AutoLogout() As CfgMan.AutoLogoutEnum
        Get
            AutoLogout = Core.AutoLogout
        End Get
        Set(ByVal Value As CfgMan.AutoLogoutEnum)
            If Value <> Core.AutoLogout Then
                Core.AutoLogout = Value
                Core.Dirty = True
            End If
        End Set
    End Property
    Public Property ScreenChangeOnLogout() As CfgMan.OnOffEnum
        Get
            ScreenChangeOnLogout = Core.ScreenChangeOnLogout
        End Get
        Set(ByVal Value As CfgMan.OnOffEnum)
            If Core.ScreenChangeOnLogout <> Value Then
                Core.ScreenChangeOnLogout = Value
                Core.Dirty = True
            End If
        End Set
    End Property

    Public Property EsignUse() As CfgMan.UseNotEnum
        Get
            EsignUse = Core.EsignUse
        End Get
        Set(ByVal Value As CfgMan.UseNotEnum)
            If Core.EsignUse <> Value Then
                Core.EsignUse = Value
                Core.Dirty = True
            End If
        End Set
    End Property
    Public Property EsignOnStop() As CfgMan.OnOffEnum
        Get
            EsignOnStop = Core.EsignOnStop
        End Get
        Set(ByVal Value As CfgMan.OnOffEnum)
            If Core.EsignOnStop <> Value Then
                Core.EsignOnStop = Value
                Core.Dirty = True
            End If
        End Set
    End Property
    Public Property EsignUserIDUse() As CfgMan.UseNotEnum
        Get
            EsignUserIDUse = Core.EsignUserIDUse
        End Get
        Set(ByVal Value As CfgMan.UseNotEnum)
            If Core.EsignUserIDUse <> Value Then
                Core.EsignUserIDUse = Value
                Core.Dirty = True
            End If
        End Set
    End Property
    Public Property PendingDownload() As Boolean
        Get
            PendingDownload = Core.PendingDownload
        End Get
        Set(ByVal Value As Boolean)
            If Core.PendingDownload <> Value Then
                Core.PendingDownload = Value
                Core.Dirty = True
            End If
            End Set
    End Property

    Public ReadOnly Property Dirty() As Boolean
        Get
            Dirty = Core.Dirty
        End Get
    End Property
End Class
