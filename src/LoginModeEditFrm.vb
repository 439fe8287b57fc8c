''' <summary>
''' A modal dialog that edits one ListView row: subitem 0 holds a number and subitems 1 to 16 hold
''' sixteen settings. The constructor that takes the row stores it and a node type, and Load copies
''' the row's texts into a number box and sixteen combo boxes. Save writes back only the combo texts
''' that differ from the row, raises a changed flag, and closes with OK; Cancel closes without
''' touching the row. The caller then reads Updated and ListItem.
''' </summary>
Public Class LoginModeEditFrm
    Inherits System.Windows.Forms.Form

    Private Structure Core_Struct
        Dim ParentForm As MainFrm
        Dim MyListItem As ListViewItem
        Dim MyNode As MainFrm.NodeTypeEnum
        ''' <summary>
        ''' True only when the last Save changed at least one subitem. Load and the start of each
        ''' Save set it back to False.
        ''' </summary>
        Dim UpdateRec As Boolean
    End Structure
    Private Core As Core_Struct

    ''' <summary>
    ''' This constructor leaves the row as Nothing, so the first SubItems access in Load or Save
    ''' throws, and the Catch shows the message in a box.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitializeComponent()
    End Sub

    ''' <summary>
    ''' ListViewItem is a reference type, so Save edits the very row the caller holds, in place, and
    ''' no copy has to be written back.
    ''' </summary>
    Public Sub New(ByRef MyListItem As ListViewItem, ByVal MyNode As MainFrm.NodeTypeEnum)
        MyBase.New()
        Call InitializeComponent()
        Core.MyListItem = MyListItem
        Core.MyNode = MyNode
    End Sub

#Region "Control events"

    Private Sub LoginModeEditFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Only the Area node type shows the second picture; every other value shows the first.
            If Core.MyNode = MainFrm.NodeTypeEnum.NTe_Area Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
            Else
                PictureBox2.Visible = False
                PictureBox1.Visible = True
            End If
            With Core
                .UpdateRec = False
                ' The row needs at least 17 subitems. If it has fewer, the indexer throws partway
                ' through, the message is shown, and the combos after the failing index keep their
                ' designer text.
                With .MyListItem
                    ' Subitem 0 is the item's own Text. Save never writes it back, so the number
                    ' can't be changed through this form.
                    txt_Number.Text = .SubItems(0).Text
                    SignRecordCombo.Text = .SubItems(1).Text
                    StartCombo.Text = .SubItems(2).Text
                    StopCombo.Text = .SubItems(3).Text
                    MenuCombo.Text = .SubItems(4).Text
                    UserCombo.Text = .SubItems(5).Text
                    DispCombo.Text = .SubItems(6).Text
                    AlarmCombo.Text = .SubItems(7).Text
                    MediaCombo.Text = .SubItems(8).Text
                    BatchCombo.Text = .SubItems(9).Text
                    MessageCombo.Text = .SubItems(10).Text
                    SnapshotCombo.Text = .SubItems(11).Text
                    MathCombo.Text = .SubItems(12).Text
                    SaveCombo.Text = .SubItems(13).Text
                    LoadCombo.Text = .SubItems(14).Text
                    EmailCombo.Text = .SubItems(15).Text
                    OtherCombo.Text = .SubItems(16).Text
                End With
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            With Core
                ' The flag is reset so it reflects only this click. Without the reset, a failed
                ' earlier attempt could leave it True.
                .UpdateRec = False
                With .MyListItem
                    ' Each field is compared before it is written, so untouched fields don't count
                    ' as a change. For example, if only StartCombo differs, only subitem 2 is
                    ' written and the flag becomes True.
                    If SignRecordCombo.Text <> .SubItems(1).Text Then
                        .SubItems(1).Text = SignRecordCombo.Text
                        Core.UpdateRec = True
                    End If
                    If StartCombo.Text <> .SubItems(2).Text Then
                        .SubItems(2).Text = StartCombo.Text
                        Core.UpdateRec = True
                    End If
                    If StopCombo.Text <> .SubItems(3).Text Then
                        .SubItems(3).Text = StopCombo.Text
                        Core.UpdateRec = True
                    End If
                    If MenuCombo.Text <> .SubItems(4).Text Then
                        .SubItems(4).Text = MenuCombo.Text
                        Core.UpdateRec = True
                    End If
                    If UserCombo.Text <> .SubItems(5).Text Then
                        .SubItems(5).Text = UserCombo.Text
                        Core.UpdateRec = True
                    End If
                    If DispCombo.Text <> .SubItems(6).Text Then
                        .SubItems(6).Text = DispCombo.Text
                        Core.UpdateRec = True
                    End If
                    If AlarmCombo.Text <> .SubItems(7).Text Then
                        .SubItems(7).Text = AlarmCombo.Text
                        Core.UpdateRec = True
                    End If
                    If MediaCombo.Text <> .SubItems(8).Text Then
                        .SubItems(8).Text = MediaCombo.Text
                        Core.UpdateRec = True
                    End If
                    If BatchCombo.Text <> .SubItems(9).Text Then
                        .SubItems(9).Text = BatchCombo.Text
                        Core.UpdateRec = True
                    End If
                    If MessageCombo.Text <> .SubItems(10).Text Then
                        .SubItems(10).Text = MessageCombo.Text
                        Core.UpdateRec = True
                    End If
                    If SnapshotCombo.Text <> .SubItems(11).Text Then
                        .SubItems(11).Text = SnapshotCombo.Text
                        Core.UpdateRec = True
                    End If
                    If MathCombo.Text <> .SubItems(12).Text Then
                        .SubItems(12).Text = MathCombo.Text
                        Core.UpdateRec = True
                    End If
                    If SaveCombo.Text <> .SubItems(13).Text Then
                        .SubItems(13).Text = SaveCombo.Text
                        Core.UpdateRec = True
                    End If
                    If LoadCombo.Text <> .SubItems(14).Text Then
                        .SubItems(14).Text = LoadCombo.Text
                        Core.UpdateRec = True
                    End If
                    If EmailCombo.Text <> .SubItems(15).Text Then
                        .SubItems(15).Text = EmailCombo.Text
                        Core.UpdateRec = True
                    End If
                    If OtherCombo.Text <> .SubItems(16).Text Then
                        .SubItems(16).Text = OtherCombo.Text
                        Core.UpdateRec = True
                    End If
                End With
            End With
            ' OK is returned even when nothing changed, so the caller must check Updated to know
            ' whether the row was edited.
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            ' If an exception occurs mid-way, the subitems before it are already written, and the
            ' form stays open.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' The row is not written here and Load only reads from it, so cancelling leaves the
            ' caller's item as it was.
            DialogResult = DialogResult.Cancel
            Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    Public ReadOnly Property Updated() As Boolean
        Get
            ' Meaningful after the dialog closes. It stays False after Cancel unless an earlier
            ' Save in the same session set it.
            Updated = Core.UpdateRec
        End Get
    End Property

    Public ReadOnly Property ListItem() As ListViewItem
        Get
            ' Returns the same object given to the constructor, with any edits Save made to it.
            ListItem = Core.MyListItem
        End Get
    End Property

End Class
