Imports System.Text
Imports System.Data.OleDb

''' <summary>
''' Dialog for adding or editing an application-level user, meaning a User row with neither
''' Device_ID nor Area_ID, which checks the name and password before closing with OK.
''' </summary>
Public Class AppUserFrm
    Inherits System.Windows.Forms.Form

    Public Structure Core_Struct
        Dim Username As String
        Dim Password As String
        Dim Cmd As System.Data.OleDb.OleDbCommand
    End Structure
    ''' <summary>
    ''' Core keeps the accepted name and password. Core.Cmd is either supplied by the caller or
    ''' created on first use in CheckAppUser.
    ''' </summary>
    Private Core As Core_Struct

    Public Sub New(ByVal Cmd As System.Data.OleDb.OleDbCommand)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Core.Cmd = Cmd
    End Sub

    ''' <summary>
    ''' Edit mode: a non-empty Username makes Load retitle the form and prefill the fields, and
    ''' Password must be Base64 text or Load reports an error.
    ''' </summary>
    Public Sub New(ByVal Cmd As System.Data.OleDb.OleDbCommand, ByVal Username As String, ByVal Password As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Core.Cmd = Cmd
        Core.Username = Username
        Core.Password = Password
    End Sub

    Public ReadOnly Property Username() As String
        Get
            Return Core.Username
        End Get
    End Property

    ''' <summary>
    ''' After OK this holds the plain text that was entered, not its Base64 form.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return Core.Password
        End Get
    End Property

    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        Try
            Dim CheckUsername As Boolean
            Dim Result, Username, Password As String
            Username = Username_Text.Text.Trim
            Password = Password_Text.Text.Trim

            ' The duplicate check runs when adding, or when editing changes the name other than by
            ' case, so renaming "Bob" to "BOB" skips it.
            If Core.Username = "" Then
                CheckUsername = True
            ElseIf Not Core.Username.ToUpper = Username.ToUpper Then
                CheckUsername = True
            End If

            ' An empty result means every check passed.
            Result = CheckAppUser(Username, Password, CheckUsername)

            If Result = "" Then
                Core.Username = Username
                Core.Password = Password
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                MsgBox(Result)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AppUserFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            If Core.Username = "" Then
                Me.Text = "Add System User"
            Else

                Me.Text = "Edit System User"
                Username_Text.Text = Core.Username
                ' Decodes the stored Base64 text as UTF-8 so the user sees and edits the plain
                ' password.
                Core.Password = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(Core.Password))
                Password_Text.Text = Core.Password

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '<Summary>Check whether an application user already exists and if valid user name and password</Summary>
    '<Returns>A string containing an error message is returned is any check fails. An empty string is returned if all checks pass.</Returns>
    Private Function CheckAppUser(ByVal Username As String, ByVal Password As String, ByVal CheckUsername As Boolean) As String
        'Confirm that a value is entered
        If Username.Trim = "" Then
            CheckAppUser = "Please enter a user name."
        ElseIf Password = "" Then
            CheckAppUser = "Please enter a password."
        End If

        ' The function result starts as Nothing, which VB treats as equal to "", so each later
        ' stage runs only if no earlier stage set a message.
        If CheckAppUser = "" Then

            If CheckUsername = True Then

                Dim SQL As String
                SQL = "SELECT UserName" & _
                " FROM [User] WHERE UserName = ? AND Device_ID IS NULL AND Area_ID IS NULL"

                ' Falls back to a new command when the constructor received none, and keeps it for
                ' later checks.
                If Core.Cmd Is Nothing Then Core.Cmd = CfgMgr.CreateCmd

                Dim Dr As OleDbDataReader

                Core.Cmd.CommandText = SQL
                Core.Cmd.Parameters.Clear()
                Core.Cmd.Parameters.AddWithValue("UserName", Username)

                Dr = Core.Cmd.ExecuteReader

                ' Any existing application-level row with this name means the name is taken.
                If Dr.HasRows Then
                    CheckAppUser = "The user '" & Username & "' already exists."
                End If

                Dr.Close()
                ' Clears the parameter so the shared command is not left holding this query's
                ' value.
                Core.Cmd.Parameters.Clear()
            End If

            If CheckAppUser = "" Then

                If Username.Length > AppUserLength_Const Then
                    CheckAppUser = "User name exceeds the maximum length."
                End If

                If CheckAppUser = "" Then
                    ' The length limit applies to the Base64 form, which takes 4 characters per 3
                    ' bytes, rounded up: a 9-byte password becomes 12 characters. Only the local
                    ' copy is encoded.
                    Password = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Password))

                    If Password.Length > AppPwdLength_Const Then
                        CheckAppUser = "Password exceeds the maximum length."
                    End If

                End If
            End If
        End If

    End Function
End Class
