Partial Class AboutFrm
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
    Friend WithEvents LanrevoLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents PhoneLabel As System.Windows.Forms.Label
    Friend WithEvents DORREZOLabel As System.Windows.Forms.Label
    Friend WithEvents CloseCmd As System.Windows.Forms.Button
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutFrm))
        Me.LanrevoLink = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddressLabel = New System.Windows.Forms.Label()
        Me.PhoneLabel = New System.Windows.Forms.Label()
        Me.DORREZOLabel = New System.Windows.Forms.Label()
        Me.CloseCmd = New System.Windows.Forms.Button()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LanrevoLink
        '
        Me.LanrevoLink.BackColor = System.Drawing.Color.White
        Me.LanrevoLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LanrevoLink.Location = New System.Drawing.Point(192, 192)
        Me.LanrevoLink.Name = "LanrevoLink"
        Me.LanrevoLink.Size = New System.Drawing.Size(128, 16)
        Me.LanrevoLink.TabIndex = 0
        Me.LanrevoLink.TabStop = True
        Me.LanrevoLink.Text = "www.vendor.example"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(192, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Welbetor Corporation of America"
        '
        'AddressLabel
        '
        Me.AddressLabel.BackColor = System.Drawing.Color.White
        Me.AddressLabel.Location = New System.Drawing.Point(192, 112)
        Me.AddressLabel.Name = "AddressLabel"
        Me.AddressLabel.Size = New System.Drawing.Size(192, 40)
        Me.AddressLabel.TabIndex = 2
        Me.AddressLabel.Text = "AddressLabel"
        '
        'PhoneLabel
        '
        Me.PhoneLabel.BackColor = System.Drawing.Color.White
        Me.PhoneLabel.Location = New System.Drawing.Point(192, 160)
        Me.PhoneLabel.Name = "PhoneLabel"
        Me.PhoneLabel.Size = New System.Drawing.Size(192, 32)
        Me.PhoneLabel.TabIndex = 3
        Me.PhoneLabel.Text = "PhoneLabel"
        '
        'DORREZOLabel
        '
        Me.DORREZOLabel.BackColor = System.Drawing.Color.Silver
        Me.DORREZOLabel.Location = New System.Drawing.Point(192, 388)
        Me.DORREZOLabel.Name = "DORREZOLabel"
        Me.DORREZOLabel.Size = New System.Drawing.Size(200, 16)
        Me.DORREZOLabel.TabIndex = 4
        Me.DORREZOLabel.Text = "Developed By: DORREZO Software, Inc."
        '
        'CloseCmd
        '
        Me.CloseCmd.Location = New System.Drawing.Point(304, 352)
        Me.CloseCmd.Name = "CloseCmd"
        Me.CloseCmd.Size = New System.Drawing.Size(88, 23)
        Me.CloseCmd.TabIndex = 5
        Me.CloseCmd.Text = "Close"
        '
        'VersionLabel
        '
        Me.VersionLabel.BackColor = System.Drawing.Color.Silver
        Me.VersionLabel.Location = New System.Drawing.Point(24, 152)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(160, 16)
        Me.VersionLabel.TabIndex = 6
        Me.VersionLabel.Text = "VersionLabel"
        '
        'AboutFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(400, 422)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.CloseCmd)
        Me.Controls.Add(Me.DORREZOLabel)
        Me.Controls.Add(Me.PhoneLabel)
        Me.Controls.Add(Me.AddressLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LanrevoLink)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutFrm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About "
        Me.ResumeLayout(False)

    End Sub

End Class
