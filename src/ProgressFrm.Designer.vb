Partial Class ProgressFrm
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

    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Status_Label As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DevCount_Label As System.Windows.Forms.Label
    Friend WithEvents TotalDevCount_Label As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Wait_Timer As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.Status_Label = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DevCount_Label = New System.Windows.Forms.Label
        Me.TotalDevCount_Label = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Wait_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.ProgressBar.Location = New System.Drawing.Point(16, 64)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(312, 16)
        Me.ProgressBar.TabIndex = 9
        '
        'Status_Label
        '
        Me.Status_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Status_Label.Location = New System.Drawing.Point(136, 16)
        Me.Status_Label.Name = "Status_Label"
        Me.Status_Label.Size = New System.Drawing.Size(192, 24)
        Me.Status_Label.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Progress"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Device"
        '
        'DevCount_Label
        '
        Me.DevCount_Label.Location = New System.Drawing.Point(56, 16)
        Me.DevCount_Label.Name = "DevCount_Label"
        Me.DevCount_Label.Size = New System.Drawing.Size(24, 16)
        Me.DevCount_Label.TabIndex = 15
        Me.DevCount_Label.Text = "1"
        Me.DevCount_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TotalDevCount_Label
        '
        Me.TotalDevCount_Label.Location = New System.Drawing.Point(91, 16)
        Me.TotalDevCount_Label.Name = "TotalDevCount_Label"
        Me.TotalDevCount_Label.Size = New System.Drawing.Size(24, 16)
        Me.TotalDevCount_Label.TabIndex = 16
        Me.TotalDevCount_Label.Text = "1"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(80, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(8, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "/"
        '
        'ProgressFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(338, 90)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TotalDevCount_Label)
        Me.Controls.Add(Me.DevCount_Label)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Status_Label)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub

End Class
