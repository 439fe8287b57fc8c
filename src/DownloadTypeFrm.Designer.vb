Partial Class DownloadTypeFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents radio_UpdateType2 As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_UpdateType1 As System.Windows.Forms.RadioButton
    Friend WithEvents btn_Continue As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents cb_admin As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DownloadTypeFrm))
        Me.radio_UpdateType2 = New System.Windows.Forms.RadioButton
        Me.Radio_UpdateType1 = New System.Windows.Forms.RadioButton
        Me.cb_admin = New System.Windows.Forms.CheckBox
        Me.btn_Continue = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'radio_UpdateType2
        '
        Me.radio_UpdateType2.Location = New System.Drawing.Point(24, 48)
        Me.radio_UpdateType2.Name = "radio_UpdateType2"
        Me.radio_UpdateType2.Size = New System.Drawing.Size(168, 24)
        Me.radio_UpdateType2.TabIndex = 1
        Me.radio_UpdateType2.Text = "Download All Settings"
        '
        'Radio_UpdateType1
        '
        Me.Radio_UpdateType1.Location = New System.Drawing.Point(24, 24)
        Me.Radio_UpdateType1.Name = "Radio_UpdateType1"
        Me.Radio_UpdateType1.Size = New System.Drawing.Size(168, 24)
        Me.Radio_UpdateType1.TabIndex = 2
        Me.Radio_UpdateType1.Text = "Download Pending Changes"
        '
        'cb_admin
        '
        Me.cb_admin.Location = New System.Drawing.Point(24, 96)
        Me.cb_admin.Name = "cb_admin"
        Me.cb_admin.Size = New System.Drawing.Size(200, 24)
        Me.cb_admin.TabIndex = 3
        Me.cb_admin.Text = "Download Admin Number  1"
        '
        'btn_Continue
        '
        Me.btn_Continue.Location = New System.Drawing.Point(152, 144)
        Me.btn_Continue.Name = "btn_Continue"
        Me.btn_Continue.TabIndex = 4
        Me.btn_Continue.Text = "Continue"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(240, 144)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.TabIndex = 5
        Me.btn_Cancel.Text = "Cancel"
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radio_UpdateType2)
        Me.GroupBox1.Controls.Add(Me.Radio_UpdateType1)
        Me.GroupBox1.Controls.Add(Me.cb_admin)
        Me.GroupBox1.Location = New System.Drawing.Point(80, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 128)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Download Settings"
        '
        'DownloadTypeFrm
        '
        Me.AcceptButton = Me.btn_Continue
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(320, 174)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Continue)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadTypeFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
