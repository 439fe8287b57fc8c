Partial Public Class UserEditFrm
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

    'Required by the Win Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Win Form Designer
    'It can be modified using the Win Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PasswordExpireCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UserID As System.Windows.Forms.TextBox
    Friend WithEvents UserName As System.Windows.Forms.TextBox
    Friend WithEvents LoginMethodCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RegistrationNbr As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LoginModeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CalibrationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ResetPassword_CB As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents User_Panel As System.Windows.Forms.Panel
    Friend WithEvents UserID_Label As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserEditFrm))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LoginMethodCombo = New System.Windows.Forms.ComboBox
        Me.RegistrationNbr = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.User_Panel = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ResetPassword_CB = New System.Windows.Forms.CheckBox
        Me.CalibrationCombo = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.LoginModeCombo = New System.Windows.Forms.ComboBox
        Me.UserID_Label = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.PasswordExpireCombo = New System.Windows.Forms.ComboBox
        Me.UserID = New System.Windows.Forms.TextBox
        Me.UserName = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        Me.User_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(344, 264)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(256, 264)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LoginMethodCombo)
        Me.GroupBox1.Controls.Add(Me.RegistrationNbr)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.User_Panel)
        Me.GroupBox1.Location = New System.Drawing.Point(80, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 248)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "User settings"
        '
        'LoginMethodCombo
        '
        Me.LoginMethodCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoginMethodCombo.Items.AddRange(New Object() {"Off", "Key", "Com", "Key+Com"})
        Me.LoginMethodCombo.Location = New System.Drawing.Point(160, 64)
        Me.LoginMethodCombo.Name = "LoginMethodCombo"
        Me.LoginMethodCombo.Size = New System.Drawing.Size(104, 21)
        Me.LoginMethodCombo.TabIndex = 0
        '
        'RegistrationNbr
        '
        Me.RegistrationNbr.Location = New System.Drawing.Point(104, 32)
        Me.RegistrationNbr.Name = "RegistrationNbr"
        Me.RegistrationNbr.ReadOnly = True
        Me.RegistrationNbr.Size = New System.Drawing.Size(64, 20)
        Me.RegistrationNbr.TabIndex = 6
        Me.RegistrationNbr.TabStop = False
        Me.RegistrationNbr.Text = ""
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
        'User_Panel
        '
        Me.User_Panel.Controls.Add(Me.Label6)
        Me.User_Panel.Controls.Add(Me.Label7)
        Me.User_Panel.Controls.Add(Me.ResetPassword_CB)
        Me.User_Panel.Controls.Add(Me.CalibrationCombo)
        Me.User_Panel.Controls.Add(Me.Label8)
        Me.User_Panel.Controls.Add(Me.LoginModeCombo)
        Me.User_Panel.Controls.Add(Me.UserID_Label)
        Me.User_Panel.Controls.Add(Me.Label3)
        Me.User_Panel.Controls.Add(Me.PasswordExpireCombo)
        Me.User_Panel.Controls.Add(Me.UserID)
        Me.User_Panel.Controls.Add(Me.UserName)
        Me.User_Panel.Location = New System.Drawing.Point(40, 88)
        Me.User_Panel.Name = "User_Panel"
        Me.User_Panel.Size = New System.Drawing.Size(280, 152)
        Me.User_Panel.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Password expire"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Login mode no."
        '
        'ResetPassword_CB
        '
        Me.ResetPassword_CB.Location = New System.Drawing.Point(0, 128)
        Me.ResetPassword_CB.Name = "ResetPassword_CB"
        Me.ResetPassword_CB.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ResetPassword_CB.Size = New System.Drawing.Size(112, 24)
        Me.ResetPassword_CB.TabIndex = 6
        Me.ResetPassword_CB.Text = "Password reset"
        '
        'CalibrationCombo
        '
        Me.CalibrationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CalibrationCombo.Items.AddRange(New Object() {"Use", "Not"})
        Me.CalibrationCombo.Location = New System.Drawing.Point(120, 104)
        Me.CalibrationCombo.Name = "CalibrationCombo"
        Me.CalibrationCombo.Size = New System.Drawing.Size(104, 21)
        Me.CalibrationCombo.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 96)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 32)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Calibration correction set"
        '
        'LoginModeCombo
        '
        Me.LoginModeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoginModeCombo.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30"})
        Me.LoginModeCombo.Location = New System.Drawing.Point(120, 72)
        Me.LoginModeCombo.Name = "LoginModeCombo"
        Me.LoginModeCombo.Size = New System.Drawing.Size(104, 21)
        Me.LoginModeCombo.TabIndex = 4
        '
        'UserID_Label
        '
        Me.UserID_Label.Location = New System.Drawing.Point(8, 24)
        Me.UserID_Label.Name = "UserID_Label"
        Me.UserID_Label.Size = New System.Drawing.Size(48, 16)
        Me.UserID_Label.TabIndex = 3
        Me.UserID_Label.Text = "User ID"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "User name"
        '
        'PasswordExpireCombo
        '
        Me.PasswordExpireCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PasswordExpireCombo.Items.AddRange(New Object() {"Off", "1month", "3month", "6month"})
        Me.PasswordExpireCombo.Location = New System.Drawing.Point(120, 48)
        Me.PasswordExpireCombo.Name = "PasswordExpireCombo"
        Me.PasswordExpireCombo.Size = New System.Drawing.Size(104, 21)
        Me.PasswordExpireCombo.TabIndex = 3
        '
        'UserID
        '
        Me.UserID.Location = New System.Drawing.Point(120, 24)
        Me.UserID.MaxLength = 8
        Me.UserID.Name = "UserID"
        Me.UserID.TabIndex = 2
        Me.UserID.Text = ""
        '
        'UserName
        '
        Me.UserName.Location = New System.Drawing.Point(120, 0)
        Me.UserName.MaxLength = 20
        Me.UserName.Name = "UserName"
        Me.UserName.Size = New System.Drawing.Size(152, 20)
        Me.UserName.TabIndex = 1
        Me.UserName.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = False
        '
        'UserEditFrm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(440, 296)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserEditFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit User"
        Me.GroupBox1.ResumeLayout(False)
        Me.User_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
