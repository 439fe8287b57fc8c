Partial Class AdminEditFrm
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LoginMethodCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PasswordExpireCombo As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ResetPassword_CB As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Admin_Panel As System.Windows.Forms.Panel
    Friend WithEvents UserID_Label As System.Windows.Forms.Label
    Friend WithEvents RegistrationNbr_Text As System.Windows.Forms.TextBox
    Friend WithEvents UserName_Text As System.Windows.Forms.TextBox
    Friend WithEvents Password_Label As System.Windows.Forms.Label
    Friend WithEvents Password_Text As System.Windows.Forms.TextBox
    Friend WithEvents UserID_Text As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AdminEditFrm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LoginMethodCombo = New System.Windows.Forms.ComboBox()
        Me.RegistrationNbr_Text = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Admin_Panel = New System.Windows.Forms.Panel()
        Me.UserName_Text = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Password_Label = New System.Windows.Forms.Label()
        Me.UserID_Label = New System.Windows.Forms.Label()
        Me.Password_Text = New System.Windows.Forms.TextBox()
        Me.ResetPassword_CB = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PasswordExpireCombo = New System.Windows.Forms.ComboBox()
        Me.UserID_Text = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.Admin_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LoginMethodCombo)
        Me.GroupBox1.Controls.Add(Me.RegistrationNbr_Text)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Admin_Panel)
        Me.GroupBox1.Location = New System.Drawing.Point(80, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 216)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Admin settings"
        '
        'LoginMethodCombo
        '
        Me.LoginMethodCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoginMethodCombo.Items.AddRange(New Object() {"Off", "Key", "Key+Com"})
        Me.LoginMethodCombo.Location = New System.Drawing.Point(160, 64)
        Me.LoginMethodCombo.Name = "LoginMethodCombo"
        Me.LoginMethodCombo.Size = New System.Drawing.Size(104, 21)
        Me.LoginMethodCombo.TabIndex = 0
        '
        'RegistrationNbr_Text
        '
        Me.RegistrationNbr_Text.Location = New System.Drawing.Point(104, 32)
        Me.RegistrationNbr_Text.Name = "RegistrationNbr_Text"
        Me.RegistrationNbr_Text.ReadOnly = True
        Me.RegistrationNbr_Text.Size = New System.Drawing.Size(64, 20)
        Me.RegistrationNbr_Text.TabIndex = 6
        Me.RegistrationNbr_Text.TabStop = False
        Me.RegistrationNbr_Text.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(48, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Login method"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number"
        '
        'Admin_Panel
        '
        Me.Admin_Panel.Controls.Add(Me.UserName_Text)
        Me.Admin_Panel.Controls.Add(Me.Label6)
        Me.Admin_Panel.Controls.Add(Me.Password_Label)
        Me.Admin_Panel.Controls.Add(Me.UserID_Label)
        Me.Admin_Panel.Controls.Add(Me.Password_Text)
        Me.Admin_Panel.Controls.Add(Me.ResetPassword_CB)
        Me.Admin_Panel.Controls.Add(Me.Label3)
        Me.Admin_Panel.Controls.Add(Me.PasswordExpireCombo)
        Me.Admin_Panel.Controls.Add(Me.UserID_Text)
        Me.Admin_Panel.Location = New System.Drawing.Point(32, 88)
        Me.Admin_Panel.Name = "Admin_Panel"
        Me.Admin_Panel.Size = New System.Drawing.Size(288, 120)
        Me.Admin_Panel.TabIndex = 14
        '
        'UserName_Text
        '
        Me.UserName_Text.Location = New System.Drawing.Point(128, 0)
        Me.UserName_Text.MaxLength = 20
        Me.UserName_Text.Name = "UserName_Text"
        Me.UserName_Text.Size = New System.Drawing.Size(152, 20)
        Me.UserName_Text.TabIndex = 1
        Me.UserName_Text.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Password expire"
        '
        'Password_Label
        '
        Me.Password_Label.Location = New System.Drawing.Point(16, 48)
        Me.Password_Label.Name = "Password_Label"
        Me.Password_Label.Size = New System.Drawing.Size(56, 16)
        Me.Password_Label.TabIndex = 4
        Me.Password_Label.Text = "Password"
        '
        'UserID_Label
        '
        Me.UserID_Label.Location = New System.Drawing.Point(16, 24)
        Me.UserID_Label.Name = "UserID_Label"
        Me.UserID_Label.Size = New System.Drawing.Size(48, 16)
        Me.UserID_Label.TabIndex = 3
        Me.UserID_Label.Text = "User ID"
        '
        'Password_Text
        '
        Me.Password_Text.Location = New System.Drawing.Point(128, 48)
        Me.Password_Text.MaxLength = 8
        Me.Password_Text.Name = "Password_Text"
        Me.Password_Text.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Password_Text.TabIndex = 3
        Me.Password_Text.Text = ""
        '
        'ResetPassword_CB
        '
        Me.ResetPassword_CB.Location = New System.Drawing.Point(16, 96)
        Me.ResetPassword_CB.Name = "ResetPassword_CB"
        Me.ResetPassword_CB.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ResetPassword_CB.Size = New System.Drawing.Size(112, 24)
        Me.ResetPassword_CB.TabIndex = 5
        Me.ResetPassword_CB.Text = "Password reset"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "User name"
        '
        'PasswordExpireCombo
        '
        Me.PasswordExpireCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PasswordExpireCombo.Items.AddRange(New Object() {"Off", "1month", "3month", "6month"})
        Me.PasswordExpireCombo.Location = New System.Drawing.Point(128, 72)
        Me.PasswordExpireCombo.Name = "PasswordExpireCombo"
        Me.PasswordExpireCombo.Size = New System.Drawing.Size(104, 21)
        Me.PasswordExpireCombo.TabIndex = 4
        '
        'UserID_Text
        '
        Me.UserID_Text.Location = New System.Drawing.Point(128, 24)
        Me.UserID_Text.MaxLength = 8
        Me.UserID_Text.Name = "UserID_Text"
        Me.UserID_Text.TabIndex = 2
        Me.UserID_Text.Text = ""
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(256, 232)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(352, 232)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox2.TabIndex = 4
        Me.PictureBox2.TabStop = False
        '
        'AdminEditFrm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(440, 262)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdminEditFrm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Admin"
        Me.GroupBox1.ResumeLayout(False)
        Me.Admin_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
