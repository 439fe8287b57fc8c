' Keeps a fixed-size block of user records for one device in memory and moves it to and from the
' User table through OleDb. The Device constructor inserts a full set of default rows and reads
' them back. Load instead fills the same array from an already loaded DataSet. Edits arrive
' through the UserInfo setter, which marks changed slots dirty. Save writes back only the dirty
' slots, first resolving each user's login mode number to a LoginMode row, and raises a progress
' event on the parent Device for each record it writes.
Imports System.Data.OleDb

Public Class UserSettings
    Implements IDisposable

    ''' <summary>
    ''' Holds all per-instance state, so Dispose and the loaders only need to touch this one field.
    ''' </summary>
    Private Structure Core_Struct
        Public UserInfo() As CfgMan.UserData
        Public Parent As Device
    End Structure

    Private Core As Core_Struct

    ''' <summary>
    ''' Gives NumUsers_Const default slots with no parent and no database access; Parent stays
    ''' Nothing until Load is called.
    ''' </summary>
    Public Sub New()
        ReDim Core.UserInfo(NumUsers_Const - 1)
    End Sub



    ''' <summary>
    ''' Creates the default user rows for a new device and then reads them back, so the array holds
    ''' the User_ID values the database assigned.
    ''' </summary>
    Public Sub New(ByVal Parent As Device)
        Dim LoginModeCmd As OleDbCommand
        Dim LoginModeReader As OleDbDataReader
        Dim MyAdapter As OleDbDataAdapter
        Dim MyDataSet As DataSet
        Try
            Core.Parent = Parent

            ' Get the login mode ID fromthe database
            Dim LoginModeSelect As String
            Dim Condition As String
            Dim ParentName As String
            Dim IDNo As Integer
            ' Under an Area, rows are keyed by Area_ID, and Device_ID is added only when the
            ' device's ID is not DummyValue_Const; otherwise they are keyed by Device_ID alone.
            If TypeOf Parent.Parent Is Area Then
                ParentName = "Area_ID"
                Dim CurrentArea As Area = Parent.Parent
                IDNo = CurrentArea.ID
                If Parent.ID <> DummyValue_Const Then
                    Condition = " AND Device_ID = " & Parent.ID
                End If
            Else
                ParentName = "Device_ID"
                IDNo = Parent.ID
            End If

            LoginModeCmd = MainMod.CfgMgr.CreateCmd
            ' New users all start on login mode number 1 of this parent.
            LoginModeSelect = "SELECT LoginMode_ID FROM LoginMode WHERE LoginMode_Number = 1 AND " & ParentName & " = " & IDNo & Condition
            LoginModeCmd.CommandText = LoginModeSelect
            LoginModeReader = LoginModeCmd.ExecuteReader
            LoginModeReader.Read()
            Dim LoginModeID As Integer
            ' If no login mode row matches, LoginModeID stays 0 and the inserts store 0.
            If LoginModeReader.HasRows Then
                LoginModeID = LoginModeReader.Item(0)
            End If
            LoginModeReader.Close()

            ' Create the user records
            Dim Insert As String
            Dim Condition2 As String
            ' Condition is reused here as an extra column name, and Condition2 holds its value, so
            ' both stay Nothing when no device filter applies.
            If Condition IsNot Nothing Then
                Condition = ", Device_ID"
                Condition2 = ", " & Parent.ID
            End If
            ' One row per registration number from 1 to NumUsers_Const, each with the default
            ' group and calibration setting UNe_Not.
            For I As Integer = 1 To NumUsers_Const
                Insert = "INSERT into [User] (Registration_Number, " & ParentName & Condition & ", User_Group_ID, CalibrationSetting, LoginMode_ID) VALUES (" & I & ", " & IDNo & Condition2 & ", " & UserGroup_Const & ", " & CfgMan.UseNotEnum.UNe_Not & ", " & LoginModeID & ")"
                LoginModeCmd.CommandText = Insert
                LoginModeCmd.ExecuteNonQuery()
            Next

            ' Get the User ID's
            If Condition IsNot Nothing Then
                ' Strips the leading ", " from both parts. For example, with Parent.ID 7, ",
                ' Device_ID" and ", 7" become " AND Device_ID = 7".
                Condition = " AND " & Condition.Remove(0, 2) & " = " & Condition2.Remove(0, 2)
            End If
            Dim UserParentName As String = "User." & ParentName
            Dim PrefixedCondition As String
            If Condition IsNot Nothing Then
                ' Position 5 is just after " AND ", so the result is " AND User.Device_ID = 7".
                ' The prefix is needed because the join also reads LoginMode.
                PrefixedCondition = Condition.Insert(5, "User.")
            End If
            Dim sqlSelect As String = "SELECT User.User_ID, User.Registration_Number, " & _
                                       "User.DeviceUserID, User.UserName, " & _
                                       "User.ResetPassword, User.PasswordExpire, " & _
                                       "User.LoginMethod, User.CalibrationSetting, " & _
                                       "LoginMode.LoginMode_Number, User.Pending_Download " & _
                                       "FROM [User] INNER JOIN LoginMode ON " & _
                                       "User.LoginMode_ID = LoginMode.LoginMode_ID " & _
                                       "WHERE User.User_Group_ID = " & UserGroup_Const & " AND " & UserParentName & " = " & IDNo & PrefixedCondition
            sqlSelect = sqlSelect & " ORDER BY User.Registration_Number"
            MyAdapter = New OleDbDataAdapter(sqlSelect, MainMod.CfgMgr.Connection)
            MyDataSet = New DataSet
            MyAdapter.Fill(MyDataSet)

            ' Create the user array that we return
            CreateUserArray(MyDataSet.Tables(0))

        Catch Ex As Exception
            ' Rethrown as a plain Exception that carries only the original message.
            Throw New Exception(Ex.Message)

        Finally
            If LoginModeCmd IsNot Nothing Then LoginModeCmd.Dispose()
            If MyAdapter IsNot Nothing Then MyAdapter.Dispose()
            If MyDataSet IsNot Nothing Then MyDataSet.Dispose()
            If LoginModeReader IsNot Nothing Then LoginModeReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The table must have the same column order as the constructor's SELECT, because
    ''' CreateUserArray reads columns by position.
    ''' </summary>
    Public Sub Load(ByVal MyDataSet As DataSet, ByVal Parent As Device)
        Core.Parent = Parent
        CreateUserArray(MyDataSet.Tables(UserDataTable_Const))
    End Sub

    Public Sub Save()
        Dim CmdSave As System.Data.OleDb.OleDbCommand
        Dim MyReader As OleDb.OleDbDataReader
        Try
            ' Get the login type
            Dim LoginType As String
            Dim DeviceID As Integer
            Dim Condition As String
            ' Uses the same area or device keying as the constructor, so the login mode lookup
            ' finds rows of the same parent.
            If TypeOf Core.Parent.Parent Is Area Then
                LoginType = "Area_ID"
                Dim ParentArea As Area = Parent.Parent
                DeviceID = ParentArea.ID
                ' As in the constructor, a device of an area has login modes of its own.
                If Parent.ID <> DummyValue_Const Then Condition = " AND Device_ID = ?"
            Else
                LoginType = "Device_ID"
                DeviceID = Parent.ID
            End If

            ' Get database related login mode ID
            Dim LoginModeSelect As String
            CmdSave = MainMod.CfgMgr.CreateCmd
            For I As Integer = 0 To Core.UserInfo.Length - 1
                Dim User As CfgMan.UserData = Core.UserInfo(I)
                If User.Dirty Then
                    Dim LoginModeID As Integer
                    ' The login mode number is mapped to this parent's LoginMode_ID for each dirty
                    ' user, because users store the number but the User table stores the ID.
                    LoginModeSelect = "SELECT LoginMode_ID FROM [LoginMode] WHERE " & LoginType & " = " & DeviceID & " AND LoginMode_Number = " & User.LoginMode & Condition
                    CmdSave.CommandText = LoginModeSelect
                    ' When Condition is set, the ? in it is filled from this parameter.
                    If Condition IsNot Nothing Then CmdSave.Parameters.AddWithValue("@Device_ID", Parent.ID)
                    MyReader = CmdSave.ExecuteReader
                    MyReader.Read()
                    If MyReader.HasRows Then
                        LoginModeID = MyReader.Item(0)
                    End If
                    MyReader.Close()

                    ' Update the user information
                    Dim UpdateCmd As String
                    UpdateCmd = "UPDATE [User] SET DeviceUserID = ?, UserName = ?, "

                    ' Only the two text fields go in as parameters; the numeric and enum fields
                    ' are spliced into the SQL text.
                    UpdateCmd = UpdateCmd & " ResetPassword = " & User.ResetPassword & _
                        ", PasswordExpire = " & User.PasswordExpire & _
                        ", LoginMethod = " & User.LoginMethod & ", "

                    UpdateCmd = UpdateCmd & " CalibrationSetting = " & User.CalibrationSetting & _
                        ", Pending_Download = " & User.PendingDownload & _
                        ", LoginMode_ID = " & LoginModeID

                    UpdateCmd = UpdateCmd & " WHERE User_ID = " & User.ID
                    CmdSave.CommandText = UpdateCmd
                    ' Removes the Device_ID parameter left from the lookup, so the two ? markers
                    ' bind to DeviceUserID and UserName in that order.
                    CmdSave.Parameters.Clear()
                    CmdSave.Parameters.Add(New OleDbParameter("@DeviceUserID", Trim(User.UserID)))
                    CmdSave.Parameters.Add(New OleDbParameter("@UserName", Trim(User.UserName)))

                    CmdSave.ExecuteNonQuery()
                    ' Empties the parameters again so the next lookup starts with none.
                    CmdSave.Parameters.Clear()

                    Dim Msg As String = RecordSaved_Const & "(User " & User.RegistrationNumber & ")" & _
                        " Login Method: " & CfgMan.LoginMethodEnumToText(User.LoginMethod) & _
                        ", User name: " & User.UserName & ", User ID: " & User.UserID & _
                        ", Password Expire: " & CfgMan.PasswordExpireEnumToText(User.PasswordExpire) & _
                        ", Login mode no.: " & User.LoginMode & ", Calibration correction: " & CfgMan.UseNotEnumToText(User.CalibrationSetting)
                    Core.Parent.Fire_DeviceProcessing(Nothing, "", Msg, CfgMan.EventTypeEnum.ETe_Information, 0)
                    ' The flag is cleared only after the row is written and reported. If an
                    ' exception stops the loop, earlier users are saved and clean, and later ones
                    ' stay dirty.
                    Core.UserInfo(I).Dirty = False
                End If
            Next

        Catch Ex As Exception
            Throw New Exception("Error saving user settings to database " & Ex.Message)

        Finally
            If CmdSave IsNot Nothing Then
                CmdSave.Dispose()
            End If

            If MyReader IsNot Nothing Then
                MyReader.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only drops the parent reference; the user array is left in place.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Core.Parent = Nothing
    End Sub


    ''' <summary>
    ''' Rebuilds the array from scratch, so any slot with no matching row keeps default values. The
    ''' table must not have more than NumUsers_Const rows.
    ''' </summary>
    Private Sub CreateUserArray(ByVal UserTable As DataTable)
        ReDim Core.UserInfo(NumUsers_Const - 1)
        ' Process the returned data
        Dim Count As Integer
        For Each MyRow As DataRow In UserTable.Rows
            ' Columns are read by position 0 to 9 in the SELECT order, and DBNull leaves the
            ' slot's default value in place.
            If MyRow.Item(0) IsNot DBNull.Value Then Core.UserInfo(Count).ID = MyRow.Item(0)
            If MyRow.Item(1) IsNot DBNull.Value Then Core.UserInfo(Count).RegistrationNumber = MyRow.Item(1)
            If MyRow.Item(2) IsNot DBNull.Value Then Core.UserInfo(Count).UserID = MyRow.Item(2)
            If MyRow.Item(3) IsNot DBNull.Value Then Core.UserInfo(Count).UserName = MyRow.Item(3)
            If MyRow.Item(4) IsNot DBNull.Value Then Core.UserInfo(Count).ResetPassword = MyRow.Item(4)
            If MyRow.Item(5) IsNot DBNull.Value Then Core.UserInfo(Count).PasswordExpire = MyRow.Item(5)
            If MyRow.Item(6) IsNot DBNull.Value Then Core.UserInfo(Count).LoginMethod = MyRow.Item(6)
            If MyRow.Item(7) IsNot DBNull.Value Then Core.UserInfo(Count).CalibrationSetting = MyRow.Item(7)
            If MyRow.Item(8) IsNot DBNull.Value Then Core.UserInfo(Count).LoginMode = MyRow.Item(8)
            If MyRow.Item(9) IsNot DBNull.Value Then Core.UserInfo(Count).PendingDownload = MyRow.Item(9)
            Count = Count + 1
        Next
    End Sub

    ''' <summary>
    ''' Dirty is left out, so two records that differ only in their Dirty flag compare equal. And
    ''' evaluates every field rather than stopping at the first mismatch.
    ''' </summary>
    Private Function Compare(ByVal User1 As CfgMan.UserData, ByVal User2 As CfgMan.UserData) As Boolean
        If User1.ID = User2.ID And _
            User1.LoginMethod = User2.LoginMethod And _
            User1.CalibrationSetting = User2.CalibrationSetting And _
            User1.PasswordExpire = User2.PasswordExpire And _
            User1.PendingDownload = User2.PendingDownload And _
            User1.RegistrationNumber = User2.RegistrationNumber And _
            User1.ResetPassword = User2.ResetPassword And _
            User1.UserID = User2.UserID And _
            User1.UserName = User2.UserName And _
            User1.LoginMode = User2.LoginMode Then Return True Else Return False
    End Function

    Public Property UserInfo() As CfgMan.UserData()
        Get
            Return Core.UserInfo
        End Get
        Set(ByVal Value As CfgMan.UserData())
            ' Value is matched slot by slot against the current array. A Value with more than 90
            ' entries raises an index error. Unchanged slots keep their Dirty flag until Save.
            For I As Integer = LBound(Value) To UBound(Value)
                If Not Compare(Core.UserInfo(I), Value(I)) Then
                    Core.UserInfo(I) = Value(I)
                    Core.UserInfo(I).Dirty = True
                End If
            Next
        End Set
    End Property

    Public ReadOnly Property Parent() As Device
        Get
            Return Core.Parent
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any slot is dirty, meaning Save still has work to do.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean
        Get
            For Each User As CfgMan.UserData In Core.UserInfo
                If User.Dirty Then Return True
            Next
            Return False
        End Get
    End Property


End Class
