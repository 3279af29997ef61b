' Holds a table of string cells loaded row by row, together with optional header names, column
' objects, links to lookup tables and validation errors. Cells are kept as a list of rows.
' TableColumn addresses one column of its owning Table by index, reading and writing through
' Table.Cell, and can enumerate that column from top to bottom. Errors are kept one per cell:
' AddError attaches further rule checks to an existing error, and RemoveError drops every error
' whose cell a Correction covers. RowInSource and RowInTable convert between table rows and source
' lines, allowing for the header line and skipped rows.
Imports System.Xml.Serialization

Public MustInherit Class Table

    Private _header() As String

    Private _columns As New List(Of TableColumn)
    ''' <summary>
    ''' Outer index is the row and inner index is the column. The list is Nothing until the first
    ''' AddRow or Reset, and Flush sets it back to Nothing.
    ''' </summary>
    Private matrix As List(Of List(Of String))
    Private _links As List(Of DataLink)

    ''' <summary>
    ''' Holds one entry per row and column pair; AddError merges later failed checks into the
    ''' existing entry.
    ''' </summary>
    Private _errors As New List(Of DataError)

    Private _schema As FlatFileSchema

    ''' <summary>
    ''' Every helper that touches this list creates it on demand, so SortedChecks never returns
    ''' Nothing. CountChecks reports 0 without creating it.
    ''' </summary>
    Private _sorted_checks As List(Of IDataRule)

    Public Event Validated As EventHandler(Of FileValidatedEventArgs)
    Public Event Validating As EventHandler

    <XmlAttribute("Alias")> Private _alias As String

    Friend MustOverride Function ReplaceLine(ByVal line As String, ByVal row As Integer) As String

    ''' <summary>
    ''' Matches are collected into a separate list first, because removing from _errors while
    ''' enumerating it would invalidate the enumerator.
    ''' </summary>
    Public Sub RemoveError(ByVal correction As Correction)

        Dim de As DataError

        Dim al_remove As New List(Of DataError)

        For Each de In _errors
            If correction.ContainsCell(de.Row, de.Column) Then
                al_remove.Add(de)

            End If
        Next

        For Each de In al_remove
            _errors.Remove(de)
        Next


    End Sub

    Private _HasHeader As Boolean
    Public Property HasHeader() As Boolean

        Get
            Return _HasHeader
        End Get
        Set(ByVal Value As Boolean)
            _HasHeader = Value
        End Set
    End Property

    Private _SkipRows As Integer = 0
    Public Property SkipRows() As Integer
        Get
            Return _SkipRows
        End Get
        Set(ByVal Value As Integer)
            _SkipRows = Value
        End Set
    End Property

    ''' <summary>
    ''' Indexes the header array directly, so it throws when no header is set or the index lies
    ''' outside the array.
    ''' </summary>
    Public Property Header(ByVal index As Integer) As String
        Get
            Dim headerValue As String = _header(index)
            Return headerValue
        End Get
        Set(ByVal Value As String)
            _header(index) = Value
        End Set

    End Property
    ''' <summary>
    ''' Returns a new list copied from the header, or an empty list when there is no header. Changes
    ''' to the result do not alter the table.
    ''' </summary>
    Public ReadOnly Property Header() As ICollection(Of String)

        Get
            Dim columns As ICollection(Of String) = New List(Of String)
            Dim column As String
            If Me._header Is Nothing Then
                Return columns
            Else

                For Each column In Me._header
                    columns.Add(column)
                Next

                Return columns

            End If

        End Get
    End Property
    ''' <summary>
    ''' A list that is Nothing also counts as valid.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Not _errors Is Nothing AndAlso _errors.Count <> 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list, so callers see later additions. ClearErrors replaces the list, so a
    ''' reference taken earlier keeps the old errors.
    ''' </summary>
    Public ReadOnly Property Errors() As ICollection(Of DataError)
        Get
            Return Me._errors
        End Get
    End Property

    Protected Sub ClearSortedChecks()
        If _sorted_checks Is Nothing Then
            _sorted_checks = New List(Of IDataRule)
        Else
            Me._sorted_checks.Clear()
        End If


    End Sub
    Protected Sub AddCheckToSorted(ByVal rule As IDataRule)
        If _sorted_checks Is Nothing Then
            _sorted_checks = New List(Of IDataRule)
        End If

        Me._sorted_checks.Add(rule)

    End Sub

    ''' <summary>
    ''' List.Sort uses the default comparer, so each rule must be comparable or Sort throws
    ''' InvalidOperationException.
    ''' </summary>
    Protected Sub SortSortedChecks()
        If _sorted_checks Is Nothing Then
            _sorted_checks = New List(Of IDataRule)
        End If

        Me._sorted_checks.Sort()
    End Sub

    Protected ReadOnly Property SortedChecks() As IEnumerable(Of IDataRule)
        Get
            If Me._sorted_checks Is Nothing Then
                _sorted_checks = New List(Of IDataRule)
            End If

            Return Me._sorted_checks
        End Get

    End Property

    Public Sub ClearErrors()
        Me._errors = New List(Of DataError)


    End Sub


    ''' <summary>
    ''' Created empty on first access, so callers can add links straight away.
    ''' </summary>
    Public ReadOnly Property Links() As IList(Of DataLink)
        Get
            If Me._links Is Nothing Then
                Me._links = New List(Of DataLink)
            End If
            Return Me._links
        End Get
    End Property

    Public Property Schema() As FlatFileSchema
        Get
            Return Me._schema
        End Get
        Set(ByVal Value As FlatFileSchema)
            Me._schema = Value
        End Set
    End Property

    Public Sub ChangeSchema(ByVal schema As FlatFileSchema)
        Me._schema = schema

    End Sub

    Protected Sub OnValidated(ByVal e As FileValidatedEventArgs)

        RaiseEvent Validated(Me, e)

    End Sub

    Protected Sub OnValidating(ByVal e As EventArgs)
        RaiseEvent Validating(Me, e)

    End Sub


    ''' <summary>
    ''' Any value containing a dot is rejected; FullName joins alias and column name with a dot.
    ''' Nothing passes, because Like treats it as an empty string.
    ''' </summary>
    Public Property AliasName() As String
        Get
            Return _alias
        End Get
        Set(ByVal value As String)
            If value Like "*.*" Then
                Throw New TableNameException("Failed to assign name to the table as it contains invalid characters: " & value)
            End If
            _alias = value
        End Set
    End Property

    Public Overridable ReadOnly Property Column(ByVal index As Integer) As TableColumn
        Get
            Return _columns(index)

        End Get
    End Property

    Public ReadOnly Property CountChecks() As Integer
        Get
            If _sorted_checks IsNot Nothing Then
                Return _sorted_checks.Count
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Matches by reference, not by alias or content.
    ''' </summary>
    Public Function LinkExists(ByVal lookup As DataTable) As Boolean
        If _links Is Nothing Then Return False

        For Each link As DataLink In _links
            If lookup Is link.Lookup Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Searches the column objects, not the header names, ignoring case. A null or empty name is
    ''' never found.
    ''' </summary>
    Public Function ColumnExists(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) Then Return False

        For Each col As TableColumn In Me.SourceColumns
            If UCase(col.Name) = UCase(name) Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns the first column whose name matches without regard to case. Unnamed columns are
    ''' skipped, and Nothing is returned when none match.
    ''' </summary>
    Public Overridable ReadOnly Property Column(ByVal name As String) As TableColumn
        Get

            For Each tc As TableColumn In SourceColumns
                If tc.Name IsNot Nothing AndAlso tc.Name.ToUpper = name.ToUpper Then Return tc

            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Each value is trimmed into a new array sized to the collection. A null or empty value throws
    ''' FormatTableException reporting row 1. The old header then stays in place, because _header is
    ''' assigned only after the loop.
    ''' </summary>
    Public Sub SetHeader(ByVal values As ICollection(Of String))
        If values Is Nothing Then
            Me._header = Nothing
        Else
            Dim columns(values.Count - 1) As String
            Dim i As Integer

            For Each h As String In values
                If String.IsNullOrEmpty(h) Then Throw New FormatTableException("All header names should not be blank.", Me, 1)
                columns(i) = h.Trim()
                i += 1

            Next

            Me._header = columns
        End If

    End Sub

    ''' <summary>
    ''' Copies the cells into a new list, so later changes to the caller's collection do not reach
    ''' the table. Rows may differ in length.
    ''' </summary>
    Public Sub AddRow(ByVal row As ICollection(Of String))
        If Me.matrix Is Nothing Then Me.matrix = New Generic.List(Of Generic.List(Of String))

        Dim newRow As New List(Of String)
        Dim cell As String
        For Each cell In row
            newRow.Add(cell)
        Next
        Me.matrix.Add(newRow)
    End Sub

    Public ReadOnly Property Rows() As Integer
        Get
            If Not Me.matrix Is Nothing Then
                Return Me.matrix.Count
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property SourceColumns() As ICollection(Of TableColumn)
        Get
            Return Me._columns
        End Get
    End Property

    ''' <summary>
    ''' Counts only the first row's cells; with no rows it returns 0.
    ''' </summary>
    Public ReadOnly Property ColumnsCount() As Integer
        Get
            If Not Me.matrix Is Nothing Then
                If Me.matrix.Count > 0 Then
                    Return Me.matrix.Item(0).Count()
                Else : Return 0
                End If
            Else : Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Searches the header, not SourceColumns, ignoring case. With header Id, Name, the name NAME
    ''' gives 1. It returns -1 with no header or no match. Empty names and names containing a dot
    ''' throw even before the header is checked.
    ''' </summary>
    Public ReadOnly Property ColumnIndex(ByVal name As String) As Integer
        Get

            If String.IsNullOrEmpty(name) Then Throw New ArgumentException("Column name can not be an empty string", "name")
            If name Like "*.*" Then Throw New ArgumentException("ColumnName argument should not contain dots", "name")

            Dim index As Integer = 0

            If Me._header Is Nothing Then Return -1

            For Each col As String In Me._header
                If col.ToUpper() = name.ToUpper Then
                    Return index
                End If

                index = index + 1

            Next

            Return -1
        End Get

    End Property

    ''' <summary>
    ''' An out-of-range row or column is logged with both indexes and then rethrown to the caller.
    ''' </summary>
    Public Property Cell(ByVal row As Integer, ByVal column As Integer) As String

        Get

            Try

                Return Me.matrix(row)(column)
            Catch ex As ArgumentOutOfRangeException

                GlobalErr.logger.LogError("Column Index = " & column & " is out of bounds for RowIndex= " & row, "Table.Cell")
                Throw
            End Try
        End Get
        Set(ByVal value As String)
            Try
                Me.matrix(row)(column) = value
            Catch ex As ArgumentOutOfRangeException
                GlobalErr.logger.LogError("Column Index = " & column & " is out of bounds for RowIndex= " & row, "Table.Cell")
                Throw
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Columns are matched with the TableColumn = operator: by name ignoring case when both have
    ''' one, otherwise by equal non-negative index. The first error with the same row and column
    ''' gets the check added and the method returns. Otherwise a new error records the action,
    ''' column, row, value and check.
    ''' </summary>
    Public Sub AddError(ByVal column As TableColumn, ByVal row As Integer, ByVal action As RowAction, ByVal value As String, ByVal check As IDataRule)


        For Each de As DataError In Me._errors

            If de.Row = row AndAlso DirectCast(de.Column, TableColumn) = column Then
                'Found the row with the same field error

                de.AddCheck(check)
                Exit Sub
            End If
        Next

        Dim newError As New DataError

        newError.Action = action
        newError.Column = column
        newError.Row = row
        newError.Value = value
        newError.AddCheck(check)

        Me._errors.Add(newError)

    End Sub

    Public Overridable Function RowInSource(ByVal rowInTable As Integer) As Integer
        Dim line As Integer = rowInTable

        If Me.HasHeader Then line = line + 1

        If SkipRows > 0 Then
            Return line + SkipRows
        Else : Return line
        End If
    End Function

    Public Function RowInTable(ByVal rowInSource As Integer) As Integer

        Dim line As Integer = rowInSource

        If Me.HasHeader Then line = line - 1

        If SkipRows > 0 Then
            Return line - SkipRows
        Else : Return line
        End If


    End Function

    ''' <summary>
    ''' Empties and drops the rows, so Rows and ColumnsCount report 0 and the next AddRow starts a
    ''' new list.
    ''' </summary>
    Public Overridable Sub Flush()

        If Not matrix Is Nothing Then matrix.Clear()

        matrix = Nothing

    End Sub

    ''' <summary>
    ''' Unlike Flush, keeps the row list and leaves it empty rather than Nothing.
    ''' </summary>
    Public Sub Reset()
        If matrix IsNot Nothing Then
            matrix.Clear()
        Else
            matrix = New List(Of Generic.List(Of String))
        End If
    End Sub

End Class

''' <summary>
''' Column view into a Table. Cells are reached through the column's Index, and both name and index
''' take part in equality.
''' </summary>
Public Class TableColumn
    Implements IComparable

    Public Event Validating As EventHandler
    Public Event Validated As EventHandler(Of ColumnValidatedEventArgs)

    Private _table As Table
    Private _name As String
    Private _required As Boolean
    ''' <summary>
    ''' -1 means no position; the Index property stores any negative value as -1.
    ''' </summary>
    Private _index As Integer = -1

    Sub New(ByVal table As Table, ByVal index As Integer)
        MyBase.New()
        _index = index
        _table = table
    End Sub

    ''' <summary>
    ''' Splits a possibly qualified name into alias and column name. An alias selects another table
    ''' from the parent's schema; without one the parent is used. An existing column of that name is
    ''' returned, otherwise a new named column is added. With no name, a column is added by index
    ''' instead.
    ''' </summary>
    Public Overloads Shared Function Create(ByVal parent As DataTable, ByVal fullName As String, _
                                            ByVal index As Integer) As DataColumn

        If parent Is Nothing Then Throw New ArgumentException("Parent data source must be provided to create a column.", "parent")
        Dim name As String
        Dim tableAlias As String
        If Not String.IsNullOrEmpty(fullName) Then
            tableAlias = DataTable.GetFileAlias(fullName)
            name = DataColumn.GetColumnName(fullName)
        Else
            tableAlias = Nothing
            name = Nothing
        End If

        Dim tbl As DataTable

        If String.IsNullOrEmpty(tableAlias) Then
            tbl = parent
        Else
            tbl = parent.Schema.Item(tableAlias)
        End If

        If Not String.IsNullOrEmpty(fullName) Then
            If Not tbl.ColumnExists(name) Then
                Return tbl.AddColumn(name)
            Else
                Return tbl.Column(name)

            End If
        Else
            Return tbl.AddColumn(index)
        End If


    End Function

    Sub New(ByVal table As Table, ByVal name As String)
        MyBase.New()
        _name = name
        _table = table
    End Sub

    Protected Overridable Sub OnValidating(ByVal e As EventArgs)

        RaiseEvent Validating(Me, e)

    End Sub

    Protected Overridable Sub OnValidated(ByVal e As ColumnValidatedEventArgs)
        RaiseEvent Validated(Me, e)
    End Sub

    Public Property Required() As Boolean
        Get
            Return _required
        End Get
        Set(ByVal Value As Boolean)
            _required = Value
        End Set
    End Property

    ''' <summary>
    ''' The argument is the row; the column position comes from this column's own Index, passed to
    ''' Table.Cell.
    ''' </summary>
    Default Public Overridable Property Cell(ByVal index As Integer) As String
        Get
            Return Me._table.Cell(index, Me._index)

        End Get
        Set(ByVal value As String)
            Me._table.Cell(index, Me._index) = value
        End Set
    End Property

    Public ReadOnly Property Cells() As IEnumerable(Of String)
        Get
            Return New MyEnumerator(Me)
        End Get
    End Property

    ''' <summary>
    ''' Walks row indexes 0 to Rows - 1 of the owning table and returns the cell at each. Every call
    ''' to Cells creates a fresh instance, which serves as its own enumerator.
    ''' </summary>
    Private Class MyEnumerator
        Implements IEnumerator(Of String)
        Implements IEnumerable(Of String)

        Private _col As TableColumn
        Private iIndex As Integer = -1
        Private iCount As Integer

        Public Sub New(ByVal col As TableColumn)

            _col = col
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return _col.Cell(Me.iIndex)
            End Get
        End Property

        ''' <summary>
        ''' iCount holds the last row index and is read from the table while it is still 0. For 3
        ''' rows, iCount becomes 2, and MoveNext yields indexes 0, 1 and 2 before returning False.
        ''' With no rows, iCount is -1 and the first call returns False.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If Me.iCount = 0 Then
                Me.iCount = _col.Table.Rows() - 1
            End If

            If iIndex < iCount Then
                iIndex += 1
                Return True
            Else
                Return False
            End If


        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            iIndex = -1
        End Sub

        Private ReadOnly Property System_Collections_Generic_IEnumerator_String_Current() As String Implements System.Collections.Generic.IEnumerator(Of String).Current
            Get
                Return _col.Cell(Me.iIndex)
            End Get
        End Property

        ' Implement IDisposable.
        ' Do not make this method Overridable.
        ' A derived class should not be able to override this method.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' This object will be cleaned up by the Dispose method.
            ' Therefore, you should call GC.SupressFinalize to
            ' take this object off the finalization queue
            ' and prevent finalization code for this object
            ' from executing a second time.
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then

                If disposing Then

                End If

            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Private disposedValue As Boolean ' To detect redundant calls


#End Region


        Public Function GetEnumerator() As IEnumerator(Of System.String) Implements IEnumerable(Of System.String).GetEnumerator
            Return Me
        End Function

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me

        End Function
    End Class

    Public Property Table() As Table
        Get
            Return _table
        End Get
        Set(ByVal Value As Table)
            _table = Value
        End Set
    End Property

    ''' <summary>
    ''' List.Remove matches through the overridden Equals. It therefore removes the first column
    ''' equal to this one by name or index, which is not necessarily this instance.
    ''' </summary>
    Public Sub Remove()
        _table.SourceColumns.Remove(Me)
    End Sub

    Public Property Index() As Integer
        Get
            If Me._index >= 0 Then
                Return Me._index
            Else : Return -1
            End If
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                _index = -1

            Else : _index = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Orders by Index only, so columns without a position (-1) sort first; a non-column argument
    ''' throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Dim to_column As TableColumn = TryCast(obj, TableColumn)

        If to_column Is Nothing Then
            Throw New ArgumentException("CompareTo function in the TableColumn class only accepts objects of same type.", "obj")
        ElseIf Me.Index > to_column.Index Then
            Return 1

        ElseIf to_column.Index = Me.Index Then

            Return 0

        Else : Return -1

        End If

    End Function

    ''' <summary>
    ''' Delegates to the = operator after a type check, so a non-column or Nothing gives False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim column As TableColumn = TryCast(obj, TableColumn)

        Return Not column Is Nothing AndAlso Me = column
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' A named column can equal an unnamed one by index while named columns compare only by
        ' name, so no field of the column can be hashed consistently with equality.
        Return 0
    End Function

    Public Shared Operator <>(ByVal col1 As TableColumn, ByVal col2 As TableColumn) As Boolean
        Return Not (col1 = col2)
    End Operator

    ''' <summary>
    ''' When both names are set, they are compared ignoring case and the indexes are ignored.
    ''' Otherwise both indexes must be non-negative and equal. A column named Id at index 0 equals
    ''' an unnamed column at index 0, but two unnamed columns at -1 are not equal.
    ''' </summary>
    Public Shared Operator =(ByVal col1 As TableColumn, ByVal col2 As TableColumn) As Boolean

        If Not String.IsNullOrEmpty(col1.Name) AndAlso Not String.IsNullOrEmpty(col2.Name) Then
            Return UCase(col1.Name) = UCase(col2.Name)
        Else
            Return col1.Index >= 0 AndAlso col2.Index >= 0 AndAlso col1.Index = col2.Index
        End If
    End Operator


    ''' <summary>
    ''' Compares positions only; names play no part.
    ''' </summary>
    Public Shared Operator <(ByVal column1 As TableColumn, ByVal column2 As TableColumn) As Boolean

        If column1 Is Nothing Then
            Throw New ArgumentException("Parameter is null.", "column1")
        ElseIf column2 Is Nothing Then
            Throw New ArgumentException("Parameter is null.", "column2")
        Else
            Return column1.Index < column2.Index

        End If

    End Operator

    Public Shared Operator >(ByVal column1 As TableColumn, ByVal column2 As TableColumn) As Boolean

        Return column1.Index > column2.Index

    End Operator


    ''' <summary>
    ''' Inverse view of the same flag that Required sets.
    ''' </summary>
    Public Overridable Property AllowBlankValues() As Boolean
        Get
            Return Not _required

        End Get
        Set(ByVal Value As Boolean)

            _required = Not Value
        End Set
    End Property


    ''' <summary>
    ''' Brackets both parts when either the alias or the column name contains a space. Alias Sales
    ''' with column Unit Price gives [Sales].[Unit Price], and with column Price gives Sales.Price.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            If Me._table Is Nothing Then Return Nothing

            If (Me._table.AliasName Like "* *") Or Me.Name Like "* *" Then
                'Display table alias and column name in brackets
                Return "[" & _table.AliasName & "].[" & Me.Name & "]"
            Else
                Return _table.AliasName & "." & Me.Name

            End If

        End Get
    End Property

    ''' <summary>
    ''' Brackets only names containing a space, so Unit Price becomes [Unit Price] in the INSERT
    ''' column list.
    ''' </summary>
    Protected Friend Shared Function ProperFieldName(ByVal name As String) As String

        If name Like "* *" Then

            Return "[" & name & "]"

        Else
            Return name
        End If


    End Function

    ''' <summary>
    ''' A new name that differs only in case returns early and keeps the old spelling. Any other
    ''' name must not already belong to a column of the table, compared without case. Empty or
    ''' Nothing names throw.
    ''' </summary>
    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal Value As String)
            If Not String.IsNullOrEmpty(Value) Then

                If UCase(Me.Name) = UCase(Value) Then Return

                If Not Me._table Is Nothing AndAlso Me._table.ColumnExists(Value) Then
                    Throw New ColumnExistsException("Column name is already used for other column: " & Value & ".", Me.Table, Me.Table.Column(Value))
                End If
                Me._name = Value
            Else : Throw New ArgumentException("Can not set column name to empty string", "value")
            End If

        End Set
    End Property

End Class
