' Holds the devices of one parent in a dictionary keyed by each device's key, and keeps that
' dictionary in step with the Device table. Load selects the parent's rows, builds a Device for
' each one and stores it. Add inserts a row, reads back the largest Device_ID and stores a new
' Device. Remove deletes the dependent rows and the Device row, then drops the entry. The shared
' Core.Parent is set by the constructor or by Load, and WriteDeviceSettings reads it to decide
' whether the insert carries an Area_ID.
Option Explicit On 
Imports System.Data.OleDb
Imports SelsaVia.MainMod
Public Class Devices
    Inherits System.Collections.DictionaryBase
    Implements IDisposable

    ''' <summary>
    ''' Core.Parent stays Nothing after the parameterless New until Load sets it.
    ''' </summary>
    Private Structure Core_Struct
        Dim Parent As Object 'The area/site the tree of devices is related to
    End Structure

    Private Core As Core_Struct

    Public Sub New()
        Core.Parent = Nothing
    End Sub

    Public Sub New(ByVal Parent As Object)
        Core.Parent = Parent
    End Sub

    ''' <summary>
    ''' Sets the parent and adds every matching device row. Columns are read by position: 0 ID, 1
    ''' name, 2 IP, 3 port, 5 last download, 6 last save. A key already present makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Public Sub Load(ByVal Parent As Object)


        Dim MyName As String
        Dim MyIP As String
        Dim MyPort As Long
        Dim MyLastDownload As Date
        Dim MyLastSave As Date
        Dim TempString As String
        Dim MySettings As System.Data.DataSet
        Dim MyDev As Device

        Dim SQL As String

        Dim AreaID As Long

        Dim DataAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim DevDataSet As DataSet
        Try

            Core.Parent = Parent

            ' An Area parent filters rows by its ID and passes that ID to GetSettings; any other
            ' parent, Nothing included, selects devices with no area and passes DummyValue_Const
            ' instead.
            If TypeOf Parent Is Area Then
                Dim Ar As Area
                Ar = CType(Parent, Area)
                SQL = "SELECT * FROM Device WHERE Area_ID = " & Ar.ID
                AreaID = Ar.ID
            Else
                SQL = "SELECT * FROM Device WHERE Area_ID IS NULL"
                AreaID = DummyValue_Const
            End If

            'Return a dataadapter containing all devices. 
            DataAdapter = New System.Data.OleDb.OleDbDataAdapter(SQL, CfgMgr.Connection)

            'Build a table
            DevDataSet = New DataSet

            'Fill the table with the adapter.
            DataAdapter.Fill(DevDataSet)

            ' Only the first table of the filled set is read, and column 4 is never used.
            For Each r As System.Data.DataRow In DevDataSet.Tables(0).Rows

                ' Each row starts empty, so a null column does not keep the previous row's value.
                MyName = Nothing
                MyIP = Nothing
                ' A null port column leaves the port at 0.
                MyPort = 0
                If r(1) IsNot System.DBNull.Value Then
                    MyName = CStr(r(1))
                End If

                If r(2) IsNot System.DBNull.Value Then
                    MyIP = CStr(r(2))
                End If

                If r(3) IsNot System.DBNull.Value Then
                    MyPort = CLng(r(3))
                End If


                If r(5) IsNot System.DBNull.Value Then
                    TempString = CStr(r(5))
                    ' A string equal to InitialDate_Const maps straight to that constant without
                    ' Date.Parse; other strings are parsed with the current culture's date rules,
                    ' and a null column also falls back to the constant.
                    If TempString = InitialDate_Const Then
                        MyLastDownload = InitialDate_Const
                    Else
                        MyLastDownload = Date.Parse(TempString)
                    End If

                Else
                    MyLastDownload = InitialDate_Const
                End If

                If r(6) IsNot System.DBNull.Value Then
                    TempString = CStr(r(6))
                    If TempString = InitialDate_Const Then
                        MyLastSave = InitialDate_Const
                    Else
                        MyLastSave = Date.Parse(TempString)
                    End If

                Else
                    MyLastSave = InitialDate_Const
                End If


                ' Settings are fetched per device from the area ID and the row's ID as an Integer,
                ' while Device.Load receives the same ID as a Long.
                MySettings = GetSettings(AreaID, CInt(r(0)))

                MyDev = New Device
                MyDev.Load(CLng(r(0)), MyName, MyIP, MyPort, MyLastDownload, MyLastSave, MySettings, Parent)
                ' The key comes from the Device after its Load, and a duplicate key throws into
                ' the Catch below.
                Dictionary.Add(MyDev.Key, MyDev)

            Next

        Catch ex As Exception
            ' Callers get a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        Finally

            If DataAdapter IsNot Nothing Then DataAdapter.Dispose()
            If DevDataSet IsNot Nothing Then DevDataSet.Dispose()
            If MySettings IsNot Nothing Then MySettings.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Returns the new device's key, which can then be used with Item.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByVal IPAddress As String, ByVal Port As Long, ByVal Admin1 As CfgMan.AdminData) As String

        Return WriteDeviceSettings(Name, IPAddress, Port, Admin1)

    End Function

    Public Sub Remove(ByVal Key As String)
        'Deletes the device with the key passed above
        Dim Cmd As New System.Data.OleDb.OleDbCommand

        Dim sqlString As String
        Dim MyDev As Device

        Try

            ' The inner dictionary is a Hashtable, so an unknown key gives Nothing and Remove then
            ' does nothing.
            MyDev = Me.Item(Key)
            Cmd.Connection = CfgMgr.Connection

            If MyDev IsNot Nothing Then
                ' Rows in User, LoginMode and BatchSetting that point at the device are deleted
                ' before the Device row itself; if any statement throws, the later steps are
                ' skipped and the entry stays in the dictionary.
                sqlString = "DELETE * FROM [User] WHERE Device_ID = " & MyDev.ID
                Cmd.CommandText = sqlString
                Cmd.ExecuteNonQuery()

                sqlString = "DELETE * FROM [LoginMode] WHERE Device_ID = " & MyDev.ID
                Cmd.CommandText = sqlString
                Cmd.ExecuteNonQuery()

                sqlString = "DELETE * FROM [BatchSetting] WHERE Device_ID = " & MyDev.ID
                Cmd.CommandText = sqlString
                Cmd.ExecuteNonQuery()

                sqlString = "DELETE * FROM [Device] WHERE Device_ID = " & MyDev.ID & ";"
                Cmd.CommandText = sqlString
                Cmd.ExecuteNonQuery()

                ' The device is disposed before its entry is removed from the dictionary.
                MyDev.Dispose()
                Dictionary.Remove(Key)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If Cmd IsNot Nothing Then Cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' After this runs, Parent is Nothing, so a later Add inserts a row without Area_ID.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dim Entry As DictionaryEntry
        Dim MyDev As Device

        For Each Entry In Dictionary
            MyDev = CType(Entry.Value, Device)
            MyDev.Dispose()
        Next

        Dictionary.Clear()

        Core.Parent = Nothing

    End Sub

    Private Function WriteDeviceSettings(ByVal DevName As String, ByVal IP As String, ByVal Port As Long, ByVal Admin1 As CfgMan.AdminData) As String


        Dim Cmd As System.Data.OleDb.OleDbCommand
        Dim MyReader As System.Data.OleDb.OleDbDataReader
        Dim sqlString As String

        Dim MyDevID As Integer
        Dim NewDevice As Device

        Dim MyArea As Area
        Dim MyAreaID As Integer

        Try

            Cmd = CfgMgr.CreateCmd

            If TypeOf Core.Parent Is Area Then
                MyArea = CType(Core.Parent, Area)
                MyAreaID = CInt(MyArea.ID)
            End If

            ' Name and IP go in as positional ? parameters, where OleDb uses order and not the
            ' names, and Nothing becomes an empty string; port and area are concatenated as text,
            ' so port 4370 in area 3 gives "VALUES (? , ?, 4370, 3)".
            If MyArea Is Nothing Then
                sqlString = "INSERT into Device (Device_Name,IP_Address, Port) VALUES (? , ?, " & CStr(Port) & ")"
            Else
                sqlString = "INSERT into Device (Device_Name,IP_Address, Port, Area_ID) VALUES (? , ?, " & CStr(Port) & ", " & CStr(MyAreaID) & ")"
            End If

            Cmd.CommandText = sqlString
            Cmd.Parameters.AddWithValue("@DevName", If(DevName, String.Empty))
            Cmd.Parameters.AddWithValue("@IP", If(IP, String.Empty))
            Cmd.ExecuteNonQuery()
            ' The parameters are cleared because the same command is reused for the SELECT, which
            ' has no placeholders.
            Cmd.Parameters.Clear()

            ' The new device's ID is read back as the largest Device_ID in the table after the
            ' insert.
            sqlString = "SELECT MAX(Device_ID) FROM Device"
            Cmd.CommandText = sqlString

            MyReader = Cmd.ExecuteReader

            MyReader.Read()
            MyDevID = CInt(MyReader(0))
            MyReader.Close()

            ' The Device is built by the constructor that takes Admin1, not by Load, and its key
            ' becomes the return value.
            NewDevice = New Device(MyDevID, DevName, IP, Port, Admin1, Core.Parent)
            Dictionary.Add(NewDevice.Key, NewDevice)
            WriteDeviceSettings = NewDevice.Key

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If Cmd IsNot Nothing Then Cmd.Dispose()
            If MyReader IsNot Nothing Then MyReader.Close()
        End Try

    End Function

    ''' <summary>
    ''' An unknown key yields Nothing rather than an exception.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As Device
        Get
            Item = CType(Dictionary.Item(Key), Device)
        End Get
    End Property
    Public ReadOnly Property DeviceCount() As Integer
        Get
            DeviceCount = Dictionary.Count
        End Get
    End Property
    Public ReadOnly Property Parent() As Object
        Get
            Parent = Core.Parent
        End Get
    End Property

End Class
