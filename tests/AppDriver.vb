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
    Private Shared UiContext As SynchronizationContext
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
        ' A new process starts with nothing unsaved.
        MainMod.SaveEnabled = False
        MainStart.Set()
        Running = True
        ' Main shows the window, then fills the tree: its first node tells that the start is done.
        WaitFor(Function() MainMod.Mainfrm IsNot OldForm AndAlso MainMod.Mainfrm.IsHandleCreated AndAlso
                    UI(Function() MainMod.Mainfrm.Main_Tree.Nodes.Count > 0))
        UiContext = UI(Function() SynchronizationContext.Current)
    End Sub

    Public ReadOnly Property Main() As MainFrm
        Get
            Return MainMod.Mainfrm
        End Get
    End Property

    ''' <summary>
    ''' The first value that a query reads from the database.
    ''' </summary>
    Public Shared Function DbScalar(ByVal Sql As String) As Object
        Using Conn As New SqliteConnection("Data Source=" & DbPath), Cmd As New SqliteCommand(Sql, Conn)
            Conn.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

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
        WaitFor(Function() UI(Function() Not Box.Visible))
        Return Text
    End Function

    Public Function EventTexts() As List(Of String)
        Return UI(Function() Main.Msg_List.Items.Cast(Of ListViewItem)().Select(Function(I) I.SubItems(I.SubItems.Count - 1).Text).ToList())
    End Function

    Public Function TreeTexts() As List(Of String)
        Return UI(Function() Main.Main_Tree.Nodes.Cast(Of TreeNode)().Select(Function(N) N.Text).ToList())
    End Function

    Public Function FindNode(ByVal Text As String) As TreeNode
        Return UI(Function() Main.Main_Tree.Nodes.Cast(Of TreeNode)().SelectMany(Function(N) {N}.Concat(N.Nodes.Cast(Of TreeNode)())).FirstOrDefault(Function(N) N.Text = Text))
    End Function

    Public Sub SelectNode(ByVal Text As String)
        Dim Node As TreeNode = FindNode(Text)
        UI(Sub() Main.Main_Tree.SelectedNode = Node)
    End Sub

    Public Sub WaitClosed(ByVal Dialog As Form)
        WaitFor(Function() UI(Function() Not Dialog.Visible), 60)
        WaitIdle()
    End Sub

    ''' <summary>
    ''' System > New Area...: names the area and adds it.
    ''' </summary>
    Public Sub AddArea(ByVal Name As String)
        Click(Sub() Main.AddArea_Main.PerformClick())
        Dim Dialog As AreaFrm = WaitForm(Of AreaFrm)()
        UI(Sub()
               Dialog.AreaName_Text.Text = Name
               Dialog.AreaAdd_Cmd.PerformClick()
           End Sub)
        WaitClosed(Dialog)
        ' The node follows the dialog's close, as WaitIdle can pass inside the closing dialog's loop.
        WaitFor(Function() FindNode(Name) IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Opens DeviceFrm from a menu item and fills its first two pages, leaving it on the third.
    ''' </summary>
    Public Function FillDevice(ByVal Menu As MenuItem, ByVal Name As String, ByVal Address As String, ByVal Port As String,
                               ByVal AdminName As String, ByVal AdminID As String, ByVal Password As String) As DeviceFrm
        Click(Sub() Menu.PerformClick())
        Dim Dialog As DeviceFrm = WaitForm(Of DeviceFrm)()
        UI(Sub()
               Dialog.DevName_Text.Text = Name
               Dialog.DevIP_Text.Text = Address
               Dialog.DevPort_Text.Text = Port
               Dialog.DevAdd_Cmd.PerformClick()
               Dialog.LoginMethodCombo.Text = "Key+Com"
               Dialog.UserName.Text = AdminName
               Dialog.UserID.Text = AdminID
               Dialog.Password.Text = Password
               Dialog.DevAdd_Cmd.PerformClick()
           End Sub)
        Return Dialog
    End Function

    ''' <summary>
    ''' Adds a device through the DeviceFrm wizard: a standalone one, or one of the selected area.
    ''' </summary>
    Public Sub AddDevice(ByVal Menu As MenuItem, ByVal Name As String, ByVal Address As String, Optional ByVal Port As String = "34260")
        Dim Dialog As DeviceFrm = FillDevice(Menu, Name, Address, Port, StandInDevice.AdminName, StandInDevice.AdminID, StandInDevice.AdminPassword)
        UI(Sub() Dialog.DevAdd_Cmd.PerformClick())
        WaitClosed(Dialog)
        WaitFor(Function() FindNode(Name) IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Waits until no dialog is open and the main window takes input again.
    ''' </summary>
    Public Sub WaitIdle()
        WaitFor(Function() UI(Function() Application.OpenForms.Count = 1 AndAlso Main.Enabled), 60)
    End Sub

    ''' <summary>
    ''' Waits for the ProgressFrm of a device action to open and close.
    ''' </summary>
    Public Sub WaitProgress()
        WaitClosed(WaitForm(Of ProgressFrm)())
    End Sub

    ''' <summary>
    ''' A double-click on a control, as Windows Forms raises it.
    ''' </summary>
    Public Sub DoubleClick(ByVal Target As Control)
        Click(Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {EventArgs.Empty}))
    End Sub

    ''' <summary>
    ''' Right-clicks a tree node and picks an item of its menu, as Windows Forms raises it under Mono: the
    ''' button goes down on the node, the menu's item is clicked, then the button comes up.
    ''' </summary>
    Public Sub ContextClick(ByVal Text As String, ByVal Item As MenuItem)
        Dim Node As TreeNode = FindNode(Text)
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Click(Sub()
                  ' The row where the tree finds the node when the button goes down (its Bounds can lag
                  ' behind a removal above it).
                  Dim Row As Integer = Enumerable.Range(0, Main.Main_Tree.Height).First(Function(Y) Main.Main_Tree.GetNodeAt(0, Y) Is Node)
                  Dim Args As New MouseEventArgs(MouseButtons.Right, 1, Node.Bounds.X + 2, Row + 2, 0)
                  GetType(Control).GetMethod("OnMouseDown", Flags).Invoke(Main.Main_Tree, {Args})
                  Item.PerformClick()
                  GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(Main.Main_Tree, {Args})
              End Sub)
    End Sub

    Public Function Cell(ByVal List As ListView, ByVal Row As Integer, ByVal Column As Integer) As String
        Return UI(Function() List.Items(Row).SubItems(Column).Text)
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
    ''' System > Exit, as a person ends the program; True when Main returned.
    ''' </summary>
    Public Function ExitFromMenu() As Boolean
        Running = False
        Click(Sub() Main.Exit_Main.PerformClick())
        Return MainEnded.WaitOne(15000)
    End Function

    ''' <summary>
    ''' Ends the program with EndMain and waits for Main to return.
    ''' </summary>
    Public Sub ExitProgram()
        If Not Running Then Exit Sub
        Running = False
        ' A dialog's modal loop must have ended first, as it has when a person reaches System > Exit.
        ' One left open by a failed test is reported and closed, so that the next test can start.
        Dim Left As String = ""
        Try
            WaitIdle()
        Catch ex As TimeoutException
            For Each Dialog As Form In UI(Function() Application.OpenForms.Cast(Of Form)().Where(Function(F) F IsNot Main).ToList())
                Dim Text As FieldInfo = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Left &= Dialog.GetType().Name & If(Text Is Nothing, "", ": " & CStr(Text.GetValue(Dialog))) & "; "
                UI(Sub() Dialog.Close())
            Next
            WaitIdle()
        End Try
        UI(Sub() Application.DoEvents())
        Click(Sub() MainMod.EndMain())
        ' A quit message that a closing dialog's loop took is sent again.
        For Attempt As Integer = 1 To 5
            If MainEnded.WaitOne(3000) Then
                If Left <> "" Then Console.WriteLine("Left open at exit: " & Left)
                Exit Sub
            End If
            UiContext.Post(Sub(State) Application.ExitThread(), Nothing)
        Next
        Assert.True(False, "Main did not return")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ExitProgram()
    End Sub
End Class
