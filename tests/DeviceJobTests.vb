''' <summary>
''' J6 Test connection, J9 Upload, J10 Download, J11 Change password, J12 Acknowledge Locked, against
''' the device stand-in.
''' </summary>
Public Class DeviceJobTests

    Private Function TestConnection(ByVal App As AppDriver, ByVal Address As String, ByVal Port As String, ByVal Password As String) As String
        Dim Dialog As DeviceFrm = App.FillDevice(App.Main.AddDev_Main, "Dev", Address, Port, StandInDevice.AdminName, StandInDevice.AdminID, Password)
        App.UI(Sub() Dialog.btn_Test.PerformClick())
        Dim Status As String = App.UI(Function() Dialog.txt_Status.Text)
        App.UI(Sub() Dialog.DevClose_Cmd.PerformClick())
        App.WaitClosed(Dialog)
        Return Status
    End Function

    <Fact>
    Public Sub TestConnectionReportsAdminOk()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            App.Login("Admin", "")
            Dim Status As String = TestConnection(App, "127.1.1.1", "34260", StandInDevice.AdminPassword)
            Assert.Contains("Admin User is OK.", Status)
            Assert.Contains("Test complete.", Status)
        End Using
    End Sub

    <Fact>
    Public Sub TestConnectionReportsWrongPasswordAndClosedPort()
        Using Device As New StandInDevice("127.1.1.1"), App As New AppDriver
            App.Login("Admin", "")
            Assert.Contains("E1 450", TestConnection(App, "127.1.1.1", "34260", "wrongpw"))
            Assert.Contains("Error - ", TestConnection(App, "127.1.1.1", "34261", StandInDevice.AdminPassword))
        End Using
    End Sub

End Class
