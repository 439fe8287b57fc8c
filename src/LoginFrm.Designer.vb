<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Error_Msg As System.Windows.Forms.Label
    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents Login_Cmd As System.Windows.Forms.Button
    Friend WithEvents Password_Text As System.Windows.Forms.TextBox
    Friend WithEvents UserName_Text As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LoginFrm))
        Me.Error_Msg = New System.Windows.Forms.Label
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.Login_Cmd = New System.Windows.Forms.Button
        Me.Password_Text = New System.Windows.Forms.TextBox
        Me.UserName_Text = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'Error_Msg
        '
        Me.Error_Msg.Location = New System.Drawing.Point(88, 112)
        Me.Error_Msg.Name = "Error_Msg"
        Me.Error_Msg.Size = New System.Drawing.Size(264, 40)
        Me.Error_Msg.TabIndex = 13
        Me.Error_Msg.Text = "Error_Msg"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Cmd.Location = New System.Drawing.Point(280, 64)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.TabIndex = 12
        Me.Cancel_Cmd.Text = "Cancel"
        '
        'Login_Cmd
        '
        Me.Login_Cmd.Location = New System.Drawing.Point(280, 32)
        Me.Login_Cmd.Name = "Login_Cmd"
        Me.Login_Cmd.TabIndex = 11
        Me.Login_Cmd.Text = "Login"
        '
        'Password_Text
        '
        Me.Password_Text.Location = New System.Drawing.Point(88, 80)
        Me.Password_Text.Name = "Password_Text"
        Me.Password_Text.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Password_Text.Size = New System.Drawing.Size(176, 20)
        Me.Password_Text.TabIndex = 10
        Me.Password_Text.Text = "Password_Text"
        '
        'UserName_Text
        '
        Me.UserName_Text.Location = New System.Drawing.Point(88, 32)
        Me.UserName_Text.Name = "UserName_Text"
        Me.UserName_Text.Size = New System.Drawing.Size(176, 20)
        Me.UserName_Text.TabIndex = 9
        Me.UserName_Text.Text = "UserName_Text"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(88, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Password:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(88, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Username:"
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 50)
        Me.PictureBox2.TabIndex = 15
        Me.PictureBox2.TabStop = False
        '
        'LoginFrm
        '
        Me.AcceptButton = Me.Login_Cmd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Cancel_Cmd
        Me.ClientSize = New System.Drawing.Size(370, 152)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Error_Msg)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.Login_Cmd)
        Me.Controls.Add(Me.Password_Text)
        Me.Controls.Add(Me.UserName_Text)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System Login"
        Me.ResumeLayout(False)

    End Sub

End Class
