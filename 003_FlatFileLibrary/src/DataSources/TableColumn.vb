' A column of a Table, identified by name or by position. It reads and writes cells through the
' table using its index, and raises Validating and Validated events. Equality compares names
' without regard to case and falls back to index; ordering goes by index. Create resolves a name
' that may carry an alias to a column of the matching data source, reusing an existing column
' where possible. Cells walks the column's value in every row.
Namespace DataSources
Public Class TableColumn
    Implements IComparable

    ''' <summary>
    ''' No name is set, so equality with another column relies on both having the same non-negative
    ''' index.
    ''' </summary>
    Public Sub New(ByVal table As Table, ByVal index As Integer)
        _index = index
        Me._table = table
    End Sub

    ''' <summary>
    ''' Splits the full name into alias and column name. Without an alias the parent source is used;
    ''' with one, the source is looked up in the parent's Schema. An existing column of that name is
    ''' reused, otherwise a new one is made. An empty fullName builds a column by position instead.
    ''' </summary>
    Public Shared Function Create(ByVal parent As DataSource, ByVal fullName As String, ByVal index As Integer) As DataColumn
        If parent Is Nothing Then
            Throw New ArgumentException("Parent data source must be provided to create a column.", "parent")
        End If
        Dim alias_name As String
        Dim col_name As String
        If Not String.IsNullOrEmpty(fullName) Then
            alias_name = DataSource.GetFileAlias(fullName)
            col_name = DataColumn.GetColumnName(fullName)
        Else
            alias_name = Nothing
            col_name = Nothing
        End If
        Dim source As DataSource
        If String.IsNullOrEmpty(alias_name) Then
            source = parent
        Else
            source = parent.Schema(alias_name)
        End If
        '------
        If Not String.IsNullOrEmpty(fullName) Then
            If Not source.ColumnExists(col_name) Then
                Return New DataColumn(source, col_name)
            Else
                Return source.Column(col_name)
            End If
        Else
            Return New DataColumn(source, index)
        End If
    End Function

    ''' <summary>
    ''' Assigns the field directly, so the empty-name and duplicate checks of the Name setter do not
    ''' run.
    ''' </summary>
    Public Sub New(ByVal table As Table, ByVal name As String)
        Me._name = name
        Me._table = table
    End Sub

    Public Event Validating As EventHandler
    Public Event Validated As EventHandler(Of ColumnValidatedEventArgs)
    Protected Friend Overridable Sub OnValidating(ByVal e As EventArgs)
        RaiseEvent Validating(Me, e)
    End Sub
    Protected Friend Overridable Sub OnValidated(ByVal e As ColumnValidatedEventArgs)
        RaiseEvent Validated(Me, e)
    End Sub

    Dim _required As Boolean
    Public Property Required() As Boolean
        Get
            Return _required
        End Get
        Set(ByVal value As Boolean)
            _required = value
        End Set
    End Property

    ''' <summary>
    ''' This value in the table
    ''' </summary>
    ''' <remarks>cell value for column</remarks>
    Default Public Overridable Property Cell(ByVal index As Integer) As String
        Get
            ' Reads through the table using this column's index. On an out-of-range index it
            ' traces an explanatory message and rethrows the original exception.
            Try
                Return _table.Cell(index, _index)
            Catch ex As ArgumentOutOfRangeException
                Dim msg As String
                ' The optional-column message is chosen only when the column has no position and
                ' is marked Exclude.
                If Me._index < 0 And Exclude Then
                    msg = "It seems that optional column " & Me.FullName & " is used in the data rule of other column, while it is not present in the file."
                Else
                    msg = "Index was out of range when calling cell " & index & " in " & Me.FullName & " column."
                End If
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, msg, "Error")
                Throw
            End Try
        End Get
        Set(ByVal value As String)
            _table.Cell(index, _index) = value
        End Set
    End Property
    ''' <summary>
    ''' This value in the table
    ''' </summary>
    ''' <remarks>cell value for column</remarks>
    Public ReadOnly Property Cells() As IEnumerable(Of String)
        Get
            ' Each call returns a fresh enumerator bound to this column.
            Return New MyEnumerator(Me)
        End Get
    End Property

    Dim _table As Table
    ''' <summary>
    ''' The column's rules, held here for DataColumn.Checks.
    ''' </summary>
    Protected _checks As AndChecksCollection
    Public Property Table() As Table
        Get
            Return _table
        End Get
        Set(ByVal value As Table)
            _table = value
        End Set
    End Property
    ''' <summary>
    ''' The column must belong to a table, since removal goes through the table's SourceColumns.
    ''' </summary>
    Public Overridable Sub Remove()
        _table.SourceColumns.Remove(Me)
    End Sub


    ''' <summary>
    ''' -1 means the column has no position in the row array.
    ''' </summary>
    Dim _index As Integer = -1
    ''' <summary>
    ''' The column new index (position in the row array)
    ''' </summary>
    Public Property Index() As Integer
        Get
            If _index < 0 Then
                Return -1
            End If
            Return _index
        End Get
        Set(ByVal value As Integer)
            ' Any negative value is stored as -1; for example, setting -5 leaves Index at -1.
            If value < 0 Then
                _index = -1
            Else
                _index = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Orders by Index, so columns without a position (-1) sort before all positioned ones.
    ''' Anything that is not a TableColumn, including Nothing, throws ArgumentException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim column As TableColumn = TryCast(obj, TableColumn)
        If column Is Nothing Then
            Throw New ArgumentException("CompareTo function in the TableColumn class only accepts objects of same type.", "obj")
        Else
            If Me.Index > column.Index Then
                Return 1
            ElseIf column.Index = Me.Index Then
                Return 0
            Else
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' Delegates to the = operator. Nothing or another type gives False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim col As TableColumn = TryCast(obj, TableColumn)
        If col Is Nothing Then
            Return False
        End If
        Return Me = col
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes the name ignoring case, matching the = operator; a column without a name hashes to 0.
        If String.IsNullOrEmpty(Name) Then
            Return 0
        End If
        Return UCase(Name).GetHashCode
    End Function

    Public Shared Operator <>(ByVal col1 As TableColumn, ByVal col2 As TableColumn) As Boolean
        Return Not col1 = col2
    End Operator
    ''' <summary>
    ''' Both operands must be non-null. When both have names, they are compared without regard to
    ''' case, so "amount" equals "AMOUNT". Otherwise the columns are equal only when both have the
    ''' same non-negative Index, so two unnamed columns without a position are not equal.
    ''' </summary>
    Public Shared Operator =(ByVal col1 As TableColumn, ByVal col2 As TableColumn) As Boolean
        If Not String.IsNullOrEmpty(col1.Name) AndAlso _
            Not String.IsNullOrEmpty(col2.Name) Then
            Return (UCase(col1.Name) = UCase(col2.Name))
        End If
        'Compare as having same name, but different object
        Return col1.Index >= 0 AndAlso col2.Index >= 0 AndAlso col1.Index = col2.Index
    End Operator
    ''' <summary>
    ''' Smaller is defined here as column appear earlier in the file, not the operator '<' works
    ''' </summary>
    ''' <param name="column1"></param>
    ''' <param name="column2"></param>
    Public Shared Operator <(ByVal column1 As TableColumn, ByVal column2 As TableColumn) As Boolean
        ' Compares positions only; Nothing on either side throws ArgumentException.
        If column1 Is Nothing Then Throw New ArgumentException("Parameter is null.", "column1")
        If column2 Is Nothing Then Throw New ArgumentException("Parameter is null.", "column2")
        Return column1.Index < column2.Index
    End Operator
    Public Shared Operator >(ByVal column1 As TableColumn, ByVal column2 As TableColumn) As Boolean
        ' Also True when both indexes are equal, for example both 3. Neither operand may be
        ' Nothing.
        Return column1.Index >= column2.Index
    End Operator


    ''' <summary>
    ''' The inverse view of Required over the same field, so setting one changes the other.
    ''' </summary>
    Public Overridable Property AllowBlankValues() As Boolean
        Get
            Return Not _required
        End Get
        Set(ByVal value As Boolean)
            _required = Not value
        End Set
    End Property


    Public ReadOnly Property FullName() As String
        Get
            ' Without a table there is no alias, so the result is Nothing.
            If _table Is Nothing Then
                Return Nothing
            End If
            ' Both parts are bracketed when either contains a space. For example, alias "My File"
            ' and name "Id" give "[My File].[Id]", while "src" and "Id" give "src.Id".
            If Me._table.AliasName Like "* *" Or _
                Me.Name Like "* *" Then
                Return "[" & _table.AliasName & "].[" & Name & "]"
            Else
                Return _table.AliasName & "." & Name
            End If

        End Get
    End Property

    ''' <summary>
    ''' You may need to use this to get a column name 
    ''' that can be used as a SQL phrase
    ''' </summary>
    ''' <returns>returns [colname] if there is <b>blank</b> in the name, <b>colname</b> other wise</returns>
    Protected Friend Shared Function ProperFieldName(ByVal name As String) As String
        ' For example, "First Name" gives "[First Name]" and "Id" stays "Id".
        If name Like "* *" Then   'Has White spaces in name
            Return "[" & name & "]"
        Else
            Return name
        End If
    End Function
    ''' <summary>
    ''' Name of the column as it appares in the file
    ''' </summary>
    Dim _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' Empty or Nothing throws ArgumentException. A name equal to the current one, ignoring
            ' case, is a no-op, so renaming "id" to "ID" keeps "id". A name already used in the
            ' table throws ColumnExistsException. Without a table, any non-empty name is accepted.
            If Not String.IsNullOrEmpty(value) Then
                If UCase(Me.Name) = UCase(value) Then
                    'We already have it
                Else
                    If Not Me._table Is Nothing AndAlso Me._table.ColumnExists(value) Then
                        Throw New ColumnExistsException("Column name is already used for other column: " & value & ".", Me.Table, _
                                                Table.Column(value))
                    Else
                        _name = value
                    End If
                End If
            Else
                Throw New ArgumentException("Can not set column name to empty string", "value")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Within this class it only affects which message Cell traces.
    ''' </summary>
    Dim _Exclude As Boolean = False
    ''' <summary>
    ''' When we pass a TableColumn to the data table, we will
    ''' not return this value, and if we try to get this value
    ''' it will throw an exception. so there is not this value in default
    ''' view.
    ''' </summary>
    Friend Property Exclude() As Boolean
        Get
            Return _Exclude
        End Get
        Set(ByVal value As Boolean)
            _Exclude = value
        End Set
    End Property

    ''' <summary>
    ''' The object serves as both the sequence and its enumerator, and GetEnumerator returns itself.
    ''' A second pass over the same Cells result therefore yields nothing unless Reset is called.
    ''' </summary>
    Private Class MyEnumerator
        Implements System.Collections.Generic.IEnumerator(Of String)
        Implements System.Collections.Generic.IEnumerable(Of String)

        Private _col As TableColumn
        Public Sub New(ByVal col As TableColumn)
            _col = col
        End Sub

        Private iIndex As Integer = -1
        Private iCount As Integer

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return _col(iIndex)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Reads the row count lazily on the first call. For example, 5 rows give iCount 4, and
            ' rows 0 to 4 are yielded. With one row, iCount stays 0, so it is simply re-read on
            ' each call; with no rows it becomes -1 and nothing is yielded.
            If iCount = 0 Then
                iCount = _col.Table.RowsCount - 1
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

        Private ReadOnly Property Current1() As String Implements System.Collections.Generic.IEnumerator(Of String).Current
            Get
                Return _col(iIndex)
            End Get
        End Property

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            ' Only marks the enumerator as disposed; there is nothing to release.
            Me.disposedValue = True
        End Sub

        ' Do not change. Put dispose code in Dispose(disposing), see above.
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of String) Implements System.Collections.Generic.IEnumerable(Of String).GetEnumerator
            Return Me
        End Function

        Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me
        End Function
    End Class

End Class
End Namespace
