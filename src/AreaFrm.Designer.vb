Partial Public Class AreaFrm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AreaName_Text As System.Windows.Forms.TextBox
    Friend WithEvents AreaAdd_Cmd As System.Windows.Forms.Button
    Friend WithEvents AreaClose_Cmd As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AreaFrm))
        Me.AreaName_Text = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AreaAdd_Cmd = New System.Windows.Forms.Button
        Me.AreaClose_Cmd = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AreaName_Text
        '
        Me.AreaName_Text.Location = New System.Drawing.Point(64, 32)
        Me.AreaName_Text.Name = "AreaName_Text"
        Me.AreaName_Text.Size = New System.Drawing.Size(160, 20)
        Me.AreaName_Text.TabIndex = 0
        Me.AreaName_Text.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 23)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'AreaAdd_Cmd
        '
        Me.AreaAdd_Cmd.Location = New System.Drawing.Point(168, 88)
        Me.AreaAdd_Cmd.Name = "AreaAdd_Cmd"
        Me.AreaAdd_Cmd.Size = New System.Drawing.Size(71, 23)
        Me.AreaAdd_Cmd.TabIndex = 4
        Me.AreaAdd_Cmd.Text = "Add"
        '
        'AreaClose_Cmd
        '
        Me.AreaClose_Cmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.AreaClose_Cmd.Location = New System.Drawing.Point(248, 88)
        Me.AreaClose_Cmd.Name = "AreaClose_Cmd"
        Me.AreaClose_Cmd.Size = New System.Drawing.Size(71, 23)
        Me.AreaClose_Cmd.TabIndex = 5
        Me.AreaClose_Cmd.Text = "Cancel"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(72, 64)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.AreaName_Text)
        Me.GroupBox1.Location = New System.Drawing.Point(80, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 72)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Area settings"
        '
        'AreaFrm
        '
        Me.AcceptButton = Me.AreaAdd_Cmd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.AreaClose_Cmd
        Me.ClientSize = New System.Drawing.Size(330, 120)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.AreaClose_Cmd)
        Me.Controls.Add(Me.AreaAdd_Cmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AreaFrm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
