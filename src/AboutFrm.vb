Public Class AboutFrm

    Public Sub New(ByVal Version As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Core.Version = Version
    End Sub

    Private Structure CoreStruct
        Public Version As String

    End Structure

    ''' <summary>
    ''' Keeps the constructor's version until Load fills the labels.
    ''' </summary>
    Dim Core As CoreStruct

    ''' <summary>
    ''' Failures are swallowed, so a failed launch shows nothing.
    ''' </summary>
    Private Sub NavigateTo(ByVal ResourceName As String)
        Try
            'Attempt to launch a browser to view the resource.
            Process.Start(ResourceName)
        Catch exp As Exception
            'NOTE: Cannot find or access a web browser or resource specified.
        End Try
    End Sub

    Private Sub LanrevoLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LanrevoLink.LinkClicked
        ' The link's own text is the navigation target, so editing its designer text changes where
        ' it opens.
        NavigateTo(LanrevoLink.Text)
    End Sub

    Private Sub CloseCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseCmd.Click
        Me.Close()
    End Sub

    Private Sub AboutFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VersionLabel.Text = "Ver: " & Core.Version
        AddressLabel.Text = "100 Sample Street" & vbCrLf & "Springfield, ST 00000" & vbCrLf & "USA"
        PhoneLabel.Text = "Phone: 555-010-0100 Ext. 0000" & vbCrLf & "Network Solutions Business Division"
    End Sub
End Class
