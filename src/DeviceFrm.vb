Imports System.Text.RegularExpressions
Public Class DeviceFrm


    '*******************************************************************************************************
    'Structures
    '*******************************************************************************************************
    Private Structure Core_Struct

        Dim MyDevice As Device
        Dim MyArea As Area
        Dim DeviceName As String
        Dim IPAddress As String
        Dim Port As Long
        Dim Key As String

    End Structure


    '*******************************************************************************************************
    'Sets the maximum length of the name for a device
    '*******************************************************************************************************
    Private Const DevNameLength_Const As Integer = 50

    Private Const MaxPort_Const As Integer = 65535


    '*******************************************************************************************************
    'Holds the class level information
    '*******************************************************************************************************
    Private Core As Core_Struct


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


    '*******************************************************************************************************
    'Allows the caller to specify an Area for the Device to be added to.  The Area must be 
    'specified or creating a Device at the CfgMan level is done.
    '*******************************************************************************************************
    Public Sub New(ByRef MyDevice As Device, ByRef MyArea As Area)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Core.MyDevice = MyDevice
        Core.MyArea = MyArea

    End Sub


#Region " Properties"


    '*******************************************************************************************************
    'Device used to test the selected settings
    '*******************************************************************************************************
    Private WithEvents Core_Device As Device

#End Region


#Region " Methods"


    '*******************************************************************************************************
    'Closes the form
    '*******************************************************************************************************
    Private Sub Close_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DevClose_Cmd.Click

        Try

            Close()

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub


    '*******************************************************************************************************
    'Adds the information to the data structures
    '*******************************************************************************************************
    Private Sub Add_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DevAdd_Cmd.Click

        Dim MyAdmin As CfgMan.AdminData
        Dim AdminCount As Integer
        Dim MyTempAdmin() As CfgMan.AdminData

        Try

            'The first screen is completed if this panel is visible
            If Panel1.Visible = True Then

                'Checks to see if there is a name
                If DevName_Text.Text.Trim = "" Then

                    MsgBox("Please enter a name.")
                    DevName_Text.Focus()
                    Exit Sub

                Else

                    'Checks the IP Address
                    If Not ValidIP() Then

                        Exit Sub

                    End If

                    'Checks the port
                    If Not ValidPort() Then

                        Exit Sub

                    End If

                    'Hides the first screen
                    Panel1.Visible = False

                    'Shows the second screen
                    Panel2.Visible = True

                    'Hides the third screen
                    Panel3.Visible = False

                    'Shows the back button
                    Btn_back.Visible = True

                    'Sets focus on the screen
                    UserName.Focus()

                End If

                'The second start screen is for admin info
            ElseIf Panel2.Visible Then

                'Verifies the login method is valid
                If Not ValidLoginMethod() Then

                    Exit Sub

                End If

                'Verifies the user name is valid
                If Not ValidUserName() Then

                    Exit Sub

                End If

                'Verifies the password is valid
                If Not ValidPassword() Then

                    Exit Sub

                End If

                'Hides the first screen
                Panel1.Visible = False

                'Hides the second screen
                Panel2.Visible = False

                'Shows the third screen
                Panel3.Visible = True

                'Shows the back button
                Btn_back.Visible = True

                'Shows the finish
                DevAdd_Cmd.Text = "Finish"

            ElseIf Panel3.Visible Then

                Try

                    'Transfer the admin user information
                    With MyAdmin

                        .LoginMethod = CfgMan.TextToLoginMethodEnum(LoginMethodCombo.Text.Trim)
                        .UserName = UserName.Text.Trim
                        .UserID = UserID.Text.Trim
                        .Password = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Password.Text))

                    End With


                    'Checks to see if this is an Update
                    If Not Core.MyDevice Is Nothing Then

                        'Checks to see if the IP address or the Port changed
                        If Core.MyDevice.Name <> DevName_Text.Text.Trim Or _
                                Core.MyDevice.IPAddress <> DevIP_Text.Text.Trim Or _
                                Core.MyDevice.Port <> DevPort_Text.Text.Trim Then

                            'Sets the information in the data structure
                            Core.MyDevice.Name = DevName_Text.Text.Trim
                            Core.MyDevice.IPAddress = DevIP_Text.Text.Trim
                            Core.MyDevice.Port = DevPort_Text.Text.Trim

                        End If

                        'Checks to see if there is a previous admin
                        If Not Core.MyDevice.AdminSettings.AdminInfo Is Nothing Then

                            'Compares the login methods and user names to see if they are different
                            If MyAdmin.LoginMethod <> Core.MyDevice.AdminSettings.AdminInfo(0).LoginMethod Or _
                                    MyAdmin.UserName <> Core.MyDevice.AdminSettings.AdminInfo(0).UserName Or _
                                    MyAdmin.UserID <> Core.MyDevice.AdminSettings.AdminInfo(0).UserID Or _
                                    MyAdmin.Password <> Core.MyDevice.AdminSettings.AdminInfo(0).Password Then

                                'Sets the information in the data structure
                                MyAdmin.ID = Core.MyDevice.AdminSettings.AdminInfo(0).ID
                                MyAdmin.RegistrationNumber = Core.MyDevice.AdminSettings.AdminInfo(0).RegistrationNumber
                                MyAdmin.PasswordExpire = Core.MyDevice.AdminSettings.AdminInfo(0).PasswordExpire
                                MyAdmin.ResetPassword = Core.MyDevice.AdminSettings.AdminInfo(0).ResetPassword

                                If TypeOf (Core.MyDevice.Parent) Is CfgMan Then

                                    MyAdmin.PendingDownload = True

                                End If

                                'Adds the admin user.  
                                AdminCount = Core.MyDevice.AdminSettings.AdminInfo.Length

                                'Moves the existing admin down one slot
                                ReDim MyTempAdmin(AdminCount - 1)

                                MyTempAdmin(0) = MyAdmin

                                If AdminCount > 1 Then
                                    MyTempAdmin(1) = Core.MyDevice.AdminSettings.AdminInfo(1)
                                End If

                                If AdminCount > 2 Then
                                    MyTempAdmin(2) = Core.MyDevice.AdminSettings.AdminInfo(2)
                                End If

                                'Assigns the temp admin back to the original data structure
                                Core.MyDevice.AdminSettings.AdminInfo = MyTempAdmin

                            End If

                        End If

                        Core.MyDevice.Save()

                    Else

                        'Adds a new device

                        'Checks to see if a new Area is specified
                        If Core.MyArea Is Nothing Then

                            Core.Key = CfgMgr.Devices.Add(DevName_Text.Text.Trim, _
                                                    DevIP_Text.Text.Trim, _
                                                    DevPort_Text.Text.Trim, _
                                                    MyAdmin)

                            'Assigns the new device to the device information
                            Core.MyDevice = CfgMgr.Devices.Item(Core.Key)

                        Else

                            Core.Key = Core.MyArea.Devices.Add(DevName_Text.Text.Trim, _
                                                                    DevIP_Text.Text.Trim, _
                                                                    DevPort_Text.Text.Trim, _
                                                                    MyAdmin)

                            'Assigns the new device to the device information
                            Core.MyDevice = Core.MyArea.Devices.Item(Core.Key)


                        End If

                    End If


                    DialogResult = Windows.Forms.DialogResult.OK

                    Close()

                Catch ex As Exception

                    MsgBox(ex.Message)

                End Try

            End If

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub


    '*******************************************************************************************************
    'Displays the information
    '*******************************************************************************************************
    Private Sub DeviceFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim AdminPassword As String
        Dim bytes() As Byte
        Dim i As Integer

        'Starts with the first panel
        Panel1.Visible = True
        Panel2.Visible = False
        Panel3.Visible = False

        'Makes the screens the same size on the screen
        Panel2.Top = Panel1.Top
        Panel3.Top = Panel1.Top

        DevPort_Text.Text = "34260"

        Try

            'Sets the default registration number to 1
            RegistrationNbr.Text = "1"

            'Checks to see if the form is displaying an existing device
            If Core.MyDevice Is Nothing Then

                'Forces the name of the form to be Add
                Me.Text = "Add Device"

                'Sets the default login method for a new device
                LoginMethodCombo.Text = "Key+Com"

                Exit Sub

            Else

                'Sets the name of the form to be a changed form
                Me.Text = "Edit Device"

            End If

            DevName_Text.Text = Core.MyDevice.Name
            DevIP_Text.Text = Core.MyDevice.IPAddress

            DevPort_Text.Text = CType(Core.MyDevice.Port, String)

            'Retrieves the information from the admin settings
            Dim MyAdminSettings As AdminSettings = Core.MyDevice.AdminSettings

            'Retrieves the information from the settings
            For i = 0 To NumAdmins_Const - 1

                If MyAdminSettings.AdminInfo(i).RegistrationNumber = 1 Then

                    LoginMethodCombo.Text = CfgMan.LoginMethodEnumToText(MyAdminSettings.AdminInfo(i).LoginMethod)
                    UserName.Text = MyAdminSettings.AdminInfo(i).UserName
                    UserID.Text = MyAdminSettings.AdminInfo(i).UserID

                    If MyAdminSettings.AdminInfo(i).Password IsNot Nothing Then
                        bytes = System.Convert.FromBase64String(MyAdminSettings.AdminInfo(i).Password)
                        AdminPassword = System.Text.Encoding.UTF8.GetString(bytes)
                    End If
                    Password.Text = AdminPassword

                End If

            Next i

            MyAdminSettings = Nothing

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub


    '*******************************************************************************************************
    'Moves to the previous screen
    '*******************************************************************************************************
    Private Sub Btn_back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_back.Click

        Try

            'Shows the first panel if the second is the current panel
            If Panel2.Visible = True Then

                Panel1.Visible = True
                Panel2.Visible = False
                Panel3.Visible = False

                'Does not show the back button on the first screen
                Btn_back.Visible = False

                'Shows the second screen if the third is the current panel
            ElseIf Panel3.Visible = True Then

                Panel1.Visible = False
                Panel2.Visible = True
                Panel3.Visible = False

                'Shows the back button on the first screen
                Btn_back.Visible = True

                'The last screen is always the finish button
                DevAdd_Cmd.Text = "Next >>"

            End If

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

    '*******************************************************************************************************
    'Tests the connection with the selected settings
    '*******************************************************************************************************
    Private Sub btn_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Test.Click

        Try

            Me.Cursor = Cursors.WaitCursor

            Me.Btn_back.Enabled = False
            Me.btn_Test.Enabled = False
            Me.DevAdd_Cmd.Enabled = False
            Me.DevClose_Cmd.Enabled = False

            'Creates the instance of the device
            Core_Device = New Device

            'Sets the information passed from the form
            Core_Device.IPAddress = DevIP_Text.Text
            Core_Device.Port = DevPort_Text.Text

            'Starts the test
            With Core_Device.AdminSettings

                ReDim .AdminInfo(0)
                .AdminInfo(0).RegistrationNumber = 1
                .AdminInfo(0).LoginMethod = CfgMan.TextToLoginMethodEnum(LoginMethodCombo.Text)
                .AdminInfo(0).UserName = UserName.Text.Trim
                .AdminInfo(0).UserID = UserID.Text.Trim
                .AdminInfo(0).Password = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Password.Text))

            End With

            'Clears the text
            txt_Status.Text = "Starting Test" & vbNewLine

            Application.DoEvents()

            Core_Device.ConnectivityTest()

        Catch ex As Exception

            txt_Status.Text &= ex.Message

        Finally

            'Cleans up the communications
            Me.Btn_back.Enabled = True
            Me.btn_Test.Enabled = True
            Me.DevAdd_Cmd.Enabled = True
            Me.DevClose_Cmd.Enabled = True

            If Core_Device IsNot Nothing Then

                Core_Device.Dispose()

            End If

            Me.Cursor = Cursors.Default

        End Try

    End Sub


    '*******************************************************************************************************
    'Displays the information in the form
    '*******************************************************************************************************
    Private Sub MsgUpdate(ByVal Parent As Object, _
                          ByVal DeviceName As String, _
                          ByVal Message As String, _
                          ByVal EnumType As CfgMan.EventTypeEnum, _
                          ByVal StepSize As Double) _
                          Handles Core_Device.DeviceProcessing

        Try

            txt_Status.Text &= Message & vbNewLine

            Application.DoEvents()

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try


    End Sub


    '*******************************************************************************************************
    'Validates the ipaddress for the device
    '*******************************************************************************************************
    Private Function ValidIP() As Boolean

        Dim IP As String
        Dim IPNumbers() As String
        Dim i As Int16
        Dim Pattern As String

        'Gets and trims the IPAddress
        IP = DevIP_Text.Text.Trim

        If IP = "" Then

            MsgBox("Please enter an IP address.")
            DevIP_Text.Focus()
            Return False

        Else

            'Creates the pattern that the ip address has to be
            Pattern = "^(\d{1,3}\.){3}\d{1,3}$"

            'Verifies the pattern
            If Not Regex.Match(IP, Pattern).Success Or _
                 Not IsNumeric(IP.Substring(0, 1)) Or _
                 Not IsNumeric(IP.Substring(IP.Length - 1)) Then

                MsgBox("IP address must be in this format: xxx.xxx.xxx.xxx")
                DevIP_Text.Focus()
                Return False

            End If

            'Checks to see if the IP ADDRESS is the default
            If IP = DummyIP_Const Then

                MsgBox("This is an invalid IP address")
                DevIP_Text.Focus()
                Return False

            End If

            'Parses the IP address
            IPNumbers = IP.Split("."c)

            'Verifies the numbers on the ip address are within the correct range
            For i = 0 To 3

                If CInt(IPNumbers(i)) > 255 Then

                    If i < 3 Then

                        MsgBox("IP address numbers must be less then 256")
                        DevIP_Text.Focus()
                        Return False

                    Else

                        MsgBox("The last number in the IP address must be less than 255.")
                        DevIP_Text.Focus()
                        Return False

                    End If

                    'Verifies the first and last numbers are not below 1 (a 0 between them is ordinary)
                ElseIf CInt(IPNumbers(i)) < 1 And (i = 0 Or i = 3) Then

                    MsgBox("IP address numbers must be greater than 1.")
                    DevIP_Text.Focus()
                    Return False

                End If

            Next

            Return True

        End If

    End Function


    '*******************************************************************************************************
    'Validates the port number for devices
    '*******************************************************************************************************
    Private Function ValidPort() As Boolean

        'Checks the port
        If DevPort_Text.Text.Trim = "" Then

            MsgBox("Please enter a port.")
            DevPort_Text.Focus()
            Return False

        ElseIf Not IsNumeric(DevPort_Text.Text.Trim) Then

            MsgBox("Port must be numeric.")
            DevPort_Text.Focus()
            Return False

        ElseIf CType(DevPort_Text.Text.Trim, Double) < 0 Or CType(DevPort_Text.Text.Trim, Double) > MaxPort_Const Then

            MsgBox("Port must be between 0 and " & MaxPort_Const & ".")
            DevPort_Text.Focus()
            Return False

        End If

        Return True

    End Function


    '*******************************************************************************************************
    'Checks to see if there is a valid login method
    '*******************************************************************************************************
    Private Function ValidLoginMethod() As Boolean

        If LoginMethodCombo.Text.Trim = "" Then

            MsgBox("No login method is selected.")
            LoginMethodCombo.Focus()
            Return False

        ElseIf UCase(LoginMethodCombo.Text) = "OFF" Then

            MsgBox("Login Method cannot be Off for this admin user.")
            LoginMethodCombo.Focus()
            Return False

        ElseIf UCase(LoginMethodCombo.Text) = "KEY" Then

            MsgBox("Login Method cannot be Key for this admin user.")
            LoginMethodCombo.Focus()
            Return False

        End If

        Return True

    End Function


    '*******************************************************************************************************
    'Validates the username
    '*******************************************************************************************************
    Private Function ValidUserName() As Boolean

        'Sets the user Name
        If UserName.Text.Trim = "" Then

            MsgBox("Please enter a user name.")
            UserName.Focus()
            Return False

        End If

        Return True

    End Function


    '*******************************************************************************************************
    'Validates the password
    '*******************************************************************************************************
    Private Function ValidPassword() As Boolean

        If Password.Text.Length < MinPwdLength_Const Then

            MsgBox("Password must be at least " & MinPwdLength_Const & " characters long.")
            Password.Focus()
            Return False

        End If

        Return True

    End Function

#End Region


#Region " Public Interface"


    '*******************************************************************************************************
    'Returns information back to the user
    '*******************************************************************************************************
    Public ReadOnly Property Device() As Device
        Get

            Return Core.MyDevice

        End Get
    End Property


    '*******************************************************************************************************
    'Returns information back to the user
    '*******************************************************************************************************
    Public ReadOnly Property Area() As Area
        Get

            Return Core.MyArea

        End Get
    End Property


#End Region

End Class
