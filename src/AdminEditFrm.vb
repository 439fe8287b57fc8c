''' <summary>
''' A modal dialog that edits one admin user row held in a ListViewItem, which the caller supplies
''' through the second constructor. On load, subitems 0 to 6 are copied into the controls, and the
''' stored password is decoded from base64. On save, the input is validated and only the subitems
''' that differ are written back, with each write setting the Updated flag. The caller can then read
''' ListItem and Updated once DialogResult is OK. Changing the login method combo runs
''' CheckLoginMethod, which shows or hides the admin panel.
''' </summary>
Public Class AdminEditFrm

    ''' <summary>
    ''' Holds the row being edited, the node type passed by the caller, and whether Save changed any
    ''' subitem.
    ''' </summary>
    Private Structure Core_Struct
        Dim MyListItem As ListViewItem
        Dim MyNode As MainFrm.NodeTypeEnum
        Dim UpdateRec As Boolean
    End Structure

    Dim Core As Core_Struct

    ''' <summary>
    ''' This constructor leaves Core.MyListItem unset, so Load's first subitem access lands in its
    ''' Catch and shows a message.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The ListViewItem is the caller's own object, so Save edits that list row directly.
    ''' </summary>
    Public Sub New(ByRef MyListItem As ListViewItem, ByVal MyNode As MainFrm.NodeTypeEnum)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Core.MyListItem = MyListItem
        Core.MyNode = MyNode

    End Sub

#Region " Admin"

    Private Sub AdminEditFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Core.UpdateRec = False

            ' Area nodes show PictureBox2, and every other node type shows PictureBox1.
            If Core.MyNode = MainFrm.NodeTypeEnum.NTe_Area Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
            Else
                PictureBox2.Visible = False
                PictureBox1.Visible = True
            End If

            RegistrationNbr_Text.Text = Core.MyListItem.SubItems(0).Text
            ' Registration number 1 gets a combo list holding only "Key+Com". Any other number
            ' keeps its stored method and hides the password box, so Save skips the password
            ' checks for it. CDbl throws on non-numeric text, and the Catch reports it.
            If CDbl(RegistrationNbr_Text.Text) = 1 Then
                LoginMethodCombo.Items.Clear()
                LoginMethodCombo.Items.Add("Key+Com")
                LoginMethodCombo.Text = "Key+Com"
            Else
                LoginMethodCombo.Text = Core.MyListItem.SubItems(1).Text
                Password_Label.Enabled = False
                Password_Text.Visible = False
            End If

            UserName_Text.Text = Core.MyListItem.SubItems(2).Text
            UserID_Text.Text = Core.MyListItem.SubItems(3).Text

            'convert from base64 to text
            Password_Text.Text = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Core.MyListItem.SubItems(4).Text))

            If Core.MyListItem.SubItems(5).Text = TrueStr_Const Then
                ResetPassword_CB.Checked = True
            End If
            PasswordExpireCombo.Text = Core.MyListItem.SubItems(6).Text

            ' Applies the panel visibility for the loaded method, because the combo handler only
            ' runs on index changes.
            CheckLoginMethod()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub LoginMethodCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoginMethodCombo.SelectedIndexChanged

        CheckLoginMethod()

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            ' Cleared on every attempt, so Updated reflects only the changes made by this save.
            Core.UpdateRec = False

            If CDbl(RegistrationNbr_Text.Text) = 1 Then
                If LoginMethodCombo.Text.ToUpper = "OFF" Then
                    MsgBox("Login Method cannot be off for this admin user.")
                    LoginMethodCombo.Focus()
                    Exit Sub
                End If
            End If

            If LoginMethodCombo.Text.ToUpper <> "OFF" Then

                If UserName_Text.Text.Trim = "" Then
                    MsgBox("Please enter a User Name.")
                    UserName_Text.Focus()
                    Exit Sub
                End If

                If Password_Text.Visible Then
                    ' The length check runs first, so an empty password shows the length message
                    ' whenever MinPwdLength_Const is above zero.
                    If Password_Text.Text.Length < MinPwdLength_Const Then
                        MsgBox("Password must be at least " & MinPwdLength_Const & " characters long.")
                        Password_Text.Focus()
                        Exit Sub
                    End If

                    If Password_Text.Text = "" Then
                        MsgBox("Please enter a password.")
                        Password_Text.Focus()
                        Exit Sub
                    End If
                End If

            End If

            ' Each field is written only when it differs, so Updated ends True only if at least
            ' one subitem changed. For example, editing just the user name rewrites subitem 2 and
            ' sets Updated.
            With Core.MyListItem

                If .SubItems(1).Text <> LoginMethodCombo.Text Then
                    .SubItems(1).Text = LoginMethodCombo.Text
                    Core.UpdateRec = True
                End If

                If .SubItems(2).Text <> UserName_Text.Text Then
                    'Admin user name
                    .SubItems(2).Text = UserName_Text.Text
                    Core.UpdateRec = True
                End If

                If .SubItems(3).Text <> UserID_Text.Text Then
                    'Admin userid
                    .SubItems(3).Text = UserID_Text.Text
                    Core.UpdateRec = True
                End If

                If .SubItems(4).Text <> Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Password_Text.Text)) Then
                    'Admin password
                    .SubItems(4).Text = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Password_Text.Text))
                    Core.UpdateRec = True
                End If

                ' The checkbox is stored as TrueStr_Const or FalseStr_Const.
                If ResetPassword_CB.Checked = True Then
                    If .SubItems(5).Text <> TrueStr_Const Then
                        'Password reset
                        .SubItems(5).Text = TrueStr_Const
                        Core.UpdateRec = True
                    End If
                Else
                    If .SubItems(5).Text <> FalseStr_Const Then
                        .SubItems(5).Text = FalseStr_Const
                        Core.UpdateRec = True
                    End If
                End If

                If .SubItems(6).Text <> PasswordExpireCombo.Text Then
                    'Password expire
                    .SubItems(6).Text = PasswordExpireCombo.Text
                    Core.UpdateRec = True
                End If

            End With


            ' Reached only after every check passes, so a failed check leaves the dialog open
            ' without touching the row.
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            ' Cancel writes nothing, because the row is only changed inside a Save that passes
            ' every check.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region " Functions"

    Private Sub CheckLoginMethod()

        ' "OFF" in any letter case hides the admin fields.
        If LoginMethodCombo.Text.ToUpper = "OFF" Then
            Admin_Panel.Visible = False
        Else
            Admin_Panel.Visible = True
        End If

    End Sub

#End Region

#Region " Properties"

    ''' <summary>
    ''' The same object passed to the constructor, carrying any edits made by Save.
    ''' </summary>
    Public ReadOnly Property ListItem() As ListViewItem
        Get
            Return Core.MyListItem
        End Get
    End Property

    ''' <summary>
    ''' True only when the last save attempt changed at least one subitem.
    ''' </summary>
    Public ReadOnly Property Updated() As Boolean
        Get
            Return Core.UpdateRec
        End Get
    End Property

#End Region

End Class
