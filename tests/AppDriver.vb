Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program the way it starts itself: MainMod.Main on an STA thread, on a fresh copy of
''' the database that the DBName app setting points at, and drives it on its UI thread.
''' </summary>
Public Class AppDriver
    Implements IDisposable

    Public Shared ReadOnly DbPath As String = Path.GetFullPath(Configuration.ConfigurationManager.AppSettings("DBName"))

    ' Every run of Main goes on one STA thread: Mono's Windows Forms keeps to the thread that
    ' first used it.
    Private Shared UiThread As Thread
    Private Shared ReadOnly MainStart As New AutoResetEvent(False)
    Private Shared ReadOnly MainEnded As New AutoResetEvent(False)
    Private Running As Boolean

    Public Sub New()
        File.Delete(DbPath)
        Using Conn As New SqliteConnection("Data Source=" & DbPath)
            Conn.Open()
            Using Cmd As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql")), Conn)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
        Start()
    End Sub

    ''' <summary>
    ''' Runs Main over the database as it stands, as a restart would.
    ''' </summary>
    Public Sub Start()
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      Do
                                          MainStart.WaitOne()
                                          MainMod.Main()
                                          MainEnded.Set()
                                      Loop
                                  End Sub)
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.IsBackground = True
            UiThread.Start()
        End If
        Dim OldForm As MainFrm = MainMod.Mainfrm
        MainStart.Set()
        Running = True
        ' Main shows the window, then fills the tree: its first node tells that the start is done.
        WaitFor(Function() MainMod.Mainfrm IsNot OldForm AndAlso MainMod.Mainfrm.IsHandleCreated AndAlso
                    UI(Function() MainMod.Mainfrm.Main_Tree.Nodes.Count > 0))
    End Sub

    Public ReadOnly Property Main() As MainFrm
        Get
            Return MainMod.Mainfrm
        End Get
    End Property

    Public Shared Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 15)
        Dim Until As DateTime = DateTime.Now.AddSeconds(Seconds)
        Do Until Condition()
            If DateTime.Now > Until Then Throw New TimeoutException("Condition not met in time")
            Thread.Sleep(50)
        Loop
    End Sub

    Public Sub UI(ByVal Act As Action)
        Main.Invoke(Act)
    End Sub

    Public Function UI(Of T)(ByVal Fn As Func(Of T)) As T
        Return CType(Main.Invoke(Fn), T)
    End Function

    ''' <summary>
    ''' Starts an action that opens a modal dialog, without waiting for it.
    ''' </summary>
    Public Sub Click(ByVal Act As Action)
        Main.BeginInvoke(Act)
    End Sub

    Public Function WaitForm(Of T As Form)() As T
        Dim Found As T
        WaitFor(Function()
                    Found = UI(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(F) F.Visible))
                    Return Found IsNot Nothing
                End Function)
        UI(Sub() Application.DoEvents())
        Return Found
    End Function

    ''' <summary>
    ''' Waits for a message box, closes it with its first button and returns its text.
    ''' </summary>
    Public Function TakeMessageBox() As String
        Dim Box As Form
        WaitFor(Function()
                    Box = UI(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(F) F.GetType().Name = "MessageBoxForm" AndAlso F.Visible))
                    Return Box IsNot Nothing
                End Function)
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim Text As String = CStr(Box.GetType().GetField("msgbox_text", Flags).GetValue(Box))
        Dim Buttons As Button() = CType(Box.GetType().GetField("buttons", Flags).GetValue(Box), Button())
        UI(Sub() Buttons.First(Function(B) B IsNot Nothing).PerformClick())
        Return Text
    End Function

    Public Function EventTexts() As List(Of String)
        Return UI(Function() Main.Msg_List.Items.Cast(Of ListViewItem)().Select(Function(I) I.SubItems(I.SubItems.Count - 1).Text).ToList())
    End Function

    Public Function TreeTexts() As List(Of String)
        Return UI(Function() Main.Main_Tree.Nodes.Cast(Of TreeNode)().Select(Function(N) N.Text).ToList())
    End Function

    Public Sub Login(ByVal UserName As String, ByVal Password As String)
        Click(Sub() Main.Login_Btn.PerformClick())
        Dim Dialog As LoginFrm = WaitForm(Of LoginFrm)()
        UI(Sub()
               Dialog.UserName_Text.Text = UserName
               Dialog.Password_Text.Text = Password
               Dialog.Login_Cmd.PerformClick()
           End Sub)
    End Sub

    ''' <summary>
    ''' Ends the program with EndMain and waits for Main to return.
    ''' </summary>
    Public Sub ExitProgram()
        If Not Running Then Exit Sub
        Running = False
        Click(Sub() MainMod.EndMain())
        Assert.True(MainEnded.WaitOne(15000), "Main did not return")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ExitProgram()
    End Sub
End Class
