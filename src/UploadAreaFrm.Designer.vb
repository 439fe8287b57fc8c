Partial Class UploadAreaFrm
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

    Friend WithEvents Cancel_Cmd As System.Windows.Forms.Button
    Friend WithEvents AreaDevice_List As System.Windows.Forms.ListView
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Device_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Continue_Cmd As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UploadAreaFrm))
        Me.Continue_Cmd = New System.Windows.Forms.Button
        Me.Cancel_Cmd = New System.Windows.Forms.Button
        Me.Device_Col = New System.Windows.Forms.ColumnHeader
        Me.AreaDevice_List = New System.Windows.Forms.ListView
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'Continue_Cmd
        '
        Me.Continue_Cmd.Location = New System.Drawing.Point(248, 16)
        Me.Continue_Cmd.Name = "Continue_Cmd"
        Me.Continue_Cmd.TabIndex = 1
        Me.Continue_Cmd.Text = "Continue"
        '
        'Cancel_Cmd
        '
        Me.Cancel_Cmd.Location = New System.Drawing.Point(248, 48)
        Me.Cancel_Cmd.Name = "Cancel_Cmd"
        Me.Cancel_Cmd.TabIndex = 2
        Me.Cancel_Cmd.Text = "Cancel"
        '
        'Device_Col
        '
        Me.Device_Col.Text = "Area's Devices"
        Me.Device_Col.Width = 134
        '
        'AreaDevice_List
        '
        Me.AreaDevice_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Device_Col})
        Me.AreaDevice_List.FullRowSelect = True
        Me.AreaDevice_List.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.AreaDevice_List.HideSelection = False
        Me.AreaDevice_List.Location = New System.Drawing.Point(80, 16)
        Me.AreaDevice_List.MultiSelect = False
        Me.AreaDevice_List.Name = "AreaDevice_List"
        Me.AreaDevice_List.Size = New System.Drawing.Size(160, 144)
        Me.AreaDevice_List.TabIndex = 3
        Me.AreaDevice_List.View = System.Windows.Forms.View.Details
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox2.TabIndex = 8
        Me.PictureBox2.TabStop = False
        '
        'UploadAreaFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(330, 168)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.AreaDevice_List)
        Me.Controls.Add(Me.Cancel_Cmd)
        Me.Controls.Add(Me.Continue_Cmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UploadAreaFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Upload Device to Area"
        Me.ResumeLayout(False)

    End Sub

End Class
