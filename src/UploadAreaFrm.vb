''' <summary>
''' Lets the user pick one device from an Area before an upload. Load fills the list with the area's
''' device names and keeps each device's key in the item Tag. Continue turns the first selected item
''' back into a Device through that key, sets SelectedDevice and returns OK, while Cancel closes
''' with no selection.
''' </summary>
Public Class UploadAreaFrm

    Private Structure Core_Struct
        Dim MyArea As Area
        Dim SelectedDevice As Device
    End Structure

    Private Core As Core_Struct

    Public Sub New(ByVal MyArea As Area)
        Me.InitializeComponent()

        Core.MyArea = MyArea
    End Sub

    Private Sub UploadAreaFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim Dev As Device
            Dim DictEnum As IDictionaryEnumerator
            Dim DictEntry As DictionaryEntry
            Dim List As ListViewItem

            'Display Potential Devices
            DictEnum = Core.MyArea.Devices.GetEnumerator
            ' Devices is walked as dictionary entries, so the list shows them in the collection's
            ' enumeration order.
            While DictEnum.MoveNext
                DictEntry = CType(DictEnum.Current, DictionaryEntry)
                Dev = CType(DictEntry.Value, Device)

                If Not Dev Is Nothing Then

                    List = New ListViewItem(Dev.Name)
                    ' The key is kept so Continue can look the device up again.
                    List.Tag = Dev.Key
                    Me.AreaDevice_List.Items.Add(List)


                    'Resize List Header
                    Dim grfx As System.Drawing.Graphics
                    Dim sizeF As System.Drawing.SizeF
                    Dim FontWidth As Integer
                    ' The column only widens to fit each measured name and never shrinks; an
                    ' 80-pixel column and a 120-pixel name give 120.
                    grfx = Me.CreateGraphics
                    sizeF = grfx.MeasureString(Dev.Name, Me.AreaDevice_List.Font)
                    grfx.Dispose()
                    FontWidth = CInt(sizeF.Width)

                    If FontWidth > Me.Device_Col.Width Then
                        Me.Device_Col.Width = FontWidth
                    End If

                End If
            End While
        Catch err As System.Exception
            MsgBox(err.Message)
        End Try
    End Sub

    Private Sub Continue_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Continue_Cmd.Click
        Try
            ' With nothing selected the click does nothing and the dialog stays open.
            If Me.AreaDevice_List.SelectedItems.Count > 0 Then

                Dim SelectedItem As ListViewItem

                ' Only the first selected item is used.
                SelectedItem = Me.AreaDevice_List.SelectedItems(0)
                Core.SelectedDevice = Core.MyArea.Devices(CStr(SelectedItem.Tag))

                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If

        Catch except As System.Exception
            MsgBox(except.Message)
        End Try
    End Sub

    Private Sub Cancel_Cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Cmd.Click
        Try
            ' Closing a modal form without setting DialogResult reports Cancel, and SelectedDevice
            ' stays Nothing.
            Me.Close()
        Catch except As System.Exception
            MsgBox(except.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing unless Continue was clicked with an item selected.
    ''' </summary>
    Public ReadOnly Property SelectedDevice() As Device
        Get
            Return Core.SelectedDevice
        End Get
    End Property

End Class
