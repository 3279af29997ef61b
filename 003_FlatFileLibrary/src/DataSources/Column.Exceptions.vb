' Defines two exceptions for column problems in a table format. ColumnExistsException keeps the
' table and the duplicate column and builds its message from them. ColumnNameException keeps the
' offending column and carries it through serialization under the key "column", which its
' protected constructor reads back.
Imports System.Runtime.Serialization
Namespace DataSources

    <Serializable()> Public Class ColumnExistsException
        Inherits FormatTableException

        ''' <summary>
        ''' Both fields stay Nothing for the constructors that take only a message, which makes
        ''' Message fall back to the base text.
        ''' </summary>
        Private _table As Table
        Private _column As TableColumn

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' The data source given here is stored as the table, so Message names its alias just as
        ''' the Table constructors do.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As System.Exception, ByVal table As DataSource, ByVal column As TableColumn)
            MyBase.New(message, innerException)
            _table = table
            _column = column
        End Sub

        Public Sub New(ByVal message As String, ByVal table As Table)
            MyBase.New(message, table)
            _table = table
        End Sub

        Public Sub New(ByVal message As String, ByVal table As Table, ByVal column As TableColumn)
            MyBase.New(message, table)
            _table = table
            _column = column
        End Sub

        ''' <summary>
        ''' The text depends on what was captured: with no table it is the base message; with a
        ''' table alone that table's alias is appended; with both a table and a column the given
        ''' message is replaced entirely, e.g. column Id on table Orders gives "Attempted to add
        ''' duplicate column [Id] to the data source: Orders."
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                If _table Is Nothing Then
                    Return MyBase.Message
                End If

                If _column Is Nothing Then
                    Return MyBase.Message & _
                           "Data source name: " & _
                           _table.AliasName & _
                           "."
                Else
                    Return "Attempted to add duplicate column [" & _
                           _column.Name & _
                           "] to the data source: " & _
                           _table.AliasName & _
                           "."
                End If
            End Get
        End Property

    End Class

    <Serializable()> Public Class ColumnNameException
        Inherits FormatTableException

        Private _column As TableColumn

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Restores the column written by GetObjectData, so the key must match the one used there.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal s As StreamingContext)
            MyBase.New(info, s)
            Me._column = CType(info.GetValue("column", GetType(TableColumn)), TableColumn)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal column As TableColumn)
            MyBase.New(message)
            _column = column
        End Sub


        Public Overrides ReadOnly Property Message() As String
            Get
                Return MyBase.Message
            End Get
        End Property

        Public ReadOnly Property Column() As TableColumn
            Get
                Return _column
            End Get
        End Property

        ''' <summary>
        ''' Adds the column after the base data so that deserialization through the protected
        ''' constructor can find it.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("column", _column, GetType(TableColumn))
        End Sub

    End Class

End Namespace
