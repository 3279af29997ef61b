' Holds one flat-file table in memory: header names, declared columns, rows of string cells,
' recorded validation errors, links and the rules used for checking. Rows arrive through AddRow
' and are read or changed through Cell, while SetHeader fills the header that ColumnIndexInHeader
' searches. Derived classes build an ordered rule list with ClearSortedChecks, AddCheckToSorted
' and SortSortedChecks. They fill in ValidateData and ReplaceLine and report failures through
' AddError, which IsValid and Errors then reflect. Name lookups on the header and on the columns
' ignore case.
Namespace DataSources


    Public MustInherit Class Table

#Region "Private Fields"
        ''' <summary>
        ''' Header names as trimmed by SetHeader; this is Nothing until a non-null collection is
        ''' given, and Header(index) cannot be used before then.
        ''' </summary>
        Private _header As String()
        Private _columns As New List(Of TableColumn)
        ''' <summary>
        ''' Row data, one inner list for each AddRow call; it is Nothing until the first AddRow or
        ''' Reset, and Clear sets it back to Nothing.
        ''' </summary>
        Private matrix As List(Of List(Of String))
        Private _links As List(Of DataLink)
        Private _errors As New List(Of DataError)
        Private _schema As FlatFileSchema
        ''' <summary>
        ''' Rule list built by derived classes; each member that writes or hands it out creates it
        ''' first when it is Nothing.
        ''' </summary>
        Private _sorted_checks As List(Of IDataRule)
#End Region

#Region "Public Events"
        Public Event Validated As EventHandler(Of SourceValidatedEventArgs)
#End Region

#Region "Private Events"
        Event Validating As EventHandler
#End Region

#Region "Public Subs"
        ''' <summary>
        ''' Function removes errors for column and row indexes described in correction 
        ''' </summary>
        Public Sub RemoveError(ByVal correction As IValueCorrection)
            ' Matching errors are gathered first and removed afterwards, because removing from
            ' _errors while enumerating it would throw InvalidOperationException.
            Dim er As DataError
            Dim lst As New List(Of DataError)
            For Each er In _errors
                If correction.ContainsCell(er.Row, er.Column) Then
                    lst.Add(er)
                End If
            Next

            For Each er In lst
                _errors.Remove(er)
            Next

        End Sub

#End Region

#Region "Public properties"

#Region "Header"
        ''' <summary>
        ''' The index must lie within the array set by SetHeader; the setter changes that slot
        ''' directly, without trimming or a blank check.
        ''' </summary>
        Public Property Header(ByVal index As Integer) As String
            Get
                Dim v As String = _header(index)
                Return v
            End Get
            Set(ByVal value As String)
                _header(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns a copy, so adding to it does not change the table's header; an empty list stands
        ''' for no header.
        ''' </summary>
        Public ReadOnly Property Header() As System.Collections.Generic.ICollection(Of String)
            Get
                Dim lst As ICollection(Of String) = New List(Of String)

                If _header Is Nothing Then
                    Return lst
                End If

                For Each Item As String In _header
                    lst.Add(Item)
                Next

                Return lst
            End Get
        End Property
#End Region

#Region "Is Valid"
        ''' <summary>
        ''' True when no errors are recorded; errors leave the list only through RemoveError or
        ''' ClearErrors.
        ''' </summary>
        Public ReadOnly Property IsValid() As Boolean
            Get
                If Not _errors Is Nothing Then
                    If _errors.Count <> 0 Then
                        Return False
                    End If

                End If
                Return True
            End Get
        End Property
#End Region

#Region "Error handling"
        ''' <summary>
        ''' Returns the live list, not a copy; ClearErrors swaps in a new list, so a reference taken
        ''' earlier keeps the old entries.
        ''' </summary>
        Public ReadOnly Property Errors() As ICollection(Of DataError)
            Get
                Return _errors
            End Get
        End Property
        ''' <summary>
        ''' Derived classes rebuild the rule list by clearing it, adding each rule and then sorting.
        ''' </summary>
        Protected Sub ClearSortedChecks()
            If _sorted_checks Is Nothing Then
                _sorted_checks = New List(Of IDataRule)
            Else
                _sorted_checks.Clear()
            End If

        End Sub
        Protected Sub AddCheckToSorted(ByVal rule As IDataRule)
            If _sorted_checks Is Nothing Then
                _sorted_checks = New List(Of IDataRule)
            End If

            _sorted_checks.Add(rule)

        End Sub
        Protected Sub SortSortedChecks()
            If _sorted_checks Is Nothing Then
                _sorted_checks = New List(Of IDataRule)
            End If

            ' List.Sort with no comparer uses the default comparer, so each rule must implement
            ' IComparable or the call throws InvalidOperationException.
            _sorted_checks.Sort()

        End Sub
        Protected ReadOnly Property SortedChecks() As IEnumerable(Of IDataRule)
            Get
                If _sorted_checks Is Nothing Then
                    _sorted_checks = New List(Of IDataRule)
                End If
                Return _sorted_checks
            End Get
        End Property
        ''' <summary>
        ''' Empty hook: derived classes put their checks here and report failures through AddError.
        ''' </summary>
        Protected Overridable Sub ValidateData()

        End Sub
        Public Sub ClearErrors()
            _errors = New List(Of DataError)
        End Sub
#End Region

#Region "Links"
        ''' <summary>
        ''' Created on first access, so callers can add links through the returned list.
        ''' </summary>
        Public ReadOnly Property Links() As IList(Of DataLink)
            Get
                If _links Is Nothing Then
                    _links = New List(Of DataLink)
                End If
                Return _links
            End Get
        End Property
#End Region

#Region "Schema"
        Public Property Schema() As FlatFileSchema
            Get

                Return _schema
            End Get
            Set(ByVal value As FlatFileSchema)
                _schema = value
            End Set
        End Property


        ''' <summary>
        ''' Has the same effect as assigning Schema.
        ''' </summary>
        Public Sub ChangeSchema(ByVal schema As FlatFileSchema)
            _schema = schema
        End Sub
#End Region

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Sub raises the Validated event.
        ''' </summary>
        ''' <param name="e">
        ''' Event arguments for Validated event.
        ''' </param>
        Protected Overloads Sub OnValidated(ByVal e As SourceValidatedEventArgs)
            RaiseEvent Validated(Me, e)
        End Sub

        ''' <summary>
        ''' Sub raises the Validating event.
        ''' </summary>
        ''' <param name="e">
        ''' Event arguments for Validating event.
        ''' </param>
        Protected Sub OnValidating(ByVal e As EventArgs)
            RaiseEvent Validating(Me, e)
        End Sub

#End Region

#Region "Public properties"
#Region "AliasName"
        Public Property AliasName() As String
            Get
                Return _alias
            End Get
            Set(ByVal value As String)

                ' Like "*.*" matches any text containing a period, so "orders.csv" is rejected and
                ' "orders" is accepted.
                If value Like "*.*" Then
                    Throw New TableNameException("Failed to assign name to the table as it contains " & _
                                                      "invalid characters: " & value)
                End If

                _alias = value
            End Set
        End Property
#End Region

#Region "Read only columns property"
        ''' <summary>
        ''' Indexes the declared columns, not row cells; an index outside SourceColumns throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Overridable Overloads ReadOnly Property Column(ByVal index As Integer) As TableColumn
            Get
                Return _columns(index)
            End Get
        End Property
#End Region

#Region "Rules - CountChecks (informational)"
        ''' <summary>
        ''' Counts the rule list only, so this stays 0 until a derived class first builds it.
        ''' </summary>
        Public ReadOnly Property CountChecks() As Integer
            Get
                If Not _sorted_checks Is Nothing Then
                    Return _sorted_checks.Count
                End If
                Return 0
            End Get
        End Property
#End Region
#End Region

#Region "Public utility functions"
#Region "LinkExists to the data source"
        Public Function LinkExists(ByVal lookup As DataSource) As Boolean
            ' Reads the field rather than Links, so no list is created just to answer False.
            If Me._links Is Nothing Then
                Return False
            End If

            Dim lk As DataLink

            For Each lk In _links
                ' Links match by alias through SameAliasWith, not by object identity.
                If lookup.SameAliasWith(lk.Lookup) Then
                    Return True
                End If
            Next


            Return False
        End Function
#End Region

#Region "Column name exists"

        Public Function ColumnExists(ByVal name As String) As Boolean
            ' Null or empty names never match; other names are compared in upper case, so "id"
            ' finds a column named "ID".
            If String.IsNullOrEmpty(name) Then
                Return False
            End If

            Dim f As TableColumn
            Dim sc As IEnumerator(Of TableColumn) = SourceColumns.GetEnumerator()
            Dim nm As String
            nm = UCase(name)

            Do While sc.MoveNext()
                f = sc.Current
                If UCase(f.Name) = nm Then
                    Return True
                End If
            Loop

            Return False
        End Function
#End Region

#Region "Column name"
        ''' <summary>
        ''' Returns the first declared column whose name matches while ignoring case, or Nothing
        ''' when none does.
        ''' </summary>
        Public Overridable Overloads ReadOnly Property Column(ByVal name As String) As TableColumn
            Get
                Dim f As TableColumn
                Dim sc As IEnumerator(Of TableColumn) = Me.SourceColumns.GetEnumerator

                Do While sc.MoveNext
                    f = sc.Current
                    If f.Name.ToUpper = name.ToUpper Then
                        Return f
                    End If
                Loop

                Return Nothing
            End Get
        End Property
#End Region
#End Region

#Region "Private Functions"

        Friend MustOverride Function ReplaceLine(ByVal line As String, ByVal row As Integer) As String

#End Region

#Region "Public data functions"
        Public Sub SetHeader(ByVal values As ICollection(Of String))
            If Not values Is Nothing Then
                ' Names go into a new array first, so a blank name throws before _header is
                ' touched and the previous header stays in place.
                Dim lst(values.Count - 1) As String
                Dim li As Integer
                Dim name As String
                Dim e As System.Collections.Generic.IEnumerator(Of String) = values.GetEnumerator

                Do While e.MoveNext
                    name = e.Current
                    If String.IsNullOrEmpty(name) Then
                        Throw New FormatTableException("All header names should not be blank.", Me, 1)

                    End If
                    ' Names are stored trimmed: {" Id ", "Name"} becomes {"Id", "Name"}.
                    lst(li) = name.Trim
                    li += 1
                Loop

                _header = lst
            Else
                ' A null collection removes the header, after which ColumnIndexInHeader returns
                ' -1.
                _header = Nothing

            End If

        End Sub

        Public Sub AddRow(ByVal row As ICollection(Of String))
            If matrix Is Nothing Then
                matrix = New List(Of List(Of String))
            End If

            ' Cells are copied into a new list, so later changes to the caller's collection do not
            ' reach the table; row lengths are not checked against the header.
            Dim lst As New List(Of String)
            Dim cel As String
            Dim e As IEnumerator(Of String) = row.GetEnumerator

            Do While e.MoveNext()
                cel = e.Current
                lst.Add(cel)
            Loop

            matrix.Add(lst)

        End Sub

        Public ReadOnly Property RowsCount() As Integer
            Get
                If Not matrix Is Nothing Then
                    Return matrix.Count
                End If
                Return 0
            End Get
        End Property

        Public ReadOnly Property SourceColumns() As System.Collections.Generic.ICollection(Of TableColumn)
            Get
                Return _columns
            End Get
        End Property


        ''' <summary>
        ''' The width comes from the first row only: if row 0 has 3 cells and row 1 has 5, the
        ''' result is 3.
        ''' </summary>
        Public ReadOnly Property ColumnsCount() As Integer
            Get
                If Not matrix Is Nothing Then
                    If matrix.Count > 0 Then
                        Return matrix(0).Count
                    End If
                End If
                Return 0
            End Get
        End Property

        Public ReadOnly Property ColumnIndexInHeader(ByVal name As String) As Integer
            Get
                ' Empty names and names containing a period are rejected before the header is
                ' consulted, so they throw even when no header is set.
                If String.IsNullOrEmpty(name) Then
                    Throw New ArgumentException("Column name can not be an empty string", "name")
                End If

                If name Like "*.*" Then
                    Throw New ArgumentException("ColumnName argument should not contain dots", "name")
                End If

                Dim sn As String
                Dim i As Integer = 0

                If _header Is Nothing Then
                    Return -1
                End If

                ' Returns the first position that matches while ignoring case: with the header
                ' {"Id", "Name"}, "NAME" gives 1 and "Code" gives -1.
                For Each sn In _header
                    If sn.ToUpper = name.ToUpper Then
                        Return i
                    End If
                    i += 1
                Next

                Return -1

            End Get
        End Property

        Public Property Cell(ByVal row As Integer, ByVal column As Integer) As String
            Get

                ' Out-of-range indexes are traced and rethrown with a bare Throw, which keeps the
                ' original stack trace; rows must first exist through AddRow or Reset.
                Try
                    Return matrix(row)(column)
                Catch ex As ArgumentOutOfRangeException
                    Trace.WriteLineIf(DefaultSwitch.TraceError, "Column Index = " & _
                                                                column & _
                                                                " is out of bounds for RowIndex= " & _
                                                                row, "Error")
                    Throw
                End Try

            End Get

            Set(ByVal value As String)

                Try
                    ' Writes in place; this cannot add a row or a cell beyond the current size.
                    matrix(row)(column) = value
                Catch ex As ArgumentOutOfRangeException
                    Trace.WriteLineIf(DefaultSwitch.TraceError, "Column Index = " & _
                                                              column & _
                                                              " is out of bounds for RowIndex= " & _
                                                              row, "Error")

                    Throw
                End Try

            End Set
        End Property

        Public Sub AddError(ByVal column As TableColumn, _
                            ByVal row As Integer, _
                            ByVal action As IRowAction, _
                            ByVal value As String, _
                            ByVal check As IDataRule)


            Dim de As DataError

            ' At most one DataError exists for each row and column. The column is compared by
            ' reference, and a repeat failure only adds the rule to the existing entry, which
            ' keeps its first value.
            For Each de In _errors
                If de.Row = row AndAlso de.Column Is column Then
                    de.AddCheck(check)
                    Return
                End If
            Next

            de = New DataError
            de.Column = column
            de.Row = row
            ' A null value is stored as an empty string.
            If value Is Nothing Then
                de.Value = ""
            Else
                de.Value = value
            End If

            de.AddCheck(check)
            _errors.Add(de)
            Return

        End Sub

        Public Overridable Sub Clear()

            ' Drops the rows entirely, so RowsCount becomes 0; the header, columns and errors are
            ' kept.
            If Not matrix Is Nothing Then
                matrix.Clear()
            End If
            matrix = Nothing

        End Sub

        Public Sub Reset()
            ' Unlike Clear, this leaves an empty row list in place rather than Nothing.
            If Not matrix Is Nothing Then
                matrix.Clear()
            Else
                matrix = New List(Of List(Of String))

            End If

        End Sub
#End Region


#Region "Private Subs"
        ''' <summary>
        ''' Backing field for AliasName, whose setter rejects names that contain a period.
        ''' </summary>
        <Xml.Serialization.XmlAttribute("Alias")> _
        Private _alias As String
#End Region

    End Class
End Namespace
