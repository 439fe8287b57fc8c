Partial Public Class MainFrm
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainFrm))
    Me.Text_Panel = New System.Windows.Forms.Panel
    Me.Clear_Btn = New System.Windows.Forms.Button
    Me.Msg_List = New System.Windows.Forms.ListView
    Me.DateTime_Col = New System.Windows.Forms.ColumnHeader
    Me.Device_Col = New System.Windows.Forms.ColumnHeader
    Me.Area_Col = New System.Windows.Forms.ColumnHeader
    Me.EventUser_Col = New System.Windows.Forms.ColumnHeader
    Me.Event_Col = New System.Windows.Forms.ColumnHeader
    Me.PictureBox1 = New System.Windows.Forms.PictureBox
    Me.Splitter1 = New System.Windows.Forms.Splitter
    Me.Tree_Panel = New System.Windows.Forms.Panel
    Me.Main_Tree = New System.Windows.Forms.TreeView
    Me.Node_Menu = New System.Windows.Forms.ContextMenu
    Me.EditDev_Cxt = New System.Windows.Forms.MenuItem
    Me.RemDev_Cxt = New System.Windows.Forms.MenuItem
    Me.AddDev_Cxt = New System.Windows.Forms.MenuItem
    Me.EditArea_Cxt = New System.Windows.Forms.MenuItem
    Me.RemArea_Cxt = New System.Windows.Forms.MenuItem
    Me.AddUser_Cxt = New System.Windows.Forms.MenuItem
    Me.EditUser_Cxt = New System.Windows.Forms.MenuItem
    Me.RemUser_Cxt = New System.Windows.Forms.MenuItem
    Me.Node_Images = New System.Windows.Forms.ImageList(Me.components)
    Me.Splitter2 = New System.Windows.Forms.Splitter
    Me.Tab_Panel = New System.Windows.Forms.Panel
    Me.Back_Panel = New System.Windows.Forms.Panel
    Me.SaveTime_Label = New System.Windows.Forms.Label
    Me.Save_Label = New System.Windows.Forms.Label
    Me.DownloadTime_Label = New System.Windows.Forms.Label
    Me.Download_Label = New System.Windows.Forms.Label
    Me.Time_Status = New System.Windows.Forms.StatusBar
    Me.Main_Tab = New System.Windows.Forms.TabControl
    Me.Batch_Tab = New System.Windows.Forms.TabPage
    Me.Panel4 = New System.Windows.Forms.Panel
    Me.txt_Pending = New System.Windows.Forms.Label
    Me.Login_Group = New System.Windows.Forms.GroupBox
    Me.cb_DisplayChange = New System.Windows.Forms.ComboBox
    Me.cb_AutoLogout = New System.Windows.Forms.ComboBox
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.cb_UseUserID = New System.Windows.Forms.ComboBox
    Me.Sign_Group = New System.Windows.Forms.GroupBox
    Me.cb_SignRecordUser = New System.Windows.Forms.ComboBox
    Me.cb_BatchStop = New System.Windows.Forms.ComboBox
    Me.cb_signRecord = New System.Windows.Forms.ComboBox
    Me.lb_SignRecordUser = New System.Windows.Forms.Label
    Me.lb_BatchStop = New System.Windows.Forms.Label
    Me.Label6 = New System.Windows.Forms.Label
    Me.Admin_Tab = New System.Windows.Forms.TabPage
    Me.Admin_List = New System.Windows.Forms.ListView
    Me.AdminNumber_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminLoginMethod_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminUsername_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminUserID_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminPwd_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminResetPwd_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminPwdExp_Col = New System.Windows.Forms.ColumnHeader
    Me.AdminUpdate_Col = New System.Windows.Forms.ColumnHeader
    Me.User_Tab = New System.Windows.Forms.TabPage
    Me.User_List = New System.Windows.Forms.ListView
    Me.UserNum_Col = New System.Windows.Forms.ColumnHeader
    Me.UserLogin_Col = New System.Windows.Forms.ColumnHeader
    Me.UserUserName_Col = New System.Windows.Forms.ColumnHeader
    Me.UserUserID_Col = New System.Windows.Forms.ColumnHeader
    Me.UserPwdReset_Col = New System.Windows.Forms.ColumnHeader
    Me.UserPwdExpire_Col = New System.Windows.Forms.ColumnHeader
    Me.UserLoginMode_col = New System.Windows.Forms.ColumnHeader
    Me.Calibrate_Col = New System.Windows.Forms.ColumnHeader
    Me.Update_Col = New System.Windows.Forms.ColumnHeader
    Me.Login_Tab = New System.Windows.Forms.TabPage
    Me.Login_List = New System.Windows.Forms.ListView
    Me.LoginNum_Col = New System.Windows.Forms.ColumnHeader
    Me.SignRec_Col = New System.Windows.Forms.ColumnHeader
    Me.Start_Col = New System.Windows.Forms.ColumnHeader
    Me.Stop_Col = New System.Windows.Forms.ColumnHeader
    Me.Menu_Col = New System.Windows.Forms.ColumnHeader
    Me.User_Col = New System.Windows.Forms.ColumnHeader
    Me.DISP_Col = New System.Windows.Forms.ColumnHeader
    Me.Alarm_Col = New System.Windows.Forms.ColumnHeader
    Me.Media_Col = New System.Windows.Forms.ColumnHeader
    Me.Batch_Col = New System.Windows.Forms.ColumnHeader
    Me.Message_Col = New System.Windows.Forms.ColumnHeader
    Me.Snapshot_Col = New System.Windows.Forms.ColumnHeader
    Me.Math_Col = New System.Windows.Forms.ColumnHeader
    Me.Save_Col = New System.Windows.Forms.ColumnHeader
    Me.Load_Col = New System.Windows.Forms.ColumnHeader
    Me.Email_Col = New System.Windows.Forms.ColumnHeader
    Me.Other_Col = New System.Windows.Forms.ColumnHeader
    Me.UPdate_col2 = New System.Windows.Forms.ColumnHeader
    Me.AppUser_List = New System.Windows.Forms.ListView
    Me.UserName_Col = New System.Windows.Forms.ColumnHeader
    Me.UserMode_Panel = New System.Windows.Forms.Panel
    Me.Password_Btn = New System.Windows.Forms.Button
    Me.Login_Btn = New System.Windows.Forms.Button
    Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
    Me.Main_Menu = New System.Windows.Forms.MainMenu
    Me.System_Menu = New System.Windows.Forms.MenuItem
    Me.AddArea_Main = New System.Windows.Forms.MenuItem
    Me.AddDev_Main = New System.Windows.Forms.MenuItem
    Me.AddDevArea_Main = New System.Windows.Forms.MenuItem
    Me.SystemMenuSeparator1 = New System.Windows.Forms.MenuItem
    Me.Login_Main = New System.Windows.Forms.MenuItem
    Me.Logout_Main = New System.Windows.Forms.MenuItem
    Me.EventViewer_Main = New System.Windows.Forms.MenuItem
    Me.SystemMenuSeparator2 = New System.Windows.Forms.MenuItem
    Me.Exit_Main = New System.Windows.Forms.MenuItem
    Me.Edit_Menu = New System.Windows.Forms.MenuItem
    Me.Prop_Main = New System.Windows.Forms.MenuItem
    Me.Rem_Main = New System.Windows.Forms.MenuItem
    Me.EditMenuSeparator1 = New System.Windows.Forms.MenuItem
    Me.Save_Main = New System.Windows.Forms.MenuItem
    Me.EditMenuSeparator2 = New System.Windows.Forms.MenuItem
    Me.Upload_Main = New System.Windows.Forms.MenuItem
    Me.Download_Main = New System.Windows.Forms.MenuItem
    Me.Password_Main = New System.Windows.Forms.MenuItem
    Me.Acknowledge_Main = New System.Windows.Forms.MenuItem
    Me.Help_Menu = New System.Windows.Forms.MenuItem
    Me.Help_Main = New System.Windows.Forms.MenuItem
    Me.About_Main = New System.Windows.Forms.MenuItem
    Me.Device_ToolTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.Text_Panel.SuspendLayout()
    Me.Tree_Panel.SuspendLayout()
    Me.Tab_Panel.SuspendLayout()
    Me.Back_Panel.SuspendLayout()
    Me.Main_Tab.SuspendLayout()
    Me.Batch_Tab.SuspendLayout()
    Me.Panel4.SuspendLayout()
    Me.Login_Group.SuspendLayout()
    Me.Sign_Group.SuspendLayout()
    Me.Admin_Tab.SuspendLayout()
    Me.User_Tab.SuspendLayout()
    Me.Login_Tab.SuspendLayout()
    Me.UserMode_Panel.SuspendLayout()
    Me.SuspendLayout()
    '
    'Text_Panel
    '
    Me.Text_Panel.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(64, Byte))
    Me.Text_Panel.Controls.Add(Me.Clear_Btn)
    Me.Text_Panel.Controls.Add(Me.Msg_List)
    Me.Text_Panel.Controls.Add(Me.PictureBox1)
    Me.Text_Panel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Text_Panel.DockPadding.Bottom = 4
    Me.Text_Panel.DockPadding.Left = 4
    Me.Text_Panel.DockPadding.Right = 4
    Me.Text_Panel.DockPadding.Top = 4
    Me.Text_Panel.Location = New System.Drawing.Point(0, 409)
    Me.Text_Panel.Name = "Text_Panel"
    Me.Text_Panel.Size = New System.Drawing.Size(776, 144)
    Me.Text_Panel.TabIndex = 1
    '
    'Clear_Btn
    '
    Me.Clear_Btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Clear_Btn.BackColor = System.Drawing.SystemColors.Control
    Me.Clear_Btn.Location = New System.Drawing.Point(704, 117)
    Me.Clear_Btn.Name = "Clear_Btn"
    Me.Clear_Btn.Size = New System.Drawing.Size(60, 23)
    Me.Clear_Btn.TabIndex = 7
    Me.Clear_Btn.Text = "Clear"
    '
    'Msg_List
    '
    Me.Msg_List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Msg_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DateTime_Col, Me.Device_Col, Me.Area_Col, Me.EventUser_Col, Me.Event_Col})
    Me.Msg_List.FullRowSelect = True
    Me.Msg_List.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.Msg_List.Location = New System.Drawing.Point(4, 4)
    Me.Msg_List.Name = "Msg_List"
    Me.Msg_List.Size = New System.Drawing.Size(684, 136)
    Me.Msg_List.TabIndex = 9
    Me.Msg_List.View = System.Windows.Forms.View.Details
    '
    'DateTime_Col
    '
    Me.DateTime_Col.Text = "Date/Time"
    Me.DateTime_Col.Width = 135
    '
    'Device_Col
    '
    Me.Device_Col.Text = "Device"
    Me.Device_Col.Width = 108
    '
    'Area_Col
    '
    Me.Area_Col.Text = "Area"
    Me.Area_Col.Width = 99
    '
    'EventUser_Col
    '
    Me.EventUser_Col.Text = "System User"
    Me.EventUser_Col.Width = 81
    '
    'Event_Col
    '
    Me.Event_Col.Text = "Event"
    Me.Event_Col.Width = 238
    '
    'PictureBox1
    '
    Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(696, 8)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(80, 72)
    Me.PictureBox1.TabIndex = 10
    Me.PictureBox1.TabStop = False
    '
    'Splitter1
    '
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Splitter1.Location = New System.Drawing.Point(0, 401)
    Me.Splitter1.MinExtra = 360
    Me.Splitter1.MinSize = MaxEvents_Const
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(776, 8)
    Me.Splitter1.TabIndex = 2
    Me.Splitter1.TabStop = False
    '
    'Tree_Panel
    '
    Me.Tree_Panel.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(64, Byte))
    Me.Tree_Panel.Controls.Add(Me.Main_Tree)
    Me.Tree_Panel.Dock = System.Windows.Forms.DockStyle.Left
    Me.Tree_Panel.DockPadding.All = 4
    Me.Tree_Panel.Location = New System.Drawing.Point(0, 0)
    Me.Tree_Panel.Name = "Tree_Panel"
    Me.Tree_Panel.Size = New System.Drawing.Size(200, 401)
    Me.Tree_Panel.TabIndex = 3
    '
    'Main_Tree
    '
    Me.Main_Tree.ContextMenu = Me.Node_Menu
    Me.Main_Tree.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Main_Tree.HideSelection = False
    Me.Main_Tree.ImageList = Me.Node_Images
    Me.Main_Tree.Location = New System.Drawing.Point(4, 4)
    Me.Main_Tree.Name = "Main_Tree"
    Me.Main_Tree.Size = New System.Drawing.Size(192, 393)
    Me.Main_Tree.TabIndex = 1
    '
    'Node_Menu
    '
    Me.Node_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.EditDev_Cxt, Me.RemDev_Cxt, Me.AddDev_Cxt, Me.EditArea_Cxt, Me.RemArea_Cxt, Me.AddUser_Cxt, Me.EditUser_Cxt, Me.RemUser_Cxt})
    '
    'EditDev_Cxt
    '
    Me.EditDev_Cxt.Index = 0
    Me.EditDev_Cxt.Text = "View Device ..."
    Me.EditDev_Cxt.Visible = False
    '
    'RemDev_Cxt
    '
    Me.RemDev_Cxt.Index = 1
    Me.RemDev_Cxt.Text = "Remove Device"
    Me.RemDev_Cxt.Visible = False
    '
    'AddDev_Cxt
    '
    Me.AddDev_Cxt.Index = 2
    Me.AddDev_Cxt.Text = "New Device ..."
    Me.AddDev_Cxt.Visible = False
    '
    'EditArea_Cxt
    '
    Me.EditArea_Cxt.Index = 3
    Me.EditArea_Cxt.Text = "View Area ..."
    Me.EditArea_Cxt.Visible = False
    '
    'RemArea_Cxt
    '
    Me.RemArea_Cxt.Index = 4
    Me.RemArea_Cxt.Text = "Remove Area"
    Me.RemArea_Cxt.Visible = False
    '
    'AddUser_Cxt
    '
    Me.AddUser_Cxt.Index = 5
    Me.AddUser_Cxt.Text = "New User ..."
    Me.AddUser_Cxt.Visible = False
    '
    'EditUser_Cxt
    '
    Me.EditUser_Cxt.Index = 6
    Me.EditUser_Cxt.Text = "View User ..."
    Me.EditUser_Cxt.Visible = False
    '
    'RemUser_Cxt
    '
    Me.RemUser_Cxt.Index = 7
    Me.RemUser_Cxt.Text = "Remove User"
    Me.RemUser_Cxt.Visible = False
    '
    'Node_Images
    '
    Me.Node_Images.ImageSize = New System.Drawing.Size(16, 16)
    Me.Node_Images.ImageStream = CType(resources.GetObject("Node_Images.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.Node_Images.TransparentColor = System.Drawing.Color.Transparent
    '
    'Splitter2
    '
    Me.Splitter2.Location = New System.Drawing.Point(200, 0)
    Me.Splitter2.MinExtra = 475
    Me.Splitter2.MinSize = MaxEvents_Const
    Me.Splitter2.Name = "Splitter2"
    Me.Splitter2.Size = New System.Drawing.Size(8, 401)
    Me.Splitter2.TabIndex = 4
    Me.Splitter2.TabStop = False
    '
    'Tab_Panel
    '
    Me.Tab_Panel.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(64, Byte))
    Me.Tab_Panel.Controls.Add(Me.Back_Panel)
    Me.Tab_Panel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Tab_Panel.Location = New System.Drawing.Point(208, 0)
    Me.Tab_Panel.Name = "Tab_Panel"
    Me.Tab_Panel.Size = New System.Drawing.Size(568, 401)
    Me.Tab_Panel.TabIndex = 5
    '
    'Back_Panel
    '
    Me.Back_Panel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Back_Panel.BackColor = System.Drawing.SystemColors.Control
    Me.Back_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Back_Panel.Controls.Add(Me.SaveTime_Label)
    Me.Back_Panel.Controls.Add(Me.Save_Label)
    Me.Back_Panel.Controls.Add(Me.DownloadTime_Label)
    Me.Back_Panel.Controls.Add(Me.Download_Label)
    Me.Back_Panel.Controls.Add(Me.Time_Status)
    Me.Back_Panel.Controls.Add(Me.Main_Tab)
    Me.Back_Panel.Controls.Add(Me.AppUser_List)
    Me.Back_Panel.Controls.Add(Me.UserMode_Panel)
    Me.Back_Panel.Location = New System.Drawing.Point(4, 4)
    Me.Back_Panel.Name = "Back_Panel"
    Me.Back_Panel.Size = New System.Drawing.Size(560, 393)
    Me.Back_Panel.TabIndex = 5
    '
    'SaveTime_Label
    '
    Me.SaveTime_Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.SaveTime_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SaveTime_Label.Location = New System.Drawing.Point(80, 371)
    Me.SaveTime_Label.Name = "SaveTime_Label"
    Me.SaveTime_Label.Size = New System.Drawing.Size(134, 16)
    Me.SaveTime_Label.TabIndex = 9
    Me.SaveTime_Label.Text = "<time>"
    '
    'Save_Label
    '
    Me.Save_Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Save_Label.Location = New System.Drawing.Point(16, 371)
    Me.Save_Label.Name = "Save_Label"
    Me.Save_Label.Size = New System.Drawing.Size(64, 16)
    Me.Save_Label.TabIndex = 8
    Me.Save_Label.Text = "Last Save:"
    '
    'DownloadTime_Label
    '
    Me.DownloadTime_Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.DownloadTime_Label.BackColor = System.Drawing.SystemColors.Control
    Me.DownloadTime_Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.DownloadTime_Label.Location = New System.Drawing.Point(320, 371)
    Me.DownloadTime_Label.Name = "DownloadTime_Label"
    Me.DownloadTime_Label.Size = New System.Drawing.Size(134, 16)
    Me.DownloadTime_Label.TabIndex = 7
    Me.DownloadTime_Label.Text = "<time>"
    '
    'Download_Label
    '
    Me.Download_Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Download_Label.BackColor = System.Drawing.SystemColors.Control
    Me.Download_Label.Location = New System.Drawing.Point(232, 371)
    Me.Download_Label.Name = "Download_Label"
    Me.Download_Label.Size = New System.Drawing.Size(88, 16)
    Me.Download_Label.TabIndex = 6
    Me.Download_Label.Text = "Last Download:"
    '
    'Time_Status
    '
    Me.Time_Status.Location = New System.Drawing.Point(0, 367)
    Me.Time_Status.Name = "Time_Status"
    Me.Time_Status.Size = New System.Drawing.Size(556, 22)
    Me.Time_Status.SizingGrip = False
    Me.Time_Status.TabIndex = 5
    '
    'Main_Tab
    '
    Me.Main_Tab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Main_Tab.Controls.Add(Me.Batch_Tab)
    Me.Main_Tab.Controls.Add(Me.Admin_Tab)
    Me.Main_Tab.Controls.Add(Me.User_Tab)
    Me.Main_Tab.Controls.Add(Me.Login_Tab)
    Me.Main_Tab.Location = New System.Drawing.Point(0, 0)
    Me.Main_Tab.Name = "Main_Tab"
    Me.Main_Tab.SelectedIndex = 0
    Me.Main_Tab.Size = New System.Drawing.Size(560, 371)
    Me.Main_Tab.TabIndex = 3
    '
    'Batch_Tab
    '
    Me.Batch_Tab.Controls.Add(Me.Panel4)
    Me.Batch_Tab.Location = New System.Drawing.Point(4, 22)
    Me.Batch_Tab.Name = "Batch_Tab"
    Me.Batch_Tab.Size = New System.Drawing.Size(552, 345)
    Me.Batch_Tab.TabIndex = 0
    Me.Batch_Tab.Text = "Batch system settings"
    '
    'Panel4
    '
    Me.Panel4.AutoScroll = True
    Me.Panel4.Controls.Add(Me.txt_Pending)
    Me.Panel4.Controls.Add(Me.Login_Group)
    Me.Panel4.Controls.Add(Me.Sign_Group)
    Me.Panel4.Location = New System.Drawing.Point(8, 8)
    Me.Panel4.Name = "Panel4"
    Me.Panel4.Size = New System.Drawing.Size(432, 304)
    Me.Panel4.TabIndex = 1
    '
    'txt_Pending
    '
    Me.txt_Pending.ForeColor = System.Drawing.Color.Red
    Me.txt_Pending.Location = New System.Drawing.Point(344, 24)
    Me.txt_Pending.Name = "txt_Pending"
    Me.txt_Pending.Size = New System.Drawing.Size(48, 23)
    Me.txt_Pending.TabIndex = 3
    Me.txt_Pending.Text = DownloadPendingText_Const
    '
    'Login_Group
    '
    Me.Login_Group.Controls.Add(Me.cb_DisplayChange)
    Me.Login_Group.Controls.Add(Me.cb_AutoLogout)
    Me.Login_Group.Controls.Add(Me.Label3)
    Me.Login_Group.Controls.Add(Me.Label2)
    Me.Login_Group.Controls.Add(Me.Label1)
    Me.Login_Group.Controls.Add(Me.cb_UseUserID)
    Me.Login_Group.Location = New System.Drawing.Point(16, 16)
    Me.Login_Group.Name = "Login_Group"
    Me.Login_Group.Size = New System.Drawing.Size(296, 120)
    Me.Login_Group.TabIndex = 2
    Me.Login_Group.TabStop = False
    Me.Login_Group.Text = "Login settings"
    '
    'cb_DisplayChange
    '
    Me.cb_DisplayChange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cb_DisplayChange.Items.AddRange(New Object() {"On", "Off"})
    Me.cb_DisplayChange.Location = New System.Drawing.Point(176, 78)
    Me.cb_DisplayChange.Name = "cb_DisplayChange"
    Me.cb_DisplayChange.Size = New System.Drawing.Size(64, 21)
    Me.cb_DisplayChange.TabIndex = 3
    '
    'cb_AutoLogout
    '
    Me.cb_AutoLogout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cb_AutoLogout.Items.AddRange(New Object() {"Off", "1min", "2min", "5min", "10min"})
    Me.cb_AutoLogout.Location = New System.Drawing.Point(176, 53)
    Me.cb_AutoLogout.Name = "cb_AutoLogout"
    Me.cb_AutoLogout.Size = New System.Drawing.Size(64, 21)
    Me.cb_AutoLogout.TabIndex = 2
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(16, 80)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(152, 23)
    Me.Label3.TabIndex = 3
    Me.Label3.Text = "Display change without Login"
    '
    'Label2
    '
    Me.Label2.Location = New System.Drawing.Point(16, 56)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(152, 23)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Auto Logout"
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(16, 32)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(152, 23)
    Me.Label1.TabIndex = 1
    Me.Label1.Text = "User ID Use/Not"
    '
    'cb_UseUserID
    '
    Me.cb_UseUserID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cb_UseUserID.Items.AddRange(New Object() {"Use", "Not"})
    Me.cb_UseUserID.Location = New System.Drawing.Point(176, 28)
    Me.cb_UseUserID.Name = "cb_UseUserID"
    Me.cb_UseUserID.Size = New System.Drawing.Size(64, 21)
    Me.cb_UseUserID.TabIndex = 1
    '
    'Sign_Group
    '
    Me.Sign_Group.Controls.Add(Me.cb_SignRecordUser)
    Me.Sign_Group.Controls.Add(Me.cb_BatchStop)
    Me.Sign_Group.Controls.Add(Me.cb_signRecord)
    Me.Sign_Group.Controls.Add(Me.lb_SignRecordUser)
    Me.Sign_Group.Controls.Add(Me.lb_BatchStop)
    Me.Sign_Group.Controls.Add(Me.Label6)
    Me.Sign_Group.Location = New System.Drawing.Point(16, 168)
    Me.Sign_Group.Name = "Sign_Group"
    Me.Sign_Group.Size = New System.Drawing.Size(296, 120)
    Me.Sign_Group.TabIndex = 1
    Me.Sign_Group.TabStop = False
    Me.Sign_Group.Text = "Sign record settings"
    '
    'cb_SignRecordUser
    '
    Me.cb_SignRecordUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cb_SignRecordUser.ItemHeight = 13
    Me.cb_SignRecordUser.Items.AddRange(New Object() {"Use", "Not"})
    Me.cb_SignRecordUser.Location = New System.Drawing.Point(176, 78)
    Me.cb_SignRecordUser.Name = "cb_SignRecordUser"
    Me.cb_SignRecordUser.Size = New System.Drawing.Size(64, 21)
    Me.cb_SignRecordUser.TabIndex = 6
    '
    'cb_BatchStop
    '
    Me.cb_BatchStop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cb_BatchStop.Items.AddRange(New Object() {"On", "Off"})
    Me.cb_BatchStop.Location = New System.Drawing.Point(176, 53)
    Me.cb_BatchStop.Name = "cb_BatchStop"
    Me.cb_BatchStop.Size = New System.Drawing.Size(64, 21)
    Me.cb_BatchStop.TabIndex = 5
    '
    'cb_signRecord
    '
    Me.cb_signRecord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cb_signRecord.Items.AddRange(New Object() {"Use", "Not"})
    Me.cb_signRecord.Location = New System.Drawing.Point(176, 28)
    Me.cb_signRecord.Name = "cb_signRecord"
    Me.cb_signRecord.Size = New System.Drawing.Size(64, 21)
    Me.cb_signRecord.TabIndex = 4
    '
    'lb_SignRecordUser
    '
    Me.lb_SignRecordUser.Location = New System.Drawing.Point(8, 80)
    Me.lb_SignRecordUser.Name = "lb_SignRecordUser"
    Me.lb_SignRecordUser.Size = New System.Drawing.Size(152, 23)
    Me.lb_SignRecordUser.TabIndex = 10
    Me.lb_SignRecordUser.Text = "Sign record User ID"
    '
    'lb_BatchStop
    '
    Me.lb_BatchStop.Location = New System.Drawing.Point(8, 56)
    Me.lb_BatchStop.Name = "lb_BatchStop"
    Me.lb_BatchStop.Size = New System.Drawing.Size(152, 23)
    Me.lb_BatchStop.TabIndex = 9
    Me.lb_BatchStop.Text = "Batch stop sign record"
    '
    'Label6
    '
    Me.Label6.Location = New System.Drawing.Point(8, 32)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(152, 23)
    Me.Label6.TabIndex = 8
    Me.Label6.Text = "Sign record Use/Not"
    '
    'Admin_Tab
    '
    Me.Admin_Tab.Controls.Add(Me.Admin_List)
    Me.Admin_Tab.Location = New System.Drawing.Point(4, 22)
    Me.Admin_Tab.Name = "Admin_Tab"
    Me.Admin_Tab.Size = New System.Drawing.Size(552, 345)
    Me.Admin_Tab.TabIndex = 2
    Me.Admin_Tab.Text = "Admin settings"
    Me.Admin_Tab.Visible = False
    '
    'Admin_List
    '
    Me.Admin_List.BackColor = System.Drawing.SystemColors.Window
    Me.Admin_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.AdminNumber_Col, Me.AdminLoginMethod_Col, Me.AdminUsername_Col, Me.AdminUserID_Col, Me.AdminPwd_Col, Me.AdminResetPwd_Col, Me.AdminPwdExp_Col, Me.AdminUpdate_Col})
    Me.Admin_List.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Admin_List.FullRowSelect = True
    Me.Admin_List.GridLines = True
    Me.Admin_List.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.Admin_List.Location = New System.Drawing.Point(0, 0)
    Me.Admin_List.MultiSelect = False
    Me.Admin_List.Name = "Admin_List"
    Me.Admin_List.Size = New System.Drawing.Size(552, 345)
    Me.Admin_List.TabIndex = 4
    Me.Admin_List.View = System.Windows.Forms.View.Details
    '
    'AdminNumber_Col
    '
    Me.AdminNumber_Col.Text = "Number"
    Me.AdminNumber_Col.Width = 57
    '
    'AdminLoginMethod_Col
    '
    Me.AdminLoginMethod_Col.Text = "Login method"
    Me.AdminLoginMethod_Col.Width = NumUsers_Const
    '
    'AdminUsername_Col
    '
    Me.AdminUsername_Col.Text = "User name"
    Me.AdminUsername_Col.Width = 166
    '
    'AdminUserID_Col
    '
    Me.AdminUserID_Col.Text = "User ID"
    Me.AdminUserID_Col.Width = 78
    '
    'AdminPwd_Col
    '
    Me.AdminPwd_Col.Text = "Pwd"
    Me.AdminPwd_Col.Width = 0
    '
    'AdminResetPwd_Col
    '
    Me.AdminResetPwd_Col.Text = "Password reset"
    Me.AdminResetPwd_Col.Width = 0
    '
    'AdminPwdExp_Col
    '
    Me.AdminPwdExp_Col.Text = "Password expire"
    Me.AdminPwdExp_Col.Width = 95
    '
    'AdminUpdate_Col
    '
    Me.AdminUpdate_Col.Text = "Update"
    '
    'User_Tab
    '
    Me.User_Tab.Controls.Add(Me.User_List)
    Me.User_Tab.Location = New System.Drawing.Point(4, 22)
    Me.User_Tab.Name = "User_Tab"
    Me.User_Tab.Size = New System.Drawing.Size(552, 345)
    Me.User_Tab.TabIndex = 1
    Me.User_Tab.Text = "User settings"
    Me.User_Tab.Visible = False
    '
    'User_List
    '
    Me.User_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.UserNum_Col, Me.UserLogin_Col, Me.UserUserName_Col, Me.UserUserID_Col, Me.UserPwdReset_Col, Me.UserPwdExpire_Col, Me.UserLoginMode_col, Me.Calibrate_Col, Me.Update_Col})
    Me.User_List.Dock = System.Windows.Forms.DockStyle.Fill
    Me.User_List.FullRowSelect = True
    Me.User_List.GridLines = True
    Me.User_List.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.User_List.Location = New System.Drawing.Point(0, 0)
    Me.User_List.MultiSelect = False
    Me.User_List.Name = "User_List"
    Me.User_List.Size = New System.Drawing.Size(552, 345)
    Me.User_List.TabIndex = 4
    Me.User_List.View = System.Windows.Forms.View.Details
    '
    'UserNum_Col
    '
    Me.UserNum_Col.Text = "Number"
    Me.UserNum_Col.Width = 57
    '
    'UserLogin_Col
    '
    Me.UserLogin_Col.Text = "Login method"
    Me.UserLogin_Col.Width = NumUsers_Const
    '
    'UserUserName_Col
    '
    Me.UserUserName_Col.Text = "User name"
    Me.UserUserName_Col.Width = 166
    '
    'UserUserID_Col
    '
    Me.UserUserID_Col.Text = "User ID"
    Me.UserUserID_Col.Width = 78
    '
    'UserPwdReset_Col
    '
    Me.UserPwdReset_Col.Text = "Password reset"
    Me.UserPwdReset_Col.Width = 0
    '
    'UserPwdExpire_Col
    '
    Me.UserPwdExpire_Col.Text = "Password expire"
    Me.UserPwdExpire_Col.Width = 95
    '
    'UserLoginMode_col
    '
    Me.UserLoginMode_col.Text = "Login mode no."
    Me.UserLoginMode_col.Width = NumUsers_Const
    '
    'Calibrate_Col
    '
    Me.Calibrate_Col.Text = "Calibration correction set"
    Me.Calibrate_Col.Width = 136
    '
    'Update_Col
    '
    Me.Update_Col.Text = "Update"
    '
    'Login_Tab
    '
    Me.Login_Tab.Controls.Add(Me.Login_List)
    Me.Login_Tab.Location = New System.Drawing.Point(4, 22)
    Me.Login_Tab.Name = "Login_Tab"
    Me.Login_Tab.Size = New System.Drawing.Size(552, 345)
    Me.Login_Tab.TabIndex = 3
    Me.Login_Tab.Text = "Login mode settings"
    Me.Login_Tab.Visible = False
    '
    'Login_List
    '
    Me.Login_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LoginNum_Col, Me.SignRec_Col, Me.Start_Col, Me.Stop_Col, Me.Menu_Col, Me.User_Col, Me.DISP_Col, Me.Alarm_Col, Me.Media_Col, Me.Batch_Col, Me.Message_Col, Me.Snapshot_Col, Me.Math_Col, Me.Save_Col, Me.Load_Col, Me.Email_Col, Me.Other_Col, Me.UPdate_col2})
    Me.Login_List.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Login_List.FullRowSelect = True
    Me.Login_List.GridLines = True
    Me.Login_List.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.Login_List.Location = New System.Drawing.Point(0, 0)
    Me.Login_List.MultiSelect = False
    Me.Login_List.Name = "Login_List"
    Me.Login_List.Size = New System.Drawing.Size(552, 345)
    Me.Login_List.TabIndex = 2
    Me.Login_List.View = System.Windows.Forms.View.Details
    '
    'LoginNum_Col
    '
    Me.LoginNum_Col.Text = "Number"
    Me.LoginNum_Col.Width = 57
    '
    'SignRec_Col
    '
    Me.SignRec_Col.Text = "Sign record"
    Me.SignRec_Col.Width = 78
    '
    'Start_Col
    '
    Me.Start_Col.Text = "START key"
    Me.Start_Col.Width = 73
    '
    'Stop_Col
    '
    Me.Stop_Col.Text = "STOP key"
    Me.Stop_Col.Width = 64
    '
    'Menu_Col
    '
    Me.Menu_Col.Text = "MENU key"
    Me.Menu_Col.Width = 66
    '
    'User_Col
    '
    Me.User_Col.Text = "USER key"
    Me.User_Col.Width = 67
    '
    'DISP_Col
    '
    Me.DISP_Col.Text = "DISP/ENTER key"
    Me.DISP_Col.Width = 103
    '
    'Alarm_Col
    '
    Me.Alarm_Col.Text = "Alarm ACK"
    Me.Alarm_Col.Width = 65
    '
    'Media_Col
    '
    Me.Media_Col.Text = "Media eject"
    Me.Media_Col.Width = 75
    '
    'Batch_Col
    '
    Me.Batch_Col.Text = "Batch"
    Me.Batch_Col.Width = 53
    '
    'Message_Col
    '
    Me.Message_Col.Text = "Message"
    '
    'Snapshot_Col
    '
    Me.Snapshot_Col.Text = "Snapshot"
    '
    'Math_Col
    '
    Me.Math_Col.Text = "Math"
    Me.Math_Col.Width = 44
    '
    'Save_Col
    '
    Me.Save_Col.Text = "Save data"
    Me.Save_Col.Width = 67
    '
    'Load_Col
    '
    Me.Load_Col.Text = "Load data"
    '
    'Email_Col
    '
    Me.Email_Col.Text = "E-mail"
    Me.Email_Col.Width = 49
    '
    'Other_Col
    '
    Me.Other_Col.Text = "Other"
    Me.Other_Col.Width = 47
    '
    'UPdate_col2
    '
    Me.UPdate_col2.Text = "Update"
    '
    'AppUser_List
    '
    Me.AppUser_List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.AppUser_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.UserName_Col})
    Me.AppUser_List.ContextMenu = Me.Node_Menu
    Me.AppUser_List.FullRowSelect = True
    Me.AppUser_List.HideSelection = False
    Me.AppUser_List.Location = New System.Drawing.Point(-2, -2)
    Me.AppUser_List.MultiSelect = False
    Me.AppUser_List.Name = "AppUser_List"
    Me.AppUser_List.Size = New System.Drawing.Size(560, 393)
    Me.AppUser_List.SmallImageList = Me.Node_Images
    Me.AppUser_List.TabIndex = 4
    Me.AppUser_List.View = System.Windows.Forms.View.Details
    '
    'UserName_Col
    '
    Me.UserName_Col.Text = "User name"
    Me.UserName_Col.Width = 250
    '
    'UserMode_Panel
    '
    Me.UserMode_Panel.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.UserMode_Panel.BackColor = System.Drawing.SystemColors.Control
    Me.UserMode_Panel.Controls.Add(Me.Password_Btn)
    Me.UserMode_Panel.Controls.Add(Me.Login_Btn)
    Me.UserMode_Panel.Location = New System.Drawing.Point(148, 157)
    Me.UserMode_Panel.Name = "UserMode_Panel"
    Me.UserMode_Panel.Size = New System.Drawing.Size(264, 56)
    Me.UserMode_Panel.TabIndex = 10
    '
    'Password_Btn
    '
    Me.Password_Btn.Location = New System.Drawing.Point(8, 8)
    Me.Password_Btn.Name = "Password_Btn"
    Me.Password_Btn.Size = New System.Drawing.Size(120, 40)
    Me.Password_Btn.TabIndex = 0
    Me.Password_Btn.Text = "Change Password..."
    '
    'Login_Btn
    '
    Me.Login_Btn.Location = New System.Drawing.Point(136, 8)
    Me.Login_Btn.Name = "Login_Btn"
    Me.Login_Btn.Size = New System.Drawing.Size(120, 40)
    Me.Login_Btn.TabIndex = 1
    Me.Login_Btn.Text = "System Login..."
    '
    'ColumnHeader9
    '
    Me.ColumnHeader9.Text = "Number"
    Me.ColumnHeader9.Width = 57
    '
    'ColumnHeader10
    '
    Me.ColumnHeader10.Text = "Login method"
    Me.ColumnHeader10.Width = NumUsers_Const
    '
    'ColumnHeader11
    '
    Me.ColumnHeader11.Text = "User name"
    Me.ColumnHeader11.Width = 166
    '
    'ColumnHeader12
    '
    Me.ColumnHeader12.Text = "User ID"
    Me.ColumnHeader12.Width = 78
    '
    'ColumnHeader13
    '
    Me.ColumnHeader13.Text = "Password"
    Me.ColumnHeader13.Width = 0
    '
    'ColumnHeader14
    '
    Me.ColumnHeader14.Text = "Password expire"
    Me.ColumnHeader14.Width = 95
    '
    'Main_Menu
    '
    Me.Main_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.System_Menu, Me.Edit_Menu, Me.Help_Menu})
    '
    'System_Menu
    '
    Me.System_Menu.Index = 0
    Me.System_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddArea_Main, Me.AddDev_Main, Me.AddDevArea_Main, Me.SystemMenuSeparator1, Me.Login_Main, Me.Logout_Main, Me.EventViewer_Main, Me.SystemMenuSeparator2, Me.Exit_Main})
    Me.System_Menu.Text = "&System"
    '
    'AddArea_Main
    '
    Me.AddArea_Main.Index = 0
    Me.AddArea_Main.Text = "New Area..."
    '
    'AddDev_Main
    '
    Me.AddDev_Main.Index = 1
    Me.AddDev_Main.Text = "New Device..."
    '
    'AddDevArea_Main
    '
    Me.AddDevArea_Main.Index = 2
    Me.AddDevArea_Main.Text = "New Device for Area..."
    '
    'SystemMenuSeparator1
    '
    Me.SystemMenuSeparator1.Index = 3
    Me.SystemMenuSeparator1.Text = "-"
    '
    'Login_Main
    '
    Me.Login_Main.Index = 4
    Me.Login_Main.Text = "Login..."
    '
    'Logout_Main
    '
    Me.Logout_Main.Index = 5
    Me.Logout_Main.Text = "Logout"
    '
    'EventViewer_Main
    '
    Me.EventViewer_Main.Index = 6
    Me.EventViewer_Main.Text = "Event Viewer"
    '
    'SystemMenuSeparator2
    '
    Me.SystemMenuSeparator2.Index = 7
    Me.SystemMenuSeparator2.Text = "-"
    '
    'Exit_Main
    '
    Me.Exit_Main.Index = 8
    Me.Exit_Main.Text = "Exit"
    '
    'Edit_Menu
    '
    Me.Edit_Menu.Index = 1
    Me.Edit_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Prop_Main, Me.Rem_Main, Me.EditMenuSeparator1, Me.Save_Main, Me.EditMenuSeparator2, Me.Upload_Main, Me.Download_Main, Me.Password_Main, Me.Acknowledge_Main})
    Me.Edit_Menu.Text = "&Edit"
    '
    'Prop_Main
    '
    Me.Prop_Main.Index = 0
    Me.Prop_Main.Text = "Properties..."
    '
    'Rem_Main
    '
    Me.Rem_Main.Index = 1
    Me.Rem_Main.Text = "Remove"
    '
    'EditMenuSeparator1
    '
    Me.EditMenuSeparator1.Index = 2
    Me.EditMenuSeparator1.Text = "-"
    '
    'Save_Main
    '
    Me.Save_Main.Index = 3
    Me.Save_Main.Text = "Save"
    '
    'EditMenuSeparator2
    '
    Me.EditMenuSeparator2.Index = 4
    Me.EditMenuSeparator2.Text = "-"
    '
    'Upload_Main
    '
    Me.Upload_Main.Index = 5
    Me.Upload_Main.Text = "Upload from device"
    '
    'Download_Main
    '
    Me.Download_Main.Index = 6
    Me.Download_Main.Text = "Download to device..."
    '
    'Password_Main
    '
    Me.Password_Main.Index = 7
    Me.Password_Main.Text = "Change Password..."
    '
    'Acknowledge_Main
    '
    Me.Acknowledge_Main.Index = 8
    Me.Acknowledge_Main.Text = "Acknowledge Locked"
    '
    'Help_Menu
    '
    Me.Help_Menu.Index = 2
    Me.Help_Menu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Help_Main, Me.About_Main})
    Me.Help_Menu.Text = "&Help"
    '
    'Help_Main
    '
    Me.Help_Main.Index = 0
    Me.Help_Main.Text = "IXTEVIO Login Manager help..."
    '
    'About_Main
    '
    Me.About_Main.Index = 1
    Me.About_Main.Text = "About..."
    '
    'MainFrm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(776, 553)
    Me.Controls.Add(Me.Tab_Panel)
    Me.Controls.Add(Me.Splitter2)
    Me.Controls.Add(Me.Tree_Panel)
    Me.Controls.Add(Me.Splitter1)
    Me.Controls.Add(Me.Text_Panel)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Menu = Me.Main_Menu
    Me.Name = "MainFrm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "IXTEVIO Login Manager"
    Me.Text_Panel.ResumeLayout(False)
    Me.Tree_Panel.ResumeLayout(False)
    Me.Tab_Panel.ResumeLayout(False)
    Me.Back_Panel.ResumeLayout(False)
    Me.Main_Tab.ResumeLayout(False)
    Me.Batch_Tab.ResumeLayout(False)
    Me.Panel4.ResumeLayout(False)
    Me.Login_Group.ResumeLayout(False)
    Me.Sign_Group.ResumeLayout(False)
    Me.Admin_Tab.ResumeLayout(False)
    Me.User_Tab.ResumeLayout(False)
    Me.Login_Tab.ResumeLayout(False)
    Me.UserMode_Panel.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
