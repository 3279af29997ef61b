' Stand-in for the OLE DB client classes (System.Data.OleDb), which Mono does not implement.
' Only the classes and members that the library and the window program call, declared in the
' global namespace so that their Imports System.Data.OleDb calls reach them. The work is handed
' on to SQLite through Mono.Data.Sqlite: the connection string's Data Source is the SQLite
' database file (Provider is kept but not used), SQL goes to SQLite as it is written with OLE DB's
' positional ? parameters in order, SQLite is given REGEXP_LIKE(value, pattern), and
' GetOleDbSchemaTable answers from SQLite's own catalogue.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class OleDbException
    Inherits DbException

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public NotInheritable Class OleDbSchemaGuid
    Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")

    Private Sub New()
    End Sub
End Class

''' <summary>REGEXP_LIKE(value, pattern) for REGEXP conditions of query rules.</summary>
<SqliteFunction(Name:="REGEXP_LIKE", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class RegexpLikeFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args As Object()) As Object
        If IsDBNull(args(0)) OrElse IsDBNull(args(1)) Then Return DBNull.Value
        Return If(Regex.IsMatch(Convert.ToString(args(0)), Convert.ToString(args(1))), 1, 0)
    End Function
End Class

Public Class OleDbConnection
    Implements IDisposable

    Private _connectionString As String
    Private _sqlite As SqliteConnection

    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(RegexpLikeFunction))
    End Sub

    Public Sub New(ByVal connectionString As String)
        Me.ConnectionString = connectionString
    End Sub

    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal value As String)
            _connectionString = value
            ' Setting the string here quietly drops the old SQLite connection and makes a new one,
            ' even while open, where the real OleDbConnection refuses a change to an open
            ' connection with InvalidOperationException.
            If _sqlite IsNot Nothing Then _sqlite.Dispose()
            _sqlite = New SqliteConnection("Data Source=" & Part("Data Source"))
        End Set
    End Property

    Private Function Part(ByVal key As String) As String
        Dim builder As New DbConnectionStringBuilder()
        builder.ConnectionString = _connectionString
        If builder.ContainsKey(key) Then Return Convert.ToString(builder(key))
        Return ""
    End Function

    Public ReadOnly Property Provider() As String
        Get
            Return Part("Provider")
        End Get
    End Property

    Public ReadOnly Property State() As ConnectionState
        Get
            Return _sqlite.State
        End Get
    End Property

    Friend ReadOnly Property Sqlite() As SqliteConnection
        Get
            Return _sqlite
        End Get
    End Property

    Public Sub Open()
        Try
            _sqlite.Open()
        Catch ex As SqliteException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Sub

    Public Sub Close()
        _sqlite.Close()
    End Sub

    ''' <summary>
    ''' Tables (TABLE_NAME, TABLE_TYPE "TABLE" or "VIEW") or Columns (TABLE_NAME, COLUMN_NAME) of
    ''' the database; restrictions: catalog, schema, table name, table type.
    ''' </summary>
    Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
        Dim table As New DataTable()
        table.Columns.Add("TABLE_NAME")
        Dim tableName As String = Nothing
        ' Only the table name restriction is used; catalog, schema and table type are ignored,
        ' where the real provider also filters on them.
        If restrictions IsNot Nothing AndAlso restrictions.Length > 2 AndAlso restrictions(2) IsNot Nothing Then tableName = restrictions(2).ToString()
        Using command As SqliteCommand = _sqlite.CreateCommand()
            command.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite_%' AND (@name IS NULL OR name = @name) ORDER BY name"
            command.Parameters.AddWithValue("@name", If(tableName, CObj(DBNull.Value)))
            Using reader As SqliteDataReader = command.ExecuteReader()
                If schema = OleDbSchemaGuid.Tables Then
                    table.Columns.Add("TABLE_TYPE")
                    While reader.Read()
                        table.Rows.Add(reader.GetString(0), reader.GetString(1).ToUpperInvariant())
                    End While
                ElseIf schema = OleDbSchemaGuid.Columns Then
                    table.Columns.Add("COLUMN_NAME")
                    Dim names As New List(Of String)
                    While reader.Read()
                        names.Add(reader.GetString(0))
                    End While
                    For Each name As String In names
                        Using columns As SqliteCommand = _sqlite.CreateCommand()
                            columns.CommandText = "PRAGMA table_info(""" & name.Replace("""", """""") & """)"
                            Using info As SqliteDataReader = columns.ExecuteReader()
                                While info.Read()
                                    table.Rows.Add(name, info("name").ToString())
                                End While
                            End Using
                        End Using
                    Next
                End If
            End Using
        End Using
        Return table
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _sqlite.Dispose()
    End Sub
End Class

Public Class OleDbParameter
    Public Property ParameterName As String
    Public Property OleDbType As OleDbType
    Public Property Size As Integer
    Public Property Value As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal type As OleDbType)
        ParameterName = name
        OleDbType = type
    End Sub
End Class

Public Class OleDbParameterCollection
    Inherits List(Of OleDbParameter)

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As OleDbParameter
        Get
            ' A name not in the collection gives Nothing here, where the real
            ' OleDbParameterCollection throws IndexOutOfRangeException.
            Return Find(Function(p) String.Equals(p.ParameterName, name, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property
End Class

Public Class OleDbCommand
    Implements IDisposable

    Public Property CommandText As String
    Public Property CommandType As CommandType = CommandType.Text
    Public Property Connection As OleDbConnection
    Public ReadOnly Property Parameters As New OleDbParameterCollection()

    Public Sub New()
    End Sub

    Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    ''' <summary>The SQLite command, its ? parameters bound by position.</summary>
    Private Function Prepare() As SqliteCommand
        Dim command As SqliteCommand = Connection.Sqlite.CreateCommand()
        command.CommandText = CommandText
        For Each parameter As OleDbParameter In Parameters
            ' OleDbType and Size are ignored and the value goes to SQLite unconverted, where the
            ' real class converts it to the declared OleDbType.
            command.Parameters.Add(New SqliteParameter() With {.Value = If(parameter.Value, DBNull.Value)})
        Next
        Return command
    End Function

    Public Function ExecuteReader() As OleDbDataReader
        Try
            Return New OleDbDataReader(Prepare().ExecuteReader())
        Catch ex As SqliteException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Function

    Public Function ExecuteScalar() As Object
        Try
            Using command As SqliteCommand = Prepare()
                Return command.ExecuteScalar()
            End Using
        Catch ex As SqliteException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Function

    Public Function ExecuteNonQuery() As Integer
        Try
            Using command As SqliteCommand = Prepare()
                Return command.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' An empty body here, where the real OleDbCommand's Dispose releases the command.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class OleDbDataReader
    Private ReadOnly _reader As SqliteDataReader

    Friend Sub New(ByVal reader As SqliteDataReader)
        _reader = reader
    End Sub

    Public Function Read() As Boolean
        Return _reader.Read()
    End Function

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return _reader(name)
        End Get
    End Property

    Public Function GetString(ByVal ordinal As Integer) As String
        ' Any value is turned into text, and DBNull becomes an empty string, where the real
        ' GetString throws InvalidCastException for a non-string or null column.
        Return Convert.ToString(_reader.GetValue(ordinal))
    End Function

    Public Sub Close()
        _reader.Close()
    End Sub
End Class
