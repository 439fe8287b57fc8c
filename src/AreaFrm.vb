Partial Public Class AreaFrm

    ' remember that all internal variables should be added to the structure core.
    ' Use the syntax Core.yourVariableName

    Private Structure Core_Struct
        ' declare internal variables here
        Dim MyArea As Area
        Dim AreaName As String


    End Structure
    Private Core As Core_Struct


    Public ReadOnly Property AreaName() As String
        Get
            AreaName = Core.AreaName
        End Get

    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal MyArea As Area)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Core.MyArea = MyArea


    End Sub

    Private Sub AreaAdd_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AreaAdd_Cmd.Click
        ' ------------------------------------------------
        '  Add the new area
        ' ------------------------------------------------

        Try

            ' A name of only spaces is rejected, and the accepted name is stored trimmed.
            If AreaName_Text.Text.Trim = "" Then
                MsgBox("Please enter a name.")
                Exit Sub
            End If

            'Set name
            Core.AreaName = AreaName_Text.Text.Trim()

            'Clear form name
            AreaName_Text.Text = ""

            'Set focus to name
            AreaName_Text.Focus()


            ' AreaName is meaningful only when the caller sees OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AreaClose_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AreaClose_Cmd.Click
        Try

            ' The Cancel DialogResult set on this button in the designer makes the caller see
            ' Cancel; AreaName keeps any value from an earlier Add.
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub AreaFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            'Determine the open type of this form
            If Core.MyArea Is Nothing Then

                'Adding a new area
                Me.Text = "Add Area"

            Else

                'Editing an existing area
                Me.Text = "Edit Area"

                AreaAdd_Cmd.Text = "OK"
                AreaClose_Cmd.Text = "Cancel"

                'Fill name with existing area
                AreaName_Text.Text = Core.MyArea.Name


            End If

            'Set focus to name
            AreaName_Text.Focus()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
