Partial Class AppUserFrm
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

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AppUserFrm))
    Me.Cancel_Cmd = New System.Windows.Forms.Button
    Me.OK_Cmd = New System.Windows.Forms.Button
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.Password_Text = New System.Windows.Forms.TextBox
    Me.Username_Text = New System.Windows.Forms.TextBox
    Me.PictureBox1 = New System.Windows.Forms.PictureBox
    Me.SuspendLayout()
    '
    'Cancel_Cmd
    '
    Me.Cancel_Cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel_Cmd.Location = New System.Drawing.Point(320, 64)
    Me.Cancel_Cmd.Name = "Cancel_Cmd"
    Me.Cancel_Cmd.Size = New System.Drawing.Size(72, 23)
    Me.Cancel_Cmd.TabIndex = 4
    Me.Cancel_Cmd.Text = "Cancel"
    '
    'OK_Cmd
    '
    Me.OK_Cmd.Location = New System.Drawing.Point(320, 32)
    Me.OK_Cmd.Name = "OK_Cmd"
    Me.OK_Cmd.Size = New System.Drawing.Size(72, 23)
    Me.OK_Cmd.TabIndex = 3
    Me.OK_Cmd.Text = "OK"
    '
    'Label2
    '
    Me.Label2.Location = New System.Drawing.Point(88, 64)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(64, 16)
    Me.Label2.TabIndex = 12
    Me.Label2.Text = "Password:"
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(88, 16)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(64, 16)
    Me.Label1.TabIndex = 9
    Me.Label1.Text = "User name:"
    '
    'Password_Text
    '
    Me.Password_Text.Location = New System.Drawing.Point(88, 80)
    Me.Password_Text.Name = "Password_Text"
    Me.Password_Text.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.Password_Text.Size = New System.Drawing.Size(208, 20)
    Me.Password_Text.TabIndex = 1
    Me.Password_Text.Text = ""
    '
    'Username_Text
    '
    Me.Username_Text.Location = New System.Drawing.Point(88, 32)
    Me.Username_Text.Name = "Username_Text"
    Me.Username_Text.Size = New System.Drawing.Size(208, 20)
    Me.Username_Text.TabIndex = 0
    Me.Username_Text.Text = ""
    '
    'PictureBox1
    '
    Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(48, 50)
    Me.PictureBox1.TabIndex = 13
    Me.PictureBox1.TabStop = False
    '
    'AppUserFrm
    '
    Me.AcceptButton = Me.OK_Cmd
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.Cancel_Cmd
    Me.ClientSize = New System.Drawing.Size(410, 128)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.Password_Text)
    Me.Controls.Add(Me.Username_Text)
    Me.Controls.Add(Me.Cancel_Cmd)
    Me.Controls.Add(Me.OK_Cmd)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "AppUserFrm"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Password_Text As System.Windows.Forms.TextBox
  Friend WithEvents Username_Text As System.Windows.Forms.TextBox
  Friend WithEvents OK_Cmd As System.Windows.Forms.Button
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
#End Region
End Class
