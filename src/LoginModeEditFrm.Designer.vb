<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LoginModeEditFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents txt_Number As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SignRecordCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents MenuCombo As System.Windows.Forms.ComboBox
    Friend WithEvents StopCombo As System.Windows.Forms.ComboBox
    Friend WithEvents StartCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OtherCombo As System.Windows.Forms.ComboBox
    Friend WithEvents EmailCombo As System.Windows.Forms.ComboBox
    Friend WithEvents LoadCombo As System.Windows.Forms.ComboBox
    Friend WithEvents BatchCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SaveCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MessageCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SnapshotCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MathCombo As System.Windows.Forms.ComboBox
    Friend WithEvents AlarmCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MediaCombo As System.Windows.Forms.ComboBox
    Friend WithEvents l1 As System.Windows.Forms.Label
    Friend WithEvents DispCombo As System.Windows.Forms.ComboBox
    Friend WithEvents l2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LoginModeEditFrm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Number = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OtherCombo = New System.Windows.Forms.ComboBox()
        Me.EmailCombo = New System.Windows.Forms.ComboBox()
        Me.LoadCombo = New System.Windows.Forms.ComboBox()
        Me.BatchCombo = New System.Windows.Forms.ComboBox()
        Me.SaveCombo = New System.Windows.Forms.ComboBox()
        Me.MessageCombo = New System.Windows.Forms.ComboBox()
        Me.SnapshotCombo = New System.Windows.Forms.ComboBox()
        Me.MathCombo = New System.Windows.Forms.ComboBox()
        Me.MediaCombo = New System.Windows.Forms.ComboBox()
        Me.AlarmCombo = New System.Windows.Forms.ComboBox()
        Me.l1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.StartCombo = New System.Windows.Forms.ComboBox()
        Me.DispCombo = New System.Windows.Forms.ComboBox()
        Me.StopCombo = New System.Windows.Forms.ComboBox()
        Me.MenuCombo = New System.Windows.Forms.ComboBox()
        Me.UserCombo = New System.Windows.Forms.ComboBox()
        Me.l2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SignRecordCombo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(80, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number"
        '
        'txt_Number
        '
        Me.txt_Number.Location = New System.Drawing.Point(80, 24)
        Me.txt_Number.Name = "txt_Number"
        Me.txt_Number.ReadOnly = True
        Me.txt_Number.Size = New System.Drawing.Size(48, 20)
        Me.txt_Number.TabIndex = 1
        Me.txt_Number.TabStop = False
        Me.txt_Number.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OtherCombo)
        Me.GroupBox1.Controls.Add(Me.EmailCombo)
        Me.GroupBox1.Controls.Add(Me.LoadCombo)
        Me.GroupBox1.Controls.Add(Me.BatchCombo)
        Me.GroupBox1.Controls.Add(Me.SaveCombo)
        Me.GroupBox1.Controls.Add(Me.MessageCombo)
        Me.GroupBox1.Controls.Add(Me.SnapshotCombo)
        Me.GroupBox1.Controls.Add(Me.MathCombo)
        Me.GroupBox1.Controls.Add(Me.MediaCombo)
        Me.GroupBox1.Controls.Add(Me.AlarmCombo)
        Me.GroupBox1.Controls.Add(Me.l1)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.StartCombo)
        Me.GroupBox1.Controls.Add(Me.DispCombo)
        Me.GroupBox1.Controls.Add(Me.StopCombo)
        Me.GroupBox1.Controls.Add(Me.MenuCombo)
        Me.GroupBox1.Controls.Add(Me.UserCombo)
        Me.GroupBox1.Controls.Add(Me.l2)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.SignRecordCombo)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(80, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(424, 280)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Login mode settings"
        '
        'OtherCombo
        '
        Me.OtherCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OtherCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.OtherCombo.Location = New System.Drawing.Point(320, 248)
        Me.OtherCombo.Name = "OtherCombo"
        Me.OtherCombo.Size = New System.Drawing.Size(72, 21)
        Me.OtherCombo.TabIndex = 15
        '
        'EmailCombo
        '
        Me.EmailCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EmailCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.EmailCombo.Location = New System.Drawing.Point(320, 224)
        Me.EmailCombo.Name = "EmailCombo"
        Me.EmailCombo.Size = New System.Drawing.Size(72, 21)
        Me.EmailCombo.TabIndex = 14
        '
        'LoadCombo
        '
        Me.LoadCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoadCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.LoadCombo.Location = New System.Drawing.Point(320, 200)
        Me.LoadCombo.Name = "LoadCombo"
        Me.LoadCombo.Size = New System.Drawing.Size(72, 21)
        Me.LoadCombo.TabIndex = 13
        '
        'BatchCombo
        '
        Me.BatchCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BatchCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.BatchCombo.Location = New System.Drawing.Point(320, 80)
        Me.BatchCombo.Name = "BatchCombo"
        Me.BatchCombo.Size = New System.Drawing.Size(72, 21)
        Me.BatchCombo.TabIndex = 8
        '
        'SaveCombo
        '
        Me.SaveCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SaveCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.SaveCombo.Location = New System.Drawing.Point(320, 176)
        Me.SaveCombo.Name = "SaveCombo"
        Me.SaveCombo.Size = New System.Drawing.Size(72, 21)
        Me.SaveCombo.TabIndex = 12
        '
        'MessageCombo
        '
        Me.MessageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MessageCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.MessageCombo.Location = New System.Drawing.Point(320, 104)
        Me.MessageCombo.Name = "MessageCombo"
        Me.MessageCombo.Size = New System.Drawing.Size(72, 21)
        Me.MessageCombo.TabIndex = 9
        '
        'SnapshotCombo
        '
        Me.SnapshotCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SnapshotCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.SnapshotCombo.Location = New System.Drawing.Point(320, 128)
        Me.SnapshotCombo.Name = "SnapshotCombo"
        Me.SnapshotCombo.Size = New System.Drawing.Size(72, 21)
        Me.SnapshotCombo.TabIndex = 10
        '
        'MathCombo
        '
        Me.MathCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MathCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.MathCombo.Location = New System.Drawing.Point(320, 152)
        Me.MathCombo.Name = "MathCombo"
        Me.MathCombo.Size = New System.Drawing.Size(72, 21)
        Me.MathCombo.TabIndex = 11
        '
        'MediaCombo
        '
        Me.MediaCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MediaCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.MediaCombo.Location = New System.Drawing.Point(136, 240)
        Me.MediaCombo.Name = "MediaCombo"
        Me.MediaCombo.Size = New System.Drawing.Size(72, 21)
        Me.MediaCombo.TabIndex = 7
        '
        'AlarmCombo
        '
        Me.AlarmCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlarmCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.AlarmCombo.Location = New System.Drawing.Point(136, 216)
        Me.AlarmCombo.Name = "AlarmCombo"
        Me.AlarmCombo.Size = New System.Drawing.Size(72, 21)
        Me.AlarmCombo.TabIndex = 6
        '
        'l1
        '
        Me.l1.Location = New System.Drawing.Point(40, 243)
        Me.l1.Name = "l1"
        Me.l1.Size = New System.Drawing.Size(64, 16)
        Me.l1.TabIndex = 22
        Me.l1.Text = "Media eject"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(40, 219)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(64, 14)
        Me.Label17.TabIndex = 21
        Me.Label17.Text = "Alarm ACK"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(240, 251)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 16)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "Other"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(240, 227)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(64, 16)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "E- mail"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(240, 203)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 16)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Load Data"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(240, 179)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 16)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Save Data"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(240, 155)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Math"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(240, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Snapshot"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(240, 107)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Message"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(240, 83)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Batch"
        '
        'StartCombo
        '
        Me.StartCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.StartCombo.Location = New System.Drawing.Point(136, 80)
        Me.StartCombo.Name = "StartCombo"
        Me.StartCombo.Size = New System.Drawing.Size(72, 21)
        Me.StartCombo.TabIndex = 1
        '
        'DispCombo
        '
        Me.DispCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DispCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.DispCombo.Location = New System.Drawing.Point(136, 176)
        Me.DispCombo.Name = "DispCombo"
        Me.DispCombo.Size = New System.Drawing.Size(72, 21)
        Me.DispCombo.TabIndex = 5
        '
        'StopCombo
        '
        Me.StopCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StopCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.StopCombo.Location = New System.Drawing.Point(136, 104)
        Me.StopCombo.Name = "StopCombo"
        Me.StopCombo.Size = New System.Drawing.Size(72, 21)
        Me.StopCombo.TabIndex = 2
        '
        'MenuCombo
        '
        Me.MenuCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MenuCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.MenuCombo.Location = New System.Drawing.Point(136, 128)
        Me.MenuCombo.Name = "MenuCombo"
        Me.MenuCombo.Size = New System.Drawing.Size(72, 21)
        Me.MenuCombo.TabIndex = 3
        '
        'UserCombo
        '
        Me.UserCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserCombo.Items.AddRange(New Object() {"Free", "Lock"})
        Me.UserCombo.Location = New System.Drawing.Point(136, 152)
        Me.UserCombo.Name = "UserCombo"
        Me.UserCombo.Size = New System.Drawing.Size(72, 21)
        Me.UserCombo.TabIndex = 4
        '
        'l2
        '
        Me.l2.Location = New System.Drawing.Point(40, 179)
        Me.l2.Name = "l2"
        Me.l2.Size = New System.Drawing.Size(72, 16)
        Me.l2.TabIndex = 7
        Me.l2.Text = "DISP/ENTER"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(40, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "USER"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(40, 131)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "MENU"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "STOP"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "START"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Key"
        '
        'SignRecordCombo
        '
        Me.SignRecordCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SignRecordCombo.Items.AddRange(New Object() {"Off", "Signature1", "Signature2", "Signature3"})
        Me.SignRecordCombo.Location = New System.Drawing.Point(104, 24)
        Me.SignRecordCombo.Name = "SignRecordCombo"
        Me.SignRecordCombo.Size = New System.Drawing.Size(104, 21)
        Me.SignRecordCombo.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Sign record"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(424, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(328, 336)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 16
        Me.btnSave.Text = "OK"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'LoginModeEditFrm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(512, 366)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txt_Number)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginModeEditFrm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Login Mode"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
