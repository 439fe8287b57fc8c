Imports System.Data.OleDb

''' <summary>
''' Holds a fixed set of administrator records for one device, tracks which of them have changed,
''' and writes only the changed ones back to the User table.
''' </summary>
Public Class AdminSettings
    Implements System.IDisposable

    Private Structure Core_Struct
        Public AdminInfo() As CfgMan.AdminData
        Public Parent As Device
    End Structure
    ''' <summary>
    ''' Once the object is constructed or loaded, Core.AdminInfo has NumAdmins_Const slots. Parent
    ''' is the device that owns these records and that receives the log entries written by Save.
    ''' </summary>
    Private Core As Core_Struct

    Public Sub New()
        ' Sizes the array up front so the indexed properties, the AdminInfo setter and Dirty have
        ' slots to work on before Load is called.
        ReDim Core.AdminInfo(NumAdmins_Const - 1)
    End Sub

    ''' <summary>
    ''' Inserts NumAdmins_Const admin rows for a new device, then reads them back so that each slot
    ''' carries its database User_ID for later UPDATEs.
    ''' </summary>
    Public Sub New(ByVal Parent As Device, ByVal Admin1 As CfgMan.AdminData)
        Dim Ds As DataSet
        Dim Da As System.Data.OleDb.OleDbDataAdapter
        Dim Cmd As System.Data.OleDb.OleDbCommand
        Try
            Core.Parent = Parent

            With Parent
                Dim SQL As String
                Dim DeviceSQL, DeviceValue As String
                Dim AreaID As Integer
                Dim Device_AreaColumn As String

                ' Under an Area, rows are keyed by the area's ID in Area_ID, and Device_ID is
                ' added only when the device has a real ID. Otherwise the device's own ID goes
                ' into Device_ID.
                If TypeOf .Parent Is Area Then
                    Device_AreaColumn = "Area_ID"
                    Dim Area_Temp As Area = CType(.Parent, Area)
                    AreaID = Area_Temp.ID

                    ' DeviceSQL and DeviceValue stay Nothing when the ID is DummyValue_Const, so
                    ' concatenating them adds nothing to either the INSERT or the later WHERE
                    ' clause.
                    If .ID <> DummyValue_Const Then
                        DeviceSQL = ", Device_ID"
                        DeviceValue = ", " & .ID
                    End If
                Else
                    Device_AreaColumn = "Device_ID"
                    AreaID = .ID
                End If

                Dim i As Integer
                For i = 1 To NumAdmins_Const
                    ' Only registration number 1 gets Admin1's credentials, and only when
                    ' Admin1.UserName is set. If NumAdmins_Const were 3 and a name were given, i =
                    ' 1 gets the full insert while i = 2 and 3 get bare admin-group rows.
                    If Admin1.UserName Is Nothing Or i > 1 Then
                        SQL = "INSERT into [User] (Registration_Number, " & Device_AreaColumn & DeviceSQL & ", User_Group_ID) VALUES (" & i & ", " & AreaID & DeviceValue & ", " & AdminGroup_Const & ")"
                    Else
                        SQL = "INSERT into [User] (Registration_Number, DeviceUserID, UserName, [Password], ResetPassword, PasswordExpire, LoginMethod, " & Device_AreaColumn & DeviceSQL & ", User_Group_ID) VALUES (" & i & ", ?, ?, ?, " & Admin1.ResetPassword & ", " & Admin1.PasswordExpire & ", " & Admin1.LoginMethod & ", " & AreaID & DeviceValue & ", " & AdminGroup_Const & ")"
                    End If

                    ' Each row gets a fresh command; the previous one is disposed first, and the
                    ' last one is disposed in Finally.
                    If Not Cmd Is Nothing Then Cmd.Dispose()
                    Cmd = CfgMgr.CreateCmd
                    Cmd.CommandText = SQL
                    ' The parameters are added in the same order as the ? placeholders, because
                    ' OleDb binds parameters by position, not by name.
                    If Not (Admin1.UserName Is Nothing Or i > 1) Then
                        Cmd.Parameters.AddWithValue("DeviceUserID", If(Admin1.UserID, ""))
                        Cmd.Parameters.AddWithValue("UserName", If(Admin1.UserName, ""))
                        Cmd.Parameters.AddWithValue("Password", If(Admin1.Password, ""))
                    End If
                    Cmd.ExecuteNonQuery()
                Next

                ' Turns ", Device_ID" and ", 42" into " AND Device_ID = 42" by dropping the
                ' leading comma and space from each, so the read-back matches only this device's
                ' rows.
                If Not DeviceSQL Is Nothing Then DeviceSQL = " AND " & DeviceSQL.Remove(0, 2) & " = " & DeviceValue.Remove(0, 2)
                SQL = "SELECT * FROM [User] WHERE User_Group_ID = " & AdminGroup_Const & " AND " & Device_AreaColumn & " = " & AreaID & DeviceSQL
                ' Ordering by Registration_Number makes result row n land in slot n-1 in
                ' CreateAdminArray.
                SQL = SQL & " ORDER BY Registration_Number"

                Da = New System.Data.OleDb.OleDbDataAdapter(SQL, CfgMgr.Connection)

                Ds = New DataSet()

                Da.Fill(Ds)

                CreateAdminArray(Ds.Tables(0))
            End With
        Catch ex As Exception
            ' Wraps any failure in a new Exception that carries only the original message.
            Throw New Exception(ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
            If Not Da Is Nothing Then Da.Dispose()
            If Not Ds Is Nothing Then Ds.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the slots from the AdminDataTable_Const table of a DataSet the caller has already
    ''' filled, without querying the database.
    ''' </summary>
    Public Sub Load(ByVal MyDataSet As DataSet, ByVal Parent As Device)
        Core.Parent = Parent
        CreateAdminArray(MyDataSet.Tables(AdminDataTable_Const))
    End Sub

    Public Sub Save()
        Dim Cmd As System.Data.OleDb.OleDbCommand
        Try
            Dim SQL As String
            Dim LogEntry As String
            Dim Admin As CfgMan.AdminData

            ' One command is reused for every dirty slot; clearing Parameters at the start of each
            ' pass keeps earlier values from binding to the next UPDATE.
            Cmd = CfgMgr.CreateCmd

            For i As Integer = 0 To Core.AdminInfo.Length - 1
                Admin = Core.AdminInfo(i)

                If Admin.Dirty Then
                    Cmd.Parameters.Clear()
                    SQL = "UPDATE [User] SET DeviceUserID = ?, UserName = ?, "
                    Cmd.Parameters.AddWithValue("DeviceUserID", Trim(Admin.UserID))
                    Cmd.Parameters.AddWithValue("UserName", Trim(Admin.UserName))
                    ' An empty password leaves the stored column unchanged. The SET clause and the
                    ' parameter list grow together so that the ? placeholders stay in step.
                    If Not Admin.Password = "" Then
                        SQL = SQL & "[Password] = ?, "
                        Cmd.Parameters.AddWithValue("Password", Admin.Password)
                    End If
                    SQL = SQL & "ResetPassword = " & Admin.ResetPassword & ", PasswordExpire = " & Admin.PasswordExpire & ", LoginMethod = " & Admin.LoginMethod & ", Pending_Download = " & Admin.PendingDownload & " "
                    SQL = SQL & "WHERE User_ID = " & Admin.ID

                    Cmd.CommandText = SQL
                    Cmd.ExecuteNonQuery()

                    ' The log text includes the user name and the ID but never the password.
                    LogEntry = RecordSaved_Const & "(Admin " & Admin.RegistrationNumber & ") Login Method: " & CfgMan.LoginMethodEnumToText(Admin.LoginMethod) & _
                                ", User name: " & Admin.UserName & ", User ID: " & Admin.UserID & _
                                ", Password Expire: " & CfgMan.PasswordExpireEnumToText(Admin.PasswordExpire)

                    Core.Parent.Fire_DeviceProcessing(Nothing, "", LogEntry, CfgMan.EventTypeEnum.ETe_Information, 0)

                    ' Dirty is cleared only after the UPDATE succeeds, so a slot that throws stays
                    ' dirty while slots saved earlier in the loop stay cleared.
                    Core.AdminInfo(i).Dirty = False
                End If

            Next
        Catch ex As Exception
            ' Adds context to the message; the caller sees only text, not the inner exception.
            Throw New Exception("Error saving admin settings to database " & ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Only releases the parent reference; commands and adapters are disposed where they are
        ' used.
        Core.Parent = Nothing
    End Sub

    ''' <summary>
    ''' Always resets to NumAdmins_Const empty slots and then copies rows in order, so the table
    ''' must hold at most that many rows. A DBNull column leaves that field at its default.
    ''' </summary>
    Private Sub CreateAdminArray(ByVal AdminTable As DataTable)
        ReDim Core.AdminInfo(NumAdmins_Const - 1)

        Dim i As Integer
        For Each Row As DataRow In AdminTable.Rows
            With Core.AdminInfo(i)
                ' Columns are read by position (0 is the row ID; 2 to 8 and 13 are admin fields),
                ' so the column order of SELECT * on User must match.
                If Not Row.Item(0) Is System.DBNull.Value Then .ID = Row.Item(0)
                If Not Row.Item(2) Is System.DBNull.Value Then .RegistrationNumber = Row.Item(2)
                If Not Row.Item(3) Is System.DBNull.Value Then .UserID = Row.Item(3)
                If Not Row.Item(4) Is System.DBNull.Value Then .UserName = Row.Item(4)
                If Not Row.Item(5) Is System.DBNull.Value Then .Password = Row.Item(5)
                If Not Row.Item(6) Is System.DBNull.Value Then .ResetPassword = Row.Item(6)
                If Not Row.Item(7) Is System.DBNull.Value Then .PasswordExpire = Row.Item(7)
                If Not Row.Item(8) Is System.DBNull.Value Then .LoginMethod = Row.Item(8)
                If Not Row.Item(13) Is System.DBNull.Value Then .PendingDownload = Row.Item(13)
            End With
            i += 1
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when every stored field matches. Dirty is not compared, so two records
    ''' differing only in that flag count as equal.
    ''' </summary>
    Private Function Compare(ByVal Admin1 As CfgMan.AdminData, ByVal Admin2 As CfgMan.AdminData) As Boolean

        If Admin1.ID = Admin2.ID And _
        Admin1.LoginMethod = Admin2.LoginMethod And _
        Admin1.Password = Admin2.Password And _
        Admin1.PasswordExpire = Admin2.PasswordExpire And _
        Admin1.PendingDownload = Admin2.PendingDownload And _
        Admin1.RegistrationNumber = Admin2.RegistrationNumber And _
        Admin1.ResetPassword = Admin2.ResetPassword And _
        Admin1.UserID = Admin2.UserID And _
        Admin1.UserName = Admin2.UserName Then Return True

        Return False
    End Function

    ''' <summary>
    ''' The getter returns the internal array itself, so edits made through it are not marked dirty.
    ''' The setter copies only the slots that differ and flags them.
    ''' </summary>
    Public Property AdminInfo() As CfgMan.AdminData()
        Get
            AdminInfo = Core.AdminInfo
        End Get
        Set(ByVal Value As CfgMan.AdminData())
            Dim i As Integer

            ' Value is indexed against the internal array, so it must not be longer than
            ' NumAdmins_Const.
            For i = LBound(Value) To UBound(Value)
                If Not Compare(Core.AdminInfo(i), Value(i)) Then
                    Core.AdminInfo(i) = Value(i)
                    Core.AdminInfo(i).Dirty = True
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' Default indexer, so obj(i) reads or sets the login method of zero-based slot i; assigning a
    ''' different value marks that slot dirty.
    ''' </summary>
    Default Public Property LoginMethod(ByVal Index As Integer) As CfgMan.LoginMethodEnum
        Get
            LoginMethod = Core.AdminInfo(Index).LoginMethod
        End Get
        Set(ByVal Value As CfgMan.LoginMethodEnum)
            If Core.AdminInfo(Index).LoginMethod <> Value Then
                Core.AdminInfo(Index).LoginMethod = Value
                Core.AdminInfo(Index).Dirty = True
            End If

        End Set
    End Property

    Public ReadOnly Property Parent() As Device
        Get
            Parent = Core.Parent
        End Get
    End Property

    ''' <summary>
    ''' Returns True as soon as any slot is dirty, so Save has work to do.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean
        Get
            For i As Integer = LBound(Core.AdminInfo) To UBound(Core.AdminInfo)
                If Core.AdminInfo(i).Dirty = True Then Return True
            Next

            Return False

        End Get
    End Property


End Class
