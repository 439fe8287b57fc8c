' Dialog that edits one user row held as a ListViewItem. Load copies subitems 0 to 7 into the
' controls. Save writes back each of subitems 1 to 7 whose control text differs and sets a change
' flag. Because the item is a reference type, the edits land on the caller's own item. After the
' dialog closes with OK, the caller reads Updated to learn whether anything changed. Cancel writes
' nothing.
Partial Public Class UserEditFrm

    Public Sub New()
        MyBase.New()

        'This call is required by the Win Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Cleared first so that Updated reports only changes made by this save.
            Core.UpdateRec = False
            ' A user name is required unless the login method is OFF in any letter case, so "off"
            ' skips the check. A name made only of spaces fails it.
            If LoginMethodCombo.Text.ToUpper = "OFF" OrElse UserName.Text.Trim <> "" Then
                With Core.MyListItem
                    ' Each field is compared and written separately, so UpdateRec becomes True
                    ' only when at least one subitem actually changed. The comparisons are
                    ' case-sensitive.
                    If LoginMethodCombo.Text <> .SubItems(1).Text Then
                        .SubItems(1).Text = LoginMethodCombo.Text
                        Core.UpdateRec = True
                    End If
                    If UserName.Text <> .SubItems(2).Text Then
                        .SubItems(2).Text = UserName.Text
                        Core.UpdateRec = True
                    End If
                    If UserID.Text <> .SubItems(3).Text Then
                        .SubItems(3).Text = UserID.Text
                        Core.UpdateRec = True
                    End If
                    ' The check box maps to the TrueStr_Const or FalseStr_Const text in subitem 4.
                    If ResetPassword_CB.Checked = True Then
                        If .SubItems(4).Text <> TrueStr_Const Then
                            .SubItems(4).Text = TrueStr_Const
                            Core.UpdateRec = True
                        End If
                    Else
                        If .SubItems(4).Text <> FalseStr_Const Then
                            .SubItems(4).Text = FalseStr_Const
                            Core.UpdateRec = True
                        End If
                    End If
                    If PasswordExpireCombo.Text <> .SubItems(5).Text Then
                        .SubItems(5).Text = PasswordExpireCombo.Text
                        Core.UpdateRec = True
                    End If
                    If LoginModeCombo.Text <> .SubItems(6).Text Then
                        .SubItems(6).Text = LoginModeCombo.Text
                        Core.UpdateRec = True
                    End If
                    If CalibrationCombo.Text <> .SubItems(7).Text Then
                        .SubItems(7).Text = CalibrationCombo.Text
                        Core.UpdateRec = True
                    End If
                End With
                ' OK is set even when nothing changed, so callers must also check Updated.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                MsgBox("Please enter a User Name.")
                UserName.Focus()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the edited item, the node type that picks which picture to show, and the change flag
    ''' behind Updated.
    ''' </summary>
    Private Structure Core_Struct
        Dim MyListItem As ListViewItem
        Dim MyNode As MainFrm.NodeTypeEnum
        Dim UpdateRec As Boolean
    End Structure

    Private Core As Core_Struct
    ''' <summary>
    ''' Constructor through which callers supply the row. The item is kept, not copied, so later
    ''' writes alter the caller's ListViewItem.
    ''' </summary>
    Public Sub New(ByRef MyListItem As ListViewItem, ByVal MyNode As MainFrm.NodeTypeEnum)
        MyBase.New()
        InitializeComponent()
        With Core
            .MyListItem = MyListItem
            .MyNode = MyNode
        End With
    End Sub
    Public ReadOnly Property ListItem() As ListViewItem
        Get
            Return Core.MyListItem
        End Get
    End Property

    Private Sub UserEditFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Core.UpdateRec = False
            ' Only the NTe_Area node type shows PictureBox2; every other type shows PictureBox1.
            If Core.MyNode = MainFrm.NodeTypeEnum.NTe_Area Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
            Else
                PictureBox2.Visible = False
                PictureBox1.Visible = True
            End If
            ' Subitem 0 is only displayed; Save never writes it back.
            With Core.MyListItem
                RegistrationNbr.Text = .SubItems(0).Text  'Registration Nbr.
                LoginMethodCombo.Text = .SubItems(1).Text 'Login method
                UserName.Text = .SubItems(2).Text         'User name
                UserID.Text = .SubItems(3).Text           'User ID
                ' Only a TrueStr_Const value checks the box; any other value leaves it in its
                ' designer state.
                If .SubItems(4).Text = TrueStr_Const Then        'Password reset
                    ResetPassword_CB.Checked = True
                End If
                PasswordExpireCombo.Text = .SubItems(5).Text 'Password expire
                LoginModeCombo.Text = .SubItems(6).Text      'Login mode no.
                CalibrationCombo.Text = .SubItems(7).Text    'Calibration correction
            End With
            ' Runs after the combo is filled so that the user panel matches the loaded login
            ' method.
            CheckLoginMethod()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub LoginMethodCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginMethodCombo.SelectedIndexChanged
        CheckLoginMethod()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the user fields when the login method is OFF, which matches Save accepting a blank
    ''' name in that case.
    ''' </summary>
    Private Sub CheckLoginMethod()
        If LoginMethodCombo.Text.ToUpper = "OFF" Then
            User_Panel.Visible = False
        Else
            User_Panel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Stays False unless Save wrote at least one changed subitem.
    ''' </summary>
    Public ReadOnly Property Updated() As Boolean
        Get
            Return Core.UpdateRec
        End Get
    End Property

End Class
