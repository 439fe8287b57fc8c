' Stand-in for the System.Data.OleDb classes that SelsaVia calls. Mono has no OleDb and there is no
' Jet engine here, so every statement goes to SQLite through Mono.Data.Sqlite. Only what this Jet
' SQL needs and SQLite lacks is turned: "DELETE * FROM", ucase(...), the connection string's Data
' Source (a Windows path) and positional ? parameters (bound by order, their names ignored).
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend Sqlite As SqliteConnection
        Private MyConnectionString As String

        Public Property ConnectionString() As String
            Get
                Return MyConnectionString
            End Get
            Set(ByVal Value As String)
                MyConnectionString = Value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        ''' <summary>
        ''' Called on an open connection, this makes a new SQLite connection in place of the old
        ''' one, where OleDb throws InvalidOperationException. An unset connection string fails here
        ''' with NullReferenceException, where OleDb throws InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            Dim DataSource As String = ""
            For Each Part As String In MyConnectionString.Split(";"c)
                If Part.Trim.StartsWith("Data Source=", StringComparison.OrdinalIgnoreCase) Then
                    DataSource = Part.Substring(Part.IndexOf("="c) + 1).Trim.Replace("\", "/")
                End If
            Next
            ' Jet fails on a missing file; SQLite would create an empty one.
            Sqlite = New SqliteConnection("Data Source=" & DataSource & ";FailIfMissing=True")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub
    End Class

    Public Class OleDbParameter
        Friend Value As Object

        Public Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Value = Value
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend Items As New List(Of OleDbParameter)

        Public Function Add(ByVal Parameter As OleDbParameter) As OleDbParameter
            Items.Add(Parameter)
            Return Parameter
        End Function

        Public Function AddWithValue(ByVal Name As String, ByVal Value As Object) As OleDbParameter
            Return Add(New OleDbParameter(Name, Value))
        End Function

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Connection As OleDbConnection
        Public CommandText As String
        ''' <summary>
        ''' CommandType is never read, so every command runs as text. OleDb runs StoredProcedure and
        ''' TableDirect differently.
        ''' </summary>
        Public CommandType As CommandType = CommandType.Text
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        ''' <summary>
        ''' Builds the SQLite command for the current text and parameters.
        ''' </summary>
        Friend Function ToSqlite() As SqliteCommand
            Dim Sql As String = Regex.Replace(CommandText, "DELETE\s+\*\s+FROM", "DELETE FROM", RegexOptions.IgnoreCase)
            Sql = Regex.Replace(Sql, "\bucase\s*\(", "upper(", RegexOptions.IgnoreCase)
            Dim Cmd As New SqliteCommand(Sql, Connection.Sqlite)
            For Each Parameter As OleDbParameter In Parameters.Items
                Cmd.Parameters.Add(New SqliteParameter With {.Value = Parameter.Value})
            Next
            Return Cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using Cmd As SqliteCommand = ToSqlite()
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(ToSqlite())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Private Cmd As SqliteCommand
        Private Reader As SqliteDataReader

        Friend Sub New(ByVal Cmd As SqliteCommand)
            Me.Cmd = Cmd
            Reader = Cmd.ExecuteReader()
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public ReadOnly Property HasRows() As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return Reader.GetValue(Index)
            End Get
        End Property

        Public Sub Close()
            Reader.Close()
            Cmd.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public SelectCommand As OleDbCommand

        Public Sub New(ByVal SelectCommand As OleDbCommand)
            Me.SelectCommand = SelectCommand
        End Sub

        Public Sub New(ByVal SelectCommandText As String, ByVal Connection As OleDbConnection)
            SelectCommand = New OleDbCommand(SelectCommandText, Connection)
        End Sub

        Public Function Fill(ByVal DataSet As DataSet) As Integer
            Return Fill(DataSet, "Table")
        End Function

        ''' <summary>
        ''' Fill here needs Open called first, since the SQLite connection exists only after it.
        ''' OleDb's Fill opens a closed connection itself and closes it again.
        ''' </summary>
        Public Function Fill(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
            Using Cmd As SqliteCommand = SelectCommand.ToSqlite(), Adapter As New SqliteDataAdapter(Cmd)
                Return Adapter.Fill(DataSet, SrcTable)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
