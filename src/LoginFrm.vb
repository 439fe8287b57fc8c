''' <summary>
''' Login dialog that clears its fields on load and passes the typed user name and password to
''' CfgMgr.LoginUser. On success it closes with DialogResult OK; on any exception it shows the
''' message in red and refocuses the user name box. Cancel closes with DialogResult Cancel.
''' </summary>
Public Class LoginFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region
    Private Sub LoginFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UserName_Text.Text = ""
        Password_Text.Text = ""
        Error_Msg.Text = ""
    End Sub

    Private Sub Login_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Login_Cmd.Click
        Error_Msg.Text = ""

        Try
            ' An empty user name is rejected by throwing, so it reaches the same Catch and shows
            ' the same message as a failed login.
            If UserName_Text.Text = "" Then
                Throw New Exception("Error Authorizing User - Invalid Login.")
            End If

            CfgMgr.LoginUser(UserName_Text.Text, Password_Text.Text)
            ' This runs only if LoginUser returns without throwing, and lets a ShowDialog caller
            ' tell success from cancel.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch oExcept As Exception
            Error_Msg.ForeColor = Color.Red
            Error_Msg.Text = oExcept.Message
            UserName_Text.Focus()
        End Try
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch oExcept As Exception
            MsgBox(oExcept.Message)
        End Try
    End Sub

End Class
