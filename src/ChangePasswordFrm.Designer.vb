Partial Public Class ChangePasswordFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents UserName_Text As System.Windows.Forms.TextBox
    Friend WithEvents UserID_Text As System.Windows.Forms.TextBox
    Friend WithEvents OldPassword_Text As System.Windows.Forms.TextBox
    Friend WithEvents NewPassword_Text As System.Windows.Forms.TextBox
    Friend WithEvents ConfirmPassword_Text As System.Windows.Forms.TextBox
    Friend WithEvents OK_Cmd As System.Windows.Forms.Button
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.UserName_Text = New System.Windows.Forms.TextBox
        Me.UserID_Text = New System.Windows.Forms.TextBox
        Me.OldPassword_Text = New System.Windows.Forms.TextBox
        Me.NewPassword_Text = New System.Windows.Forms.TextBox
        Me.ConfirmPassword_Text = New System.Windows.Forms.TextBox
        Me.OK_Cmd = New System.Windows.Forms.Button
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.Text = "User name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.Text = "User ID:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.Text = "Old password:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.Text = "New password:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.Text = "Confirm new password:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'UserName_Text
        '
        Me.UserName_Text.Location = New System.Drawing.Point(136, 24)
        Me.UserName_Text.Name = "UserName_Text"
        Me.UserName_Text.Size = New System.Drawing.Size(160, 20)
        Me.UserName_Text.TabIndex = 0
        '
        'UserID_Text
        '
        Me.UserID_Text.Location = New System.Drawing.Point(136, 56)
        Me.UserID_Text.Name = "UserID_Text"
        Me.UserID_Text.Size = New System.Drawing.Size(160, 20)
        Me.UserID_Text.TabIndex = 1
        '
        'OldPassword_Text
        '
        Me.OldPassword_Text.Location = New System.Drawing.Point(136, 88)
        Me.OldPassword_Text.Name = "OldPassword_Text"
        Me.OldPassword_Text.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.OldPassword_Text.Size = New System.Drawing.Size(160, 20)
        Me.OldPassword_Text.TabIndex = 2
        '
        'NewPassword_Text
        '
        Me.NewPassword_Text.Location = New System.Drawing.Point(136, 120)
        Me.NewPassword_Text.Name = "NewPassword_Text"
        Me.NewPassword_Text.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.NewPassword_Text.Size = New System.Drawing.Size(160, 20)
        Me.NewPassword_Text.TabIndex = 3
        '
        'ConfirmPassword_Text
        '
        Me.ConfirmPassword_Text.Location = New System.Drawing.Point(136, 152)
        Me.ConfirmPassword_Text.Name = "ConfirmPassword_Text"
        Me.ConfirmPassword_Text.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ConfirmPassword_Text.Size = New System.Drawing.Size(160, 20)
        Me.ConfirmPassword_Text.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.UserName_Text)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.UserID_Text)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.OldPassword_Text)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.NewPassword_Text)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.ConfirmPassword_Text)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 184)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Device user"
        '
        'OK_Cmd
        '
        Me.OK_Cmd.Location = New System.Drawing.Point(168, 200)
        Me.OK_Cmd.Name = "OK_Cmd"
        Me.OK_Cmd.Size = New System.Drawing.Size(71, 23)
        Me.OK_Cmd.TabIndex = 1
        Me.OK_Cmd.Text = "OK"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Cmd.Location = New System.Drawing.Point(248, 200)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.Size = New System.Drawing.Size(71, 23)
        Me.Cancel_Cmd.TabIndex = 2
        Me.Cancel_Cmd.Text = "Cancel"
        '
        'ChangePasswordFrm
        '
        Me.AcceptButton = Me.OK_Cmd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Cancel_Cmd
        Me.ClientSize = New System.Drawing.Size(330, 232)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OK_Cmd)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChangePasswordFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Password"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
