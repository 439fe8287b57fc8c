Partial Class DeviceFrm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DeviceFrm))
        Me.DevName_Text = New System.Windows.Forms.TextBox()
        Me.DevIP_Text = New System.Windows.Forms.TextBox()
        Me.DevPort_Text = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DevAdd_Cmd = New System.Windows.Forms.Button()
        Me.DevClose_Cmd = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Password = New System.Windows.Forms.TextBox()
        Me.UserID = New System.Windows.Forms.TextBox()
        Me.UserName = New System.Windows.Forms.TextBox()
        Me.LoginMethodCombo = New System.Windows.Forms.ComboBox()
        Me.RegistrationNbr = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Btn_back = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_Status = New System.Windows.Forms.TextBox()
        Me.btn_Test = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DevName_Text
        '
        Me.DevName_Text.Location = New System.Drawing.Point(112, 40)
        Me.DevName_Text.MaxLength = DevNameLength_Const
        Me.DevName_Text.Name = "DevName_Text"
        Me.DevName_Text.Size = New System.Drawing.Size(152, 20)
        Me.DevName_Text.TabIndex = 0
        Me.DevName_Text.Text = ""
        '
        'DevIP_Text
        '
        Me.DevIP_Text.Location = New System.Drawing.Point(112, 72)
        Me.DevIP_Text.MaxLength = 15
        Me.DevIP_Text.Name = "DevIP_Text"
        Me.DevIP_Text.Size = New System.Drawing.Size(152, 20)
        Me.DevIP_Text.TabIndex = 1
        Me.DevIP_Text.Text = ""
        '
        'DevPort_Text
        '
        Me.DevPort_Text.Location = New System.Drawing.Point(112, 104)
        Me.DevPort_Text.MaxLength = 5
        Me.DevPort_Text.Name = "DevPort_Text"
        Me.DevPort_Text.Size = New System.Drawing.Size(152, 20)
        Me.DevPort_Text.TabIndex = 2
        Me.DevPort_Text.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Name"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "IP Address"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Port"
        '
        'DevAdd_Cmd
        '
        Me.DevAdd_Cmd.Location = New System.Drawing.Point(368, 192)
        Me.DevAdd_Cmd.Name = "DevAdd_Cmd"
        Me.DevAdd_Cmd.Size = New System.Drawing.Size(64, 23)
        Me.DevAdd_Cmd.TabIndex = 23
        Me.DevAdd_Cmd.Text = "Next >>"
        '
        'DevClose_Cmd
        '
        Me.DevClose_Cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DevClose_Cmd.Location = New System.Drawing.Point(224, 192)
        Me.DevClose_Cmd.Name = "DevClose_Cmd"
        Me.DevClose_Cmd.Size = New System.Drawing.Size(64, 23)
        Me.DevClose_Cmd.TabIndex = 21
        Me.DevClose_Cmd.Text = "Cancel"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Location = New System.Drawing.Point(72, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(368, 168)
        Me.Panel1.TabIndex = 7
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.DevPort_Text)
        Me.GroupBox4.Controls.Add(Me.DevIP_Text)
        Me.GroupBox4.Controls.Add(Me.DevName_Text)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(352, 168)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Device settings"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Location = New System.Drawing.Point(72, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(368, 168)
        Me.Panel2.TabIndex = 9
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Password)
        Me.GroupBox1.Controls.Add(Me.UserID)
        Me.GroupBox1.Controls.Add(Me.UserName)
        Me.GroupBox1.Controls.Add(Me.LoginMethodCombo)
        Me.GroupBox1.Controls.Add(Me.RegistrationNbr)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 168)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Admin settings"
        '
        'Password
        '
        Me.Password.Location = New System.Drawing.Point(128, 136)
        Me.Password.MaxLength = 8
        Me.Password.Name = "Password"
        Me.Password.PasswordChar = "*"c
        Me.Password.TabIndex = 11
        Me.Password.Text = ""
        '
        'UserID
        '
        Me.UserID.Location = New System.Drawing.Point(128, 112)
        Me.UserID.MaxLength = 8
        Me.UserID.Name = "UserID"
        Me.UserID.TabIndex = 9
        Me.UserID.Text = ""
        '
        'UserName
        '
        Me.UserName.Location = New System.Drawing.Point(128, 88)
        Me.UserName.MaxLength = 20
        Me.UserName.Name = "UserName"
        Me.UserName.Size = New System.Drawing.Size(152, 20)
        Me.UserName.TabIndex = 8
        Me.UserName.Text = ""
        '
        'LoginMethodCombo
        '
        Me.LoginMethodCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoginMethodCombo.Items.AddRange(New Object() {"Key+Com"})
        Me.LoginMethodCombo.Location = New System.Drawing.Point(128, 64)
        Me.LoginMethodCombo.Name = "LoginMethodCombo"
        Me.LoginMethodCombo.Size = New System.Drawing.Size(104, 21)
        Me.LoginMethodCombo.TabIndex = 7
        '
        'RegistrationNbr
        '
        Me.RegistrationNbr.Location = New System.Drawing.Point(88, 32)
        Me.RegistrationNbr.Name = "RegistrationNbr"
        Me.RegistrationNbr.ReadOnly = True
        Me.RegistrationNbr.Size = New System.Drawing.Size(64, 20)
        Me.RegistrationNbr.TabIndex = 6
        Me.RegistrationNbr.TabStop = False
        Me.RegistrationNbr.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(48, 138)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Password"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(48, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "User ID"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(48, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "User name"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(48, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Login method"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(32, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Number"
        '
        'Btn_back
        '
        Me.Btn_back.Location = New System.Drawing.Point(296, 192)
        Me.Btn_back.Name = "Btn_back"
        Me.Btn_back.Size = New System.Drawing.Size(64, 23)
        Me.Btn_back.TabIndex = 22
        Me.Btn_back.Text = "<< Back"
        Me.Btn_back.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Location = New System.Drawing.Point(72, 8)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel3.Size = New System.Drawing.Size(360, 168)
        Me.Panel3.TabIndex = 12
        Me.Panel3.TabStop = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_Status)
        Me.GroupBox2.Controls.Add(Me.btn_Test)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 168)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Test selected settings"
        '
        'txt_Status
        '
        Me.txt_Status.BackColor = System.Drawing.Color.White
        Me.txt_Status.Location = New System.Drawing.Point(8, 16)
        Me.txt_Status.Multiline = True
        Me.txt_Status.Name = "txt_Status"
        Me.txt_Status.ReadOnly = True
        Me.txt_Status.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Status.Size = New System.Drawing.Size(240, 136)
        Me.txt_Status.TabIndex = 2
        Me.txt_Status.TabStop = False
        Me.txt_Status.Text = ""
        '
        'btn_Test
        '
        Me.btn_Test.Location = New System.Drawing.Point(264, 32)
        Me.btn_Test.Name = "btn_Test"
        Me.btn_Test.TabIndex = 1
        Me.btn_Test.Text = "Test"
        '
        'DeviceFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(440, 224)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Btn_back)
        Me.Controls.Add(Me.DevAdd_Cmd)
        Me.Controls.Add(Me.DevClose_Cmd)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeviceFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Device"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DevName_Text As System.Windows.Forms.TextBox
    Friend WithEvents DevIP_Text As System.Windows.Forms.TextBox
    Friend WithEvents DevPort_Text As System.Windows.Forms.TextBox
    Friend WithEvents DevAdd_Cmd As System.Windows.Forms.Button
    Friend WithEvents DevClose_Cmd As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Password As System.Windows.Forms.TextBox
    Friend WithEvents UserID As System.Windows.Forms.TextBox
    Friend WithEvents UserName As System.Windows.Forms.TextBox
    Friend WithEvents LoginMethodCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RegistrationNbr As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Btn_back As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btn_Test As System.Windows.Forms.Button
    Friend WithEvents txt_Status As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

End Class
