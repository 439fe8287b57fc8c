''' <summary>
''' Asks for a device user's name, user ID, old and new password, then changes that password on
''' the target: one device, or every device of an area.
''' </summary>
Partial Public Class ChangePasswordFrm

    ''' <summary>
    ''' Holds the target passed to the constructor; it is typed Object, so its Name is looked up at
    ''' run time.
    ''' </summary>
    Private Structure Core_Struct
        Dim Target As Object
    End Structure
    Private Core As Core_Struct

    Public Sub New(ByVal Target As Object)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Core.Target = Target
    End Sub

    Private Sub ChangePasswordFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Change Password - " & Core.Target.Name
    End Sub

    Private Sub OK_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Cmd.Click
        Dim ProgressForm As ProgressFrm
        Try
            ' The checks run in order (name, length, confirmation). The first one that fails
            ' focuses its field and returns, leaving the dialog open.
            If UserName_Text.Text.Trim = "" Then
                MsgBox("Please enter a user name.")
                UserName_Text.Focus()
                Exit Sub
            End If
            ' Length counts the untrimmed text, so spaces count toward the minimum.
            If NewPassword_Text.Text.Length < MinPwdLength_Const Then
                MsgBox("Password must be at least " & CStr(MinPwdLength_Const) & " characters long.")
                NewPassword_Text.Focus()
                Exit Sub
            End If
            If NewPassword_Text.Text <> ConfirmPassword_Text.Text Then
                MsgBox("The new password and its confirmation differ.")
                ConfirmPassword_Text.Focus()
                Exit Sub
            End If

            ' Name and user ID are trimmed, but both passwords are passed exactly as typed.
            ProgressForm = New ProgressFrm(Core.Target, CfgMan.ActionTypeEnum.ATe_ChangePassword, CfgMan.DownloadTypeEnum.DTe_All, False, _
                UserName_Text.Text.Trim, UserID_Text.Text.Trim, OldPassword_Text.Text, NewPassword_Text.Text)
            ProgressForm.ShowDialog(Me)

            ' Reached only after the progress dialog returns. An exception skips it and keeps this
            ' form open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' ProgressForm is still Nothing when a check exits early, so Dispose runs only once it
            ' exists.
            If ProgressForm IsNot Nothing Then ProgressForm.Dispose()
        End Try
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        Me.Close()
    End Sub

End Class
