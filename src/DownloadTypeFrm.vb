''' <summary>
''' A modal dialog that asks how a download should run. The constructor that takes a node type
''' decides which of two pictures the Load handler shows, and Load always resets the admin box to
''' unticked and the first update type to selected. Continue records whether the second update type
''' was chosen and whether the admin box was ticked, asks for confirmation in the admin case, and
''' closes with OK. The caller reads AdminChecked and AllChecked after ShowDialog returns, and
''' Cancel closes without touching either flag.
''' </summary>
Public Class DownloadTypeFrm
    Inherits System.Windows.Forms.Form

#Region "Variables"
    Private Structure Core_Struct
        Dim MyNode As MainFrm.NodeTypeEnum
        Dim AdminChecked As Boolean
        Dim AllChecked As Boolean
    End Structure
    Private Core As Core_Struct

#End Region

#Region "New Object"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal MyNode As MainFrm.NodeTypeEnum)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Core.MyNode = MyNode
    End Sub

#End Region

#Region "Form Events"
    Private Sub DownloadTypeFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' An area node shows PictureBox2, and any other node type shows PictureBox1.
            If Core.MyNode = MainFrm.NodeTypeEnum.NTe_Area Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
            Else
                PictureBox2.Visible = False
                PictureBox1.Visible = True
            End If

            cb_admin.Checked = False
            Radio_UpdateType1.Checked = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "ButtonEvents"
    Private Sub btn_Continue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Continue.Click
        Try
            If radio_UpdateType2.Checked = True Then
                ' AllChecked is stored before the admin warning, so it is set even if the user
                ' then declines.
                Core.AllChecked = True
            Else
                Core.AllChecked = False
            End If

            If cb_admin.Checked = True Then
                ' Answering No leaves the form open with AdminChecked unchanged, so the user can
                ' untick the box or cancel.
                If MsgBox("Downloading Admin 1 will reset its password and communication with the " & _
                    "device will not be possible until setting a new Admin 1 password at the device." & vbNewLine & vbNewLine & _
                     "Continue downloading?", MsgBoxStyle.YesNo, "Warning!") = MsgBoxResult.Yes Then

                    Core.AdminChecked = True
                    ' DialogResult is set before Close so that ShowDialog returns OK.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Else
                Core.AdminChecked = False
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Try
            ' The flags keep whatever an earlier Continue stored, so they only mean something when
            ' the result is OK.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property AdminChecked() As Boolean
        Get
            AdminChecked = Core.AdminChecked
        End Get
    End Property

    Public ReadOnly Property AllChecked() As Boolean
        Get
            AllChecked = Core.AllChecked
        End Get
    End Property
#End Region

End Class
