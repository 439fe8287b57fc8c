' Defines the application's main window as a partial Windows Forms class: constants for display
' counts, tree-view image indices and folder tags, event-list limits and log-entry prefixes, plus
' one Friend WithEvents field per designer control. The constructor runs the base Form constructor
' and then InitializeComponent; until InitializeComponent has run, every control field here is
' Nothing, so no control may be touched before that call. Dispose releases the designer's
' component container only on an explicit dispose and always hands on to the base Form. Because
' the class is Partial, other declarations of MainFrm can add members to this same type.
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the form's Core_Struct; it is not set in this constructor, so its fields stay Nothing
    ''' until assigned elsewhere.
    ''' </summary>
    Private Core As Core_Struct                                      'Core class object

    'Display constants
    Private Const NumAdmins_Const As Integer = 3                    'Number of admins
    ''' <summary>
    ''' These counts are compile-time constants, so changing one means rebuilding; each is a fixed
    ''' size, not one read from a device.
    ''' </summary>
    Private Const NumUsers_Const As Integer = 90                    'Number of users
    Private Const NumLoginModes_Const As Integer = 30               'Number of login modes

    'Tree view image indices and tags
    Private Const DeviceImageIndex_Const As Integer = 0             'Image index
    ''' <summary>
    ''' The image index constants run 0 through 6 without gaps; an index given to a tree node must
    ''' be lower than the number of images in the tree's ImageList, or no valid image exists for it.
    ''' </summary>
    Private Const AreaImageIndex_Const As Integer = 1               'Image index
    ''' <summary>
    ''' Has its own index so an area node can show one image normally and another while selected.
    ''' </summary>
    Private Const AreaSelectedImageIndex_Const As Integer = 2       'Selected image index
    Private Const UsersImageIndex_Const As Integer = 3              'Image index
    Private Const UserImageIndex_Const As Integer = 4               'Image index
    ''' <summary>
    ''' The closed and open indices come as a pair, so a folder node can switch images as it
    ''' collapses or expands.
    ''' </summary>
    Private Const ClosedImageIndex_Const As Integer = 5             'Image index
    Private Const OpenImageIndex_Const As Integer = 6               'Image index
    ''' <summary>
    ''' The two tag strings differ, so comparing a node's tag against each tells the Users folder
    ''' apart from the devices folder; string comparison is case sensitive by default, so a tag must
    ''' match exactly.
    ''' </summary>
    Private Const UserTag_Const As String = "Users"                 'The tag significes this IS the Users folder in the treeview
    ''' <summary>
    ''' The value holds no spaces, so it cannot be confused with visible node text such as a
    ''' two-word folder name.
    ''' </summary>
    Private Const DevicesTag_Const As String = "DeviceFolder"       'The tag significes this IS the Devices folder folder in the treeview

    'Message recording constants
    Private Const MaxEvents_Const As Integer = 100                  'Maximum number of events to store
    ''' <summary>
    ''' A literal marker string; any text equal to it, including the angle brackets, is
    ''' indistinguishable from this marker.
    ''' </summary>
    Private Const BatchCompare_Const As String = "<N/A>"            'Used to compare non-established information
    ''' <summary>
    ''' Stored as a colour name string rather than a Color value, so whatever reads it must convert
    ''' the name before applying it.
    ''' </summary>
    Private Const DeviceDifferent_Const As String = "Red"           'Used with batch info that is different from device

    'Progress information dialog messages
    Private Const DownloadPendingText_Const As String = "Pending"   'Pending string used in batching

    'Log entry constants
    Private Const LogEntrySeparator_Const As String = ", "          'Separator for multi entry data
    ''' <summary>
    ''' Each log prefix ends in a colon and a space, so concatenating a value gives readable text:
    ''' LogEntryDevice_Const &amp; "Pump1" yields "DEVICE: Pump1".
    ''' </summary>
    Private Const LogEntryDevice_Const As String = "DEVICE: "       'Device log entry
    ''' <summary>
    ''' Joined with the separator constant, two entries read "DEVICE: Pump1, AREA: North", since the
    ''' separator supplies the comma and single space.
    ''' </summary>
    Private Const LogEntryArea_Const As String = "AREA: "           'Area log entry
    Private Const LogEntryUser_Const As String = "SYSTEM USER: "    'Login log entry
    ''' <summary>
    ''' The four prefixes are all uppercase and distinct, so a line can be classified by which
    ''' prefix it starts with.
    ''' </summary>
    Private Const LogEntryEvent_Const As String = "EVENT: "         'Event log entry

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The order inside matters: the base Form must be built before InitializeComponent creates
    ''' controls and adds them to it.
    ''' </summary>
    Public Sub New()
        ' An explicit MyBase.New call must be the first statement of the constructor in Visual
        ' Basic.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso short-circuits, so the container is only touched when it exists; a form whose
        ' designer code created no container leaves components as Nothing, and dropping the check
        ' would throw here.
        If disposing AndAlso components IsNot Nothing Then
            ' Disposing the container disposes every component registered in it, which are
            ' non-visual parts that are not in the form's Controls collection.
            components.Dispose()
        End If
        ' Runs whether disposing is True or False, so the base Form always releases its window
        ' handle and child controls even when called from finalization.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Windows Form Designer generated variables "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every field below is declared WithEvents, so Handles clauses can bind to it; assigning a new
    ''' object to such a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents Text_Panel As System.Windows.Forms.Panel
    Friend WithEvents Msg_List As System.Windows.Forms.ListView
    Friend WithEvents Event_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Tree_Panel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Main_Tree As System.Windows.Forms.TreeView
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Tab_Panel As System.Windows.Forms.Panel
    Friend WithEvents Back_Panel As System.Windows.Forms.Panel
    ''' <summary>
    ''' A TabControl shows one page at a time; the TabPage fields below are only visible while their
    ''' page is selected.
    ''' </summary>
    Friend WithEvents Main_Tab As System.Windows.Forms.TabControl
    Friend WithEvents lb_BatchStop As System.Windows.Forms.Label
    Friend WithEvents Batch_Tab As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Login_Group As System.Windows.Forms.GroupBox
    Friend WithEvents cb_DisplayChange As System.Windows.Forms.ComboBox
    Friend WithEvents cb_AutoLogout As System.Windows.Forms.ComboBox
    Friend WithEvents cb_UseUserID As System.Windows.Forms.ComboBox
    Friend WithEvents Sign_Group As System.Windows.Forms.GroupBox
    Friend WithEvents cb_SignRecordUser As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BatchStop As System.Windows.Forms.ComboBox
    Friend WithEvents cb_signRecord As System.Windows.Forms.ComboBox
    Friend WithEvents User_Tab As System.Windows.Forms.TabPage
    Friend WithEvents User_List As System.Windows.Forms.ListView
    Friend WithEvents lb_SignRecordUser As System.Windows.Forms.Label
    Friend WithEvents Admin_Tab As System.Windows.Forms.TabPage
    Friend WithEvents Admin_List As System.Windows.Forms.ListView
    Friend WithEvents Login_Tab As System.Windows.Forms.TabPage
    Friend WithEvents Login_List As System.Windows.Forms.ListView
    Friend WithEvents AppUser_List As System.Windows.Forms.ListView
    Friend WithEvents UserNum_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserLogin_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserUserName_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserUserID_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserPwdReset_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserPwdExpire_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserLoginMode_col As System.Windows.Forms.ColumnHeader
    Friend WithEvents txt_Pending As System.Windows.Forms.Label
    Friend WithEvents Calibrate_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Update_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SignRec_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents LoginNum_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Start_Col As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' The tree image index constants refer to positions in an ImageList, so images must be added
    ''' in the same order the constants assume.
    ''' </summary>
    Friend WithEvents Node_Images As System.Windows.Forms.ImageList
    Friend WithEvents Stop_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Menu_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents User_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents DISP_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Alarm_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Media_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Batch_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Message_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Snapshot_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Math_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Save_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Load_Col As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' MenuItem, MainMenu and ContextMenu are the older Windows Forms menu classes; their items
    ''' raise Click for a Handles clause on these WithEvents fields.
    ''' </summary>
    Friend WithEvents RemUser_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents Email_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Other_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents UPdate_col2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserName_Col As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A MainMenu is attached to the form through the form's Menu property, not through the
    ''' Controls collection.
    ''' </summary>
    Friend WithEvents Main_Menu As System.Windows.Forms.MainMenu
    Friend WithEvents System_Menu As System.Windows.Forms.MenuItem
    Friend WithEvents DownloadTime_Label As System.Windows.Forms.Label
    Friend WithEvents AddArea_Main As System.Windows.Forms.MenuItem
    Friend WithEvents AddDev_Main As System.Windows.Forms.MenuItem
    Friend WithEvents AddDevArea_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Exit_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Edit_Menu As System.Windows.Forms.MenuItem
    Friend WithEvents EditUser_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents Prop_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Rem_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Upload_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Download_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Save_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Help_Menu As System.Windows.Forms.MenuItem
    Friend WithEvents About_Main As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu opens only when shown or when assigned to a control's ContextMenu property.
    ''' </summary>
    Friend WithEvents Node_Menu As System.Windows.Forms.ContextMenu
    Friend WithEvents EditDev_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents RemDev_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents AddDev_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents EditArea_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents AddUser_Cxt As System.Windows.Forms.MenuItem
    Friend WithEvents RemArea_Cxt As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A StatusBar docks along the form's bottom edge by default.
    ''' </summary>
    Friend WithEvents Time_Status As System.Windows.Forms.StatusBar
    Friend WithEvents AdminPwd_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents AdminUpdate_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents AdminPwdExp_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents AdminResetPwd_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents AdminUserID_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents AdminUsername_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents AdminLoginMethod_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Save_Label As System.Windows.Forms.Label
    Friend WithEvents AdminNumber_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents SaveTime_Label As System.Windows.Forms.Label
    Friend WithEvents Download_Label As System.Windows.Forms.Label
    Friend WithEvents Logout_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Help_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Login_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Password_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Acknowledge_Main As System.Windows.Forms.MenuItem
    Friend WithEvents Login_Btn As System.Windows.Forms.Button
    Friend WithEvents Password_Btn As System.Windows.Forms.Button
    Friend WithEvents UserMode_Panel As System.Windows.Forms.Panel
    Friend WithEvents EditMenuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents EditMenuSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents Reset_Pwd As System.Windows.Forms.ColumnHeader
    Friend WithEvents Clear_Btn As System.Windows.Forms.Button
    Friend WithEvents DateTime_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Device_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents Area_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventUser_Col As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventViewer_Main As System.Windows.Forms.MenuItem
    Friend WithEvents SystemMenuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents SystemMenuSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' One ToolTip component can hold separate tip text for many controls, set per control with
    ''' SetToolTip.
    ''' </summary>
    Friend WithEvents Device_ToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' This is the last control field; if a control is added at design time, its field and its
    ''' setup code must both exist or the build fails.
    ''' </summary>
    Friend WithEvents Label6 As System.Windows.Forms.Label
#End Region

End Class
