''' <summary>
''' Exception raised when a column is added to a table that already has it. It stores the table and,
''' optionally, the column. The constructors fill those two fields in different combinations, and
''' Message chooses its wording from which of them are set.
''' </summary>
<Serializable()> _
Public Class ColumnExistsException
    Inherits FormatTableException

    Private _table As Table
    Private _column As TableColumn

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Sub New(ByVal message As String, ByVal innerException As Exception, _
            ByVal table As DataTable, ByVal column As TableColumn)
        MyBase.New(message, innerException)
        ' TryCast leaves _table as Nothing when the DataTable is not a Table, so Message then
        ' returns only the supplied message even though a column was given.
        _table = TryCast(CObj(table), Table)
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
    ''' Without a table, the supplied message is returned. With a table but no column, the alias is
    ''' appended. With both, a fixed duplicate-column message replaces the supplied one.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get

            If _table Is Nothing Then
                Return MyBase.Message
            ElseIf _column Is Nothing Then
                ' The alias is joined straight onto the message with no separator, so "Bad
                ' column." becomes "Bad column.Data source name: X.".
                Return MyBase.Message & "Data source name: " & _table.AliasName & "."
            Else
                Return "Attempted to add duplicate column [" & _column.Name & "] to the data source: " & _table.AliasName & "."
            End If


        End Get
    End Property
End Class
