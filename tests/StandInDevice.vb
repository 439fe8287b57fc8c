Imports System.Diagnostics

''' <summary>
''' Runs the recording device's stand-in (stubs/Device) as its README starts it, on a loopback
''' address, and stops it at the end.
''' </summary>
Public Class StandInDevice
    Implements IDisposable

    Public Const AdminName As String = "admin1"
    Public Const AdminID As String = "A1"
    Public Const AdminPassword As String = "secret1"

    Private ReadOnly Server As Process
    ''' <summary>
    ''' Filled from the process's output thread, so both writes and Log() lock on it.
    ''' </summary>
    Public ReadOnly Output As New Text.StringBuilder

    Public Sub New(ByVal Address As String, Optional ByVal Sampling As Boolean = False)
        Dim Exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DeviceStandIn.exe")
        ' The argument order is executable, address, port 34260, name, password, ID, then the
        ' flag; without Sampling an empty argument is appended.
        Dim Info As New ProcessStartInfo("mono", String.Join(" ", {Exe, Address, "34260", AdminName, AdminPassword, AdminID, If(Sampling, "--sampling", "")})) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Server = Process.Start(Info)
        ' The handler is attached before BeginOutputReadLine, so no early line is missed.
        AddHandler Server.OutputDataReceived, Sub(S, E)
                                                  SyncLock Output
                                                      Output.AppendLine(E.Data)
                                                  End SyncLock
                                              End Sub
        Server.BeginOutputReadLine()
        AppDriver.WaitFor(Function() Log.Contains("listening"))
    End Sub

    Public Function Log() As String
        SyncLock Output
            Return Output.ToString()
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.Dispose()
    End Sub
End Class
