''' <summary>
''' Holds the 30 login mode records of one device, or of a device within an area, and writes back
''' only the modes that changed.
''' </summary>
Public Class LoginModeSettings : Implements IDisposable

    ' ********************************************************************************
    '   Private Variables
    ' ********************************************************************************
    ''' <summary>
    ''' Holds the core data for each instance.
    ''' </summary>
    Private Structure Core_Struct

        ' Local copy variables
        Dim LoginModeInfo() As ModeData
        ''' <summary>
        ''' The device whose Fire_DeviceProcessing event receives the save log; set by the
        ''' constructor or Load and cleared by Dispose.
        ''' </summary>
        Dim Parent As Device

    End Structure

    Dim Core As Core_Struct

    ''' <summary>
    ''' Instance constructor
    ''' </summary>
    Sub New()
        ' An upper bound of 29 gives 30 elements, indexes 0 to 29, for login modes 1 to 30.
        ReDim Core.LoginModeInfo(NumLoginModes_Const - 1)
    End Sub

    ''' <summary>
    ''' Instance constructor.  Creates the array elements and fills them from the database.
    ''' </summary>
    ''' <param name="Parent">The device that owns this object.</param>
    ''' <remarks>Adapters and DataSets get created locally instead of being passed to this sub
    ''' because multiple login objects can be creating them on separate threads.  Passing the
    ''' same adapter and dataset parameters will lead to unexpected results.</remarks>
    Sub New(ByVal Parent As Device)

        Dim DA As OleDb.OleDbDataAdapter
        Dim DeviceIDWhere As String
        Dim DeviceIDWhereValue As String
        Dim DeviceIDField As String
        Dim DeviceIDValue As Integer
        Dim i As Integer
        Dim DS As DataSet
        Dim ParentArea As Area
        Dim InsertCmd As OleDb.OleDbCommand

        ' Create the array elements
        Try

            ' Set the parent
            Core.Parent = Parent

            ' Determine the owner of this object
            If TypeOf Parent.Parent Is Area Then

                DeviceIDField = "Area_ID"
                ParentArea = CType(Parent.Parent, Area)
                DeviceIDValue = CInt(ParentArea.ID)
                ' An ID of -1 leaves out the Device_ID column, so the rows are keyed by Area_ID
                ' alone.
                If Parent.ID <> DummyValue_Const Then

                    ' The leading ", " lets these pieces be spliced into the column and value
                    ' lists of the INSERT; the SELECT strips those two characters off again.
                    DeviceIDWhere = ", Device_ID"
                    DeviceIDWhereValue = ", " & Parent.ID

                End If

            Else

                ' Devices may not have more than one set of login mode settings
                DeviceIDField = "Device_ID"
                ' Rows owned directly by a device are keyed by Device_ID only.
                DeviceIDValue = CInt(Parent.ID)

            End If

            ' Populate the elements
            For i = 1 To NumLoginModes_Const
                ' Each run of this constructor inserts one row per mode with sign authority 1,
                ' e.g. "INSERT into LoginMode (LoginMode_Number, Sign_Authority_Level, Area_ID,
                ' Device_ID) VALUES (3, 1, 7, 12)".
                Dim SQL As String = "INSERT into LoginMode (LoginMode_Number, " & _
                                            "Sign_Authority_Level, " & _
                                            DeviceIDField & _
                                            DeviceIDWhere & _
                                            ") VALUES (" & i & ", " & _
                                            SignAuthorityEnum.SA_Sign1 & ", " & _
                                            DeviceIDValue & _
                                            DeviceIDWhereValue & ")"

                If InsertCmd IsNot Nothing Then InsertCmd.Dispose()
                InsertCmd = MainMod.CfgMgr.CreateCmd
                InsertCmd.CommandText = SQL
                InsertCmd.ExecuteNonQuery()
            Next

            ' Query the database
            If DeviceIDWhere IsNot Nothing Then DeviceIDWhere = " AND " & _
                                                                DeviceIDWhere.Remove(0, 2) & " = " & _
                                                                DeviceIDWhereValue.Remove(0, 2)

            ' With a device in an area the filter reads e.g. "WHERE Area_ID = 7 AND Device_ID =
            ' 12", after Remove(0, 2) turned ", Device_ID" and ", 12" into the AND clause.
            Dim SelectSQL As String = "SELECT * FROM " & _
                                      "LoginMode WHERE " & _
                                      DeviceIDField & " = " & DeviceIDValue & _
                                      DeviceIDWhere


            ' CreateLoginModeArray fills the array in row order, so this ordering puts mode 1 at
            ' index 0 and mode 30 at index 29.
            SelectSQL &= " ORDER BY LoginMode.LoginMode_Number"
            DA = New OleDb.OleDbDataAdapter(SelectSQL, MainMod.CfgMgr.Connection)
            DS = New DataSet

            ' Fill the dataset with the results of the previous sql statement
            DA.Fill(DS)

            ' Create the login record objects
            CreateLoginModeArray(DS.Tables(0))

        Catch ex As Exception

            ' Pass the error along
            Throw New Exception(ex.Message)

        Finally

            If InsertCmd IsNot Nothing Then InsertCmd.Dispose()
            If DA IsNot Nothing Then DA.Dispose()
            If DS IsNot Nothing Then DS.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Populates the object's data from a dataset.
    ''' </summary>
    ''' <param name="MyDataSet">The dataset from which to load the data.</param>
    ''' <param name="Parent">The device that owns this object.</param>
    Public Sub Load(ByVal MyDataSet As DataSet, _
                    ByVal Parent As Device)

        Core.Parent = Parent
        ' The table must be named "LoginModeData" and have the column order that
        ' CreateLoginModeArray reads by position.
        CreateLoginModeArray(MyDataSet.Tables(LoginModeDataTable_Const))

    End Sub

    ''' <summary>
    ''' Saves the object's data to the database if it is dirty.
    ''' </summary>
    ''' <remarks>This object gets its data from the database, so a dataset and dataadapter
    ''' are not needed here.  The SQL will be updated directly.</remarks>
    Sub Save()

        Dim log As String
        Dim cmd As OleDb.OleDbCommand

        Try

            Dim SQL As String
            cmd = MainMod.CfgMgr.CreateCmd

            For i As Integer = 0 To Core.LoginModeInfo.Length - 1

                With Core.LoginModeInfo(i)

                    ' Only save the data if something has changed
                    If .Dirty Then

                        ' Values are written into the SQL as numbers, and the row is found by its
                        ' LoginMode_ID, not by its mode number.
                        SQL = "UPDATE LoginMode SET Sign_Authority_Level = " & .SignAuthority & _
                              ", Start_Key = " & .StartKey
                        SQL &= ", Stop_Key = " & .StopKey & _
                               ", Menu_Key = " & .MenuKey & _
                               ", User_Key = " & .UserKey
                        SQL &= ", Enter_Key = " & .EnterKey & _
                               ", Alarm_Ack = " & .AlarmAck & _
                               ", Media_Eject = " & .MediaEject
                        SQL &= ", Batch = " & .Batch & _
                               ", Message = " & .Message & _
                               ", Snapshot = " & .Snapshot
                        SQL &= ", Math = " & .Math & _
                               ", SaveData = " & .SaveData & _
                               ", LoadData = " & .LoadData
                        SQL &= ", [E-mail] = " & .Email & _
                               ", Other = " & .Other
                        SQL &= ", Pending_Download = " & .PendingDownload
                        SQL &= " WHERE LoginMode_ID = " & .ID

                        ' One command is reused for every changed mode; only its text changes.
                        cmd.CommandText = SQL
                        cmd.ExecuteNonQuery()

                        ' Create a record of the writing of the record
                        log = RecordSaved_Const & _
                              "(Login Mode " & _
                              .LoginMode & _
                              ") Sign record: " & _
                              SignAuthorityEnumToText(.SignAuthority) & _
                              ", START key: " & _
                              FreeLockEnumToText(.StartKey) & _
                              ", STOP key: " & _
                              FreeLockEnumToText(.StopKey) & _
                              ", MENU key: " & _
                              FreeLockEnumToText(.MenuKey) & _
                              ", USER key: " & _
                              FreeLockEnumToText(.UserKey) & _
                              ", DISP/ENTER key: " & _
                              FreeLockEnumToText(.EnterKey) & _
                              ", Alarm ACK: " & _
                              FreeLockEnumToText(.AlarmAck) & _
                              ", Media eject: " & _
                              FreeLockEnumToText(.MediaEject) & _
                              ", Batch: " & _
                              FreeLockEnumToText(.Batch) & _
                              ", Message: " & _
                              FreeLockEnumToText(.Message) & _
                              ", Snapshot: " & _
                              FreeLockEnumToText(.Snapshot) & _
                              ", Math: " & _
                              FreeLockEnumToText(.Math) & _
                              ", Save data: " & _
                              FreeLockEnumToText(.SaveData) & _
                              ", Load data: " & _
                              FreeLockEnumToText(.LoadData) & _
                              ", E-mail: " & _
                              FreeLockEnumToText(.Email) & _
                              ", Other: " & _
                              FreeLockEnumToText(.Other)

                        ' The log is raised only after the UPDATE has run, and the Dirty flag is
                        ' cleared after that, so a mode whose update throws stays dirty for the
                        ' next Save.
                        Core.Parent.Fire_DeviceProcessing(Nothing, "", log, EventTypeEnum.ETe_Information, 0)

                        ' All the data was saved so reset the dirty flag.
                        Core.LoginModeInfo(i).Dirty = False

                    End If
                End With

            Next

        Catch ex As Exception

            ' Modes saved before the failure stay saved and keep their cleared Dirty flags.
            Throw New Exception("Error saving login mode settings to database " & _
                                ex.Message)

        Finally

            If cmd IsNot Nothing Then cmd.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Releases resources held by this object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        ' Only the parent reference is released; the array is left as it is.
        Core.Parent = Nothing

    End Sub

    ''' <summary>
    ''' Creates the array elements and populates them with data from the database.
    ''' </summary>
    ''' <param name="LoginModeTable">The datatable from which to retrieve the data.</param>
    Private Sub CreateLoginModeArray(ByVal LoginModeTable As DataTable)

        ' The ReDim throws away earlier data. If there are fewer than 30 rows, the trailing
        ' elements keep default values. More than 30 rows raise an IndexOutOfRangeException at
        ' index 30.
        ReDim Core.LoginModeInfo(NumLoginModes_Const - 1)

        Dim ArrayIndex As Integer
        For Each R As DataRow In LoginModeTable.Rows

            With Core.LoginModeInfo(ArrayIndex)

                ' Columns are read by position: 0 ID, 1 mode number, 2 sign authority, 3 to 17 the
                ' key and function settings. A DBNull leaves the field at its default.
                If R.Item(0) IsNot DBNull.Value Then .ID = CType(R.Item(0), Long)
                If R.Item(1) IsNot DBNull.Value Then .LoginMode = CType(R.Item(1), Integer)
                If R.Item(2) IsNot DBNull.Value Then .SignAuthority = CType(R.Item(2), Integer)
                If R.Item(3) IsNot DBNull.Value Then .StartKey = CType(R.Item(3), Integer)
                If R.Item(4) IsNot DBNull.Value Then .StopKey = CType(R.Item(4), Integer)
                If R.Item(5) IsNot DBNull.Value Then .MenuKey = CType(R.Item(5), Integer)
                If R.Item(6) IsNot DBNull.Value Then .UserKey = CType(R.Item(6), Integer)
                If R.Item(7) IsNot DBNull.Value Then .EnterKey = CType(R.Item(7), Integer)
                If R.Item(8) IsNot DBNull.Value Then .AlarmAck = CType(R.Item(8), Integer)
                If R.Item(9) IsNot DBNull.Value Then .MediaEject = CType(R.Item(9), Integer)
                If R.Item(10) IsNot DBNull.Value Then .Batch = CType(R.Item(10), Integer)
                If R.Item(11) IsNot DBNull.Value Then .Message = CType(R.Item(11), Integer)
                If R.Item(12) IsNot DBNull.Value Then .Snapshot = CType(R.Item(12), Integer)
                If R.Item(13) IsNot DBNull.Value Then .Math = CType(R.Item(13), Integer)
                If R.Item(14) IsNot DBNull.Value Then .SaveData = CType(R.Item(14), Integer)
                If R.Item(15) IsNot DBNull.Value Then .LoadData = CType(R.Item(15), Integer)
                If R.Item(16) IsNot DBNull.Value Then .Email = CType(R.Item(16), Integer)
                If R.Item(17) IsNot DBNull.Value Then .Other = CType(R.Item(17), Integer)

                ' Read in the pending download flag.
                If R.Item(20) IsNot DBNull.Value Then .PendingDownload = CType(R.Item(20), Boolean)

            End With

            ArrayIndex += 1

        Next

    End Sub

    ''' <summary>
    ''' Returns True only when every stored field matches, Dirty excluded. Otherwise it falls
    ''' through to the default False.
    ''' </summary>
    Private Function Compare(ByVal Mode1 As ModeData, _
                             ByVal Mode2 As ModeData) As Boolean

        If Mode1.ID = Mode2.ID And _
           Mode1.SignAuthority = Mode2.SignAuthority And _
           Mode1.AlarmAck = Mode2.AlarmAck And _
           Mode1.Batch = Mode2.Batch And _
           Mode1.Email = Mode2.Email And _
           Mode1.EnterKey = Mode2.EnterKey And _
           Mode1.LoadData = Mode2.LoadData And _
           Mode1.LoginMode = Mode2.LoginMode And _
           Mode1.Math = Mode2.Math And _
           Mode1.MediaEject = Mode2.MediaEject And _
           Mode1.MenuKey = Mode2.MenuKey And _
           Mode1.Message = Mode2.Message And _
           Mode1.Other = Mode2.Other And _
           Mode1.PendingDownload = Mode2.PendingDownload And _
           Mode1.SaveData = Mode2.SaveData And _
           Mode1.Snapshot = Mode2.Snapshot And _
           Mode1.StartKey = Mode2.StartKey And _
           Mode1.StopKey = Mode2.StopKey And _
           Mode1.UserKey = Mode2.UserKey Then

            Return True

        End If

    End Function

#Region " Properties "

    ''' <summary>
    ''' Sets or retrieves the object's data.
    ''' </summary>
    ''' <value>ModeData array</value>
    ''' <returns>ModeData array</returns>
    ''' <remarks>This procedures is setting the new data to the existing object so that the Save procedure
    ''' can query the record object to determine if it needs to be dirty.</remarks>
    Public Property LoginModeInfo() As ModeData()

        Get

            ' Returns the internal array, not a copy.
            Return Core.LoginModeInfo

        End Get

        Set(ByVal Value As ModeData())

            ' Value(i) replaces element i only when it differs, and is then marked dirty. An
            ' unchanged element keeps its Dirty flag until Save. A Value with more than 30
            ' elements throws.
            For i As Integer = LBound(Value) To UBound(Value)

                If Not Compare(Core.LoginModeInfo(i), Value(i)) Then

                    Core.LoginModeInfo(i) = Value(i)
                    Core.LoginModeInfo(i).Dirty = True

                End If

            Next

        End Set

    End Property

    ''' <summary>
    ''' Retrieves the parent of this object.
    ''' </summary>
    ''' <value>None</value>
    ''' <returns>Parent in the from of Device object.</returns>
    ReadOnly Property Parent() As Device

        Get

            Return Core.Parent

        End Get

    End Property

    ''' <summary>
    ''' Retrieves the dirty status of this object.
    ''' </summary>
    ''' <value>None</value>
    ''' <returns>Boolean</returns>
    ReadOnly Property Dirty() As Boolean
        Get

            ' True if any mode is dirty; otherwise the Get falls through and returns the default
            ' False.
            For i As Integer = LBound(Core.LoginModeInfo) To UBound(Core.LoginModeInfo)
                If Core.LoginModeInfo(i).Dirty Then Return True
            Next

        End Get
    End Property

#End Region

End Class
