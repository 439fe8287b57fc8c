''' <summary>
''' Authenticates a user when the object is built: the constructor passes the credentials to
''' ConnectDB, which looks the name up in the User table and fills the private CoreStruct that the
''' three read-only properties read back. A match needs a row with no Device_ID and no AREA_ID. The
''' Base64 form of the password's UTF-8 bytes must also equal the stored value. Any failure clears
''' the stored name and password and throws, so New never yields a User.
''' </summary>
Public Class User
    Private Structure CoreStruct
        Dim IsAdmin As Boolean
        Dim UserName As String
        Dim Password As String
    End Structure
    Dim Core As CoreStruct
    Public ReadOnly Property IsAdmin() As Boolean
        Get
            Return Core.IsAdmin
        End Get
    End Property
    Public ReadOnly Property UserName() As String
        Get
            Return Core.UserName
        End Get
    End Property
    Public ReadOnly Property Password() As String
        Get
            Return Core.Password
        End Get
    End Property
    Public Sub New(ByVal UserName As String, ByVal Password As String)
        ConnectDB(UserName, Password)
    End Sub
    Private Sub ConnectDB(ByVal UserName As String, ByVal Password As String)
        Core.IsAdmin = False
        Dim EncodedPassword As String
        Dim MyComm As OleDb.OleDbCommand
        Dim DR As OleDb.OleDbDataReader
        Try
            Dim SQL As String
            SQL = "SELECT UserName, Password, PasswordExpire, User_Group_Name "
            SQL &= " FROM User_Group RIGHT JOIN [User] ON User_Group.User_Group_ID = User.User_Group_ID "
            ' Both sides are upper-cased, so "Bob" and "BOB" match the same row, and only the
            ' first row read is checked.
            SQL &= " WHERE ucase(UserName) = ? AND Device_ID IS NULL AND AREA_ID IS NULL;"
            MyComm = New OleDb.OleDbCommand(SQL, CfgMgr.Connection)
            MyComm.CommandType = CommandType.Text
            MyComm.Parameters.AddWithValue("@UserName", UCase(UserName))
            Try
                EncodedPassword = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Password))
                DR = MyComm.ExecuteReader
                DR.Read()
                If DR.HasRows = False Then
                    Throw New Exception("Invalid Login.")
                Else
                    ' A NULL stored password is accepted only when EncodedPassword is empty, and
                    ' any other password is rejected.
                    If DR.Item(1) Is DBNull.Value And Not EncodedPassword = "" Then
                        Throw New Exception("Invalid Login.")
                    Else
                        If DR.Item(1) IsNot DBNull.Value Then
                            If Not CType(DR.Item(1), String) = EncodedPassword Then
                                Throw New Exception("Invalid Login.")
                            End If
                        End If
                        If Not DR.Item(3) Is DBNull.Value Then
                            ' The RIGHT JOIN keeps users without a group, and their NULL group
                            ' name leaves IsAdmin False. "Administrator" in any casing sets it
                            ' True.
                            If UCase(DR.Item(3)) = "ADMINISTRATOR" Then
                                Core.IsAdmin = True
                            End If
                        End If
                        ' Keeps the stored spelling of the name rather than the typed one, and
                        ' keeps the password as given rather than its Base64 form.
                        Core.UserName = DR.Item(0)
                        Core.Password = Password
                    End If
                End If
            Catch MyException As Exception
                ' Inner failures, including rejected logins, surface with messages such as "Error
                ' Authorizing User - Invalid Login."
                Throw New Exception("Error Authorizing User - " & MyException.Message)
            End Try
        Catch ThisException As Exception
            Core.UserName = ""
            Core.Password = ""
            If DR IsNot Nothing Then DR.Close()
            If MyComm IsNot Nothing Then MyComm.Dispose()
            ' Rethrows only the message, as a plain Exception, after the stored name and password
            ' have been cleared.
            Throw New Exception(ThisException.Message)
        Finally
            If DR IsNot Nothing Then DR.Close()
            If MyComm IsNot Nothing Then MyComm.Dispose()
        End Try
    End Sub
End Class
