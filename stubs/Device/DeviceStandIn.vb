' Stand-in for the recording device that SelsaVia talks to over TCP (Device.vb). It is not the
' device: it keeps one set of login settings in memory (batch, 3 admins, 90 users, 30 login modes)
' and answers the command set that Device.vb sends from them. It prints each command and answer.
'
'   mono DeviceStandIn.exe <address> <port> <admin 1 name> <admin 1 password> [<admin 1 user ID>] [--sampling]
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module DeviceStandIn

    ''' <summary>
    ''' An admin (EK) or a user (EL) of the device.
    ''' </summary>
    Class Account
        Public Number As Integer
        Public Method As String = "Off"
        Public Name As String = ""
        Public ID As String = ""
        Public Password As String = ""
        Public Reset As Boolean
        Public Expire As String = "Off"
        Public LoginMode As Integer = 1
        Public Calibration As String = "Not"
        Public Failures As Integer
        Public Locked As Boolean

        Public Function Copy() As Account
            Return CType(MemberwiseClone(), Account)
        End Function
    End Class

    ''' <summary>
    ''' One whole set of settings: what is stored, and what a session is changing.
    ''' </summary>
    Class Settings
        Public Batch As String() = {"Not", "Off", "On"}
        Public Esign As String() = {"Not", "Off", "Not"}
        Public Admins As Account() = Enumerable.Range(1, 3).Select(Function(N) New Account With {.Number = N}).ToArray()
        Public Users As Account() = Enumerable.Range(1, 90).Select(Function(N) New Account With {.Number = N}).ToArray()
        ' Per login mode: sign authority, 5 keys (BK), 2 (BM), 8 functions (BF).
        Public Sign As String() = Enumerable.Repeat("Off", 30).ToArray()
        Public Keys As String()() = Enumerable.Range(0, 30).Select(Function(N) Enumerable.Repeat("Free", 5).ToArray()).ToArray()
        Public Media As String()() = Enumerable.Range(0, 30).Select(Function(N) Enumerable.Repeat("Free", 2).ToArray()).ToArray()
        Public Functions As String()() = Enumerable.Range(0, 30).Select(Function(N) Enumerable.Repeat("Free", 8).ToArray()).ToArray()

        Public Function Copy() As Settings
            Return New Settings With {.Batch = CType(Batch.Clone(), String()), .Esign = CType(Esign.Clone(), String()),
                .Admins = Admins.Select(Function(A) A.Copy()).ToArray(), .Users = Users.Select(Function(U) U.Copy()).ToArray(),
                .Sign = CType(Sign.Clone(), String()), .Keys = Keys.Select(Function(K) CType(K.Clone(), String())).ToArray(),
                .Media = Media.Select(Function(K) CType(K.Clone(), String())).ToArray(),
                .Functions = Functions.Select(Function(K) CType(K.Clone(), String())).ToArray()}
        End Function

        Public ReadOnly Property UserIDUsed() As Boolean
            Get
                Return Batch(0) = "Use"
            End Get
        End Property
    End Class

    ReadOnly Methods As String() = {"Off", "Key", "Com", "Key+Com"}
    ReadOnly Expires As String() = {"Off", "1month", "3month", "6month"}
    ReadOnly UseNot As String() = {"Use", "Not"}
    ReadOnly OnOff As String() = {"On", "Off"}
    ReadOnly AutoLogouts As String() = {"Off", "1min", "2min", "5min", "10min"}
    ReadOnly Signs As String() = {"Off", "Signature1", "Signature2", "Signature3"}
    ReadOnly FreeLock As String() = {"Free", "Lock"}

    Dim Current As New Settings
    Dim Stored As Settings
    Dim Sampling As Boolean

    Sub Main(ByVal Args As String())
        If Args.Length < 4 Then
            Console.WriteLine("usage: DeviceStandIn <address> <port> <admin 1 name> <admin 1 password> [<admin 1 user ID>] [--sampling]")
            Environment.Exit(2)
        End If
        Sampling = Args.Contains("--sampling")
        Dim Rest As String() = Args.Where(Function(A) A <> "--sampling").ToArray()
        With Current.Admins(0)
            .Method = "Com"
            .Name = Rest(2)
            .Password = Rest(3)
            If Rest.Length > 4 Then .ID = Rest(4)
        End With
        Dim Listener As New TcpListener(IPAddress.Parse(Args(0)), CInt(Args(1)))
        Listener.Start()
        Console.WriteLine("Device stand-in listening on " & Args(0) & ":" & Args(1) & If(Sampling, " (sampling data)", ""))
        Do
            Using Client As TcpClient = Listener.AcceptTcpClient()
                Try
                    Serve(Client)
                Catch ex As Exception
                    Console.WriteLine("connection ended: " & ex.Message)
                End Try
            End Using
            ' What a session changed and did not store is dropped.
            If Stored IsNot Nothing Then Current = Stored
        Loop
    End Sub

    Sub Serve(ByVal Client As TcpClient)
        Dim Stream As NetworkStream = Client.GetStream()
        Dim Reader As New IO.StreamReader(Stream, Encoding.ASCII)
        Dim Send = Sub(Answer As String)
                       Console.WriteLine("  <- " & Answer.Replace(vbCrLf, " | "))
                       Dim Bytes As Byte() = Encoding.ASCII.GetBytes(Answer & vbCrLf)
                       Stream.Write(Bytes, 0, Bytes.Length)
                   End Sub
        Stored = Nothing
        Send("IXTEVIO recording device")
        Dim User As Account = Login(Reader, Send)
        If User Is Nothing Then Exit Sub
        Stored = Current.Copy()
        Do
            Dim Line As String = Reader.ReadLine()
            If Line Is Nothing Then Exit Sub
            Console.WriteLine("-> " & Line)
            If Line = "CC 0" Then
                Send("E0")
                Exit Sub
            End If
            Send(Answer(Line, User))
        Loop
    End Sub

    ''' <summary>
    ''' Reads the login function, the user name, the user ID while the batch asks for it and the
    ''' password; returns the logged-in account, or Nothing when the login was refused.
    ''' </summary>
    Function Login(ByVal Reader As IO.StreamReader, ByVal Send As Action(Of String)) As Account
        Dim ReadLine = Function() As String
                           Dim Line As String = Reader.ReadLine()
                           Console.WriteLine("-> " & Line)
                           Return Line
                       End Function
        Dim LoginFunction As String = ReadLine()
        Send("User name")
        Dim Name As String = ReadLine()
        Dim ID As String = ""
        If Current.UserIDUsed Then
            Send("E1 405 Enter user ID")
            ID = ReadLine()
        End If
        Send("Password")
        Dim Password As String = ReadLine()
        If Name Is Nothing Or Password Is Nothing Then Return Nothing

        If Current.Admins(0).Method = "Off" Then
            Send("E1 302 No admin 1")
            Return Nothing
        End If
        Dim Candidates As IEnumerable(Of Account) = Current.Admins
        If LoginFunction = "monitor" Then Candidates = Candidates.Concat(Current.Users)
        Dim Found As Account = Candidates.FirstOrDefault(Function(A) (A.Method = "Com" Or A.Method = "Key+Com") AndAlso
            String.Equals(A.Name, Name, StringComparison.OrdinalIgnoreCase) AndAlso (Not Current.UserIDUsed OrElse A.ID = ID))
        If Found Is Nothing OrElse Found.Locked Then
            Send("E1 450 Invalid user")
            Return Nothing
        End If
        If Found.Reset Then
            Send("E1 407 Password reset - enter a new password")
            Dim NewPassword As String = ReadLine()
            Send("Confirm the new password")
            If ReadLine() <> NewPassword Or NewPassword = "" Then
                Send("E1 450 Passwords differ")
                Return Nothing
            End If
            Found.Password = NewPassword
            Found.Reset = False
        ElseIf Found.Password <> Password Then
            Found.Failures += 1
            ' Admin 1 is never locked: nothing could acknowledge it.
            If Found.Failures >= 3 And Not Found Is Current.Admins(0) Then Found.Locked = True
            Send("E1 450 Invalid password")
            Return Nothing
        End If
        Found.Failures = 0
        Send("E0")
        Return Found
    End Function

    Function Entries(ByVal Code As String, ByVal Lines As IEnumerable(Of String)) As String
        Return Code & "?" & vbCrLf & String.Join(vbCrLf, Lines.Select(Function(L) Code & L)) & vbCrLf & "EN"
    End Function

    Function AccountFields(ByVal A As Account, ByVal IsUser As Boolean) As String
        If A.Method = "Off" Then Return A.Number & ",Off"
        Dim Fields As New List(Of String) From {CStr(A.Number), A.Method, A.Name}
        If Current.UserIDUsed Then Fields.Add(A.ID)
        Fields.Add("*")
        Fields.Add(A.Expire)
        If IsUser Then Fields.Add(CStr(A.LoginMode))
        Return String.Join(",", Fields)
    End Function

    Function Answer(ByVal Line As String, ByVal User As Account) As String
        Dim S As Settings = Current
        Select Case Line
            Case "BN?" : Return Entries("BN", {String.Join(",", S.Batch)})
            Case "BS?" : Return Entries("BS", {String.Join(",", S.Esign.Take(If(S.UserIDUsed, 3, 2)))})
            Case "EK?" : Return Entries("EK", S.Admins.Select(Function(A) AccountFields(A, False)))
            Case "EL?" : Return Entries("EL", S.Users.Select(Function(U) AccountFields(U, True)))
            Case "EI?" : Return Entries("EI", S.Users.Select(Function(U) U.Number & "," & U.Calibration))
            Case "BW?" : Return Entries("BW", Enumerable.Range(0, 30).Select(Function(M) (M + 1) & "," & S.Sign(M)))
            Case "BK?" : Return Entries("BK", Enumerable.Range(0, 30).Select(Function(M) (M + 1) & "," & String.Join(",", S.Keys(M))))
            Case "BM?" : Return Entries("BM", Enumerable.Range(0, 30).Select(Function(M) (M + 1) & "," & String.Join(",", S.Media(M))))
            Case "BF?" : Return Entries("BF", Enumerable.Range(0, 30).Select(Function(M) (M + 1) & "," & String.Join(",", S.Functions(M))))
            Case "EE SYS" : Return If(Sampling, "E1 151 Sampling data", "E0")
            Case "EE ENG" : Return "E0"
            Case "YE STORE", "BE STORE"
                Stored = Current.Copy()
                Return "E0"
            Case "YE ABORT"
                Current = Stored.Copy()
                Return "E0"
            Case "BQ 0"
                Dim Locked As Account() = S.Admins.Concat(S.Users).Where(Function(A) A.Locked).ToArray()
                If Locked.Length = 0 Then Return "E1 353 No locked user"
                For Each A As Account In Locked
                    Unlock(A)
                    Unlock(Twin(A))
                Next
                Return "E0"
        End Select
        If Line.StartsWith("EJ") Then
            Dim Parts As String() = Line.Substring(2).Split(","c)
            If Parts.Length <> 3 OrElse Parts(0) <> User.Password OrElse Parts(1) <> Parts(2) OrElse Parts(1) = "" Then Return "E1 350 Password not changed"
            User.Password = Parts(1)
            Twin(User).Password = Parts(1)
            Return "E0"
        End If
        If Line.Length < 3 OrElse Line(2) <> " "c Then Return "E1 300 Unknown command"
        Dim F As String() = Line.Substring(3).Split(","c)
        Dim Code As String = Line.Substring(0, 2)
        If Sampling AndAlso (Code = "BN" Or Code = "BS" Or Code = "BW" Or Code = "BK" Or Code = "BM" Or Code = "BF" Or (Code = "EK" And F(0) = "1")) Then
            Return "E1 353 Not while sampling data"
        End If
        Return Setting(Code, F)
    End Function

    ''' <summary>
    ''' The stored copy of an account of the current settings: what takes effect at once is set in both.
    ''' </summary>
    Function Twin(ByVal A As Account) As Account
        Return If(Current.Admins.Contains(A), Stored.Admins(A.Number - 1), Stored.Users(A.Number - 1))
    End Function

    Sub Unlock(ByVal A As Account)
        A.Locked = False
        A.Failures = 0
    End Sub

    Function Number(ByVal Text As String, ByVal Max As Integer) As Integer
        Dim N As Integer
        If Integer.TryParse(Text, N) AndAlso N >= 1 AndAlso N <= Max Then Return N
        Return 0
    End Function

    ''' <summary>
    ''' Applies one setting command; E0, or E1 for a number or a text out of range.
    ''' </summary>
    Function Setting(ByVal Code As String, ByVal F As String()) As String
        Const OutOfRange As String = "E1 350 Setting out of range"
        Dim S As Settings = Current
        Dim IsIn = Function(Value As String, Allowed As String()) Allowed.Contains(Value)
        Select Case Code
            Case "BN"
                If F.Length <> 3 OrElse Not (IsIn(F(0), UseNot) And IsIn(F(1), AutoLogouts) And IsIn(F(2), OnOff)) Then Return OutOfRange
                S.Batch = F
            Case "BS"
                If F.Length < 2 OrElse Not (IsIn(F(0), UseNot) And IsIn(F(1), OnOff) And (F.Length < 3 OrElse IsIn(F(2), UseNot))) Then Return OutOfRange
                S.Esign = {F(0), F(1), If(F.Length > 2, F(2), S.Esign(2))}
            Case "EK", "EL"
                Dim IsUser As Boolean = Code = "EL"
                Dim Count As Integer = If(S.UserIDUsed, 6, 5) + If(IsUser, 1, 0)
                Dim N As Integer = Number(F(0), If(IsUser, 90, 3))
                If F.Length <> Count OrElse N = 0 OrElse Not IsIn(F(1), Methods) OrElse Not IsIn(F(Count - If(IsUser, 2, 1)), Expires) Then Return OutOfRange
                If IsUser AndAlso Number(F(Count - 1), 30) = 0 Then Return OutOfRange
                Dim A As Account = If(IsUser, S.Users(N - 1), S.Admins(N - 1))
                A.Method = F(1)
                A.Name = F(2).Trim
                If S.UserIDUsed Then A.ID = F(3).Trim
                Dim Password As String = F(If(S.UserIDUsed, 4, 3))
                ' A password "*" resets the account: its next login must set a new one.
                If Password = "*" Then A.Reset = True Else A.Password = Password
                A.Expire = F(If(S.UserIDUsed, 5, 4))
                If IsUser Then A.LoginMode = CInt(F(Count - 1))
            Case "EI"
                Dim N As Integer = Number(F(0), 90)
                If F.Length <> 2 OrElse N = 0 OrElse Not IsIn(F(1), UseNot) Then Return OutOfRange
                S.Users(N - 1).Calibration = F(1)
            Case "BW", "BK", "BM", "BF"
                Dim Mode As Integer = Number(F(0), 30)
                Dim Values As String() = F.Skip(1).ToArray()
                Dim Expected As Integer = If(Code = "BW", 1, If(Code = "BK", 5, If(Code = "BM", 2, 8)))
                If Mode = 0 OrElse Values.Length <> Expected OrElse Not Values.All(Function(V) IsIn(V, If(Code = "BW", Signs, FreeLock))) Then Return OutOfRange
                Select Case Code
                    Case "BW" : S.Sign(Mode - 1) = Values(0)
                    Case "BK" : S.Keys(Mode - 1) = Values
                    Case "BM" : S.Media(Mode - 1) = Values
                    Case "BF" : S.Functions(Mode - 1) = Values
                End Select
            Case Else
                Return "E1 300 Unknown command"
        End Select
        Return "E0"
    End Function

End Module
