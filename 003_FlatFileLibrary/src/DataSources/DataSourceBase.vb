Imports System.Threading
Imports System.IO
Imports System
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports FlatFileLibrary.DataLinks
Imports Eval3
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports FlatFileLibrary.DataSources

Namespace DataSources
''' <summary>
''' Base for a table read from a flat file or an OLE DB source. It keeps the columns to load, the
''' expression columns, the corrections and the actions for each row. RunChecks drives the steps in
''' order: load, link, validate, save valid rows, clear. Subclasses supply SaveValid,
''' ApplyCorrections and SourceType.
''' </summary>
Public MustInherit Class DataSource
    Inherits Table
    Implements ICommentable, IHasXmlNode

#Region " Fields "
    Private _DataLoader As IDataLoader

    Private _columns_load As List(Of DataColumn) 'The columns that must be assigned with a value while loading from file

    'This is used for storing all row actions in a linear array. Indexing is done based on the start row of the table
    'When this is done, this way combinations of columns as validation rules are added to this list for being used 
    'in validation step. Specially useful for group columns or multiple column unique validations.
    Private _row_actions As List(Of List(Of IRowAction))

    Private _corrections As List(Of IValueCorrection)

    Private _expressions As List(Of ExpressionColumn)

    <System.Xml.Serialization.XmlAttribute("Lookup")> _
    Private _is_lookup As Boolean

    <System.Xml.Serialization.XmlElement("Comment")> Private _comment As String

#End Region

#Region " Events "
    Public Event Loading As EventHandler
    Public Event Loaded As EventHandler
#End Region

#Region " Properties "

    ''' <summary>
    ''' The loader object which is used to populate the rows of the table.
    ''' </summary>
    Public Property DataLoader() As IDataLoader
        Get
            Return _DataLoader
        End Get
        Set(ByVal value As IDataLoader)
            _DataLoader = value
        End Set
    End Property

#End Region

#Region " Constr. & Init. "

    ''' <summary>
    ''' Only the corrections and expressions lists are created here. _row_actions and _columns_load
    ''' stay Nothing until first used, which is why their accessors and RunChecks test for Nothing.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        SkipRows = 0

        _corrections = New List(Of IValueCorrection)
        _expressions = New List(Of ExpressionColumn)
    End Sub

    Protected Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
        Me.New() 'Calling the default initializing constructor which initializes collections
        If definition Is Nothing Then
            Throw New ArgumentException("Definition is not provided for FlatFile Initializer.", "definition")
        End If

        If schema Is Nothing Then
            Throw New ArgumentException("Schema is not provided  FlatFile Initializer.", "schema")
        End If

        Me.Schema = schema

        Dim path As XPathNavigator = definition.CreateNavigator
        Dim nav As XPathNavigator

        Me.AliasName = path.GetAttribute("Alias", "")
        ' Only the exact text "True" marks a lookup. "true" or "1" leave it False.
        Me.IsLookup = path.GetAttribute("Lookup", "") = "True"

        ' SaveTo takes precedence over RecordSaver. With neither attribute, rows go to a
        ' DummyRecordSaver.
        Dim SaveValidTo As String = path.GetAttribute("SaveTo", "")
        If Not String.IsNullOrEmpty(SaveValidTo) Then
            Me.ValidSaver = New FileRecordSaver(SaveValidTo, schema)
        Else
            Dim recordSaverName As String = path.GetAttribute("RecordSaver", "")
            If Not String.IsNullOrEmpty(recordSaverName) Then
                ' Only the name is kept here, and ValidSaver stays Nothing until Initiate looks
                ' the name up in Schema.RecordSavers.
                _record_saver_name = recordSaverName
            Else
                Me.ValidSaver = New DummyRecordSaver
            End If
        End If

        Dim column As TableColumn
        Dim columns As XPathNodeIterator
        ' Child elements are read in document order. Any element other than Columns, Expressions
        ' or Comment rejects the whole definition.
        If path.MoveToChild(XPathNodeType.Element) Then
            Do
                Select Case path.Name
                    Case "Columns"
                        columns = path.SelectChildren("Column", "")
                        For Each nav In columns
                            Try
                                ' A duplicate column name is reported as an XmlException, with the
                                ' original exception kept as inner exception.
                                column = DataColumnCreator.Create(Me, nav)
                            Catch ex As ColumnExistsException
                                Throw New XmlException("Column name duplication in Xml definition.", ex)
                            End Try
                            Me.AddColumn(column)
                        Next
                    Case "Expressions"
                        Dim expr As ExpressionColumn
                        Dim exprs As XPathNodeIterator = path.SelectChildren("Expression", "")

                        For Each exprNav As XPathNavigator In exprs
                            expr = New ExpressionColumn(exprNav, Me)
                            Me.AddExpression(expr)
                        Next
                    Case "Comment"
                        Me.Comment = path.Value
                    Case Else
                        Throw New XmlException("Node '" & path.Name & "' is not acceptable in the File node.")
                End Select
            Loop While path.MoveToNext(XPathNodeType.Element)
        End If
    End Sub
#End Region

#Region " Utility Methods "

    Public Overrides Function ToString() As String
        Return AliasName
    End Function

    ''' <summary>
    ''' Nothing when no schema is set. GetNode needs a schema to create its elements.
    ''' </summary>
    Friend ReadOnly Property Document() As XmlDocument
        Get
            If Schema IsNot Nothing Then
                Return Schema.Document
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Recomputes every expression column from the loaded rows.
    ''' </summary>
    Private Sub UpdateExpressionFields()
        For Each expr As ExpressionColumn In _expressions
            expr.PopulateValues()
        Next
    End Sub

    ''' <summary>
    ''' In case there are some unaccessible rows from the beginning of data, to be excluded from loading, this
    ''' property represents the numberr of such rows. 
    ''' </summary>
    ''' <remarks>This variable represents the number of such rows.</remarks>
    Public Property SkipRows() As Integer
        Get
            Return _SkipRows
        End Get
        Set(ByVal value As Integer)
            _SkipRows = value
        End Set
    End Property
    Private _SkipRows As Integer

    ''' <summary>
    ''' Represents whether this file contains a line of header? A header is a line no. 0 for data file (physically, not necessary
    ''' logically, it may come after some skipped rows.
    ''' </summary>
    ''' <remarks>This variable specifies whether there is an extra header.</remarks>
    Public Property HasHeader() As Boolean
        Get
            Return _HasHeader
        End Get
        Set(ByVal value As Boolean)
            _HasHeader = value
        End Set
    End Property
    Private _HasHeader As Boolean

    ''' <summary>
    ''' Returns the line number in source data file for a specific row. If row 0 is considered to be the first row
    ''' then this method returns the line number of the data.
    ''' </summary>
    ''' <param name="rowInTable">The row index we want its corresponding line number.</param>
    ''' <returns>The corresponding line number in the data source.</returns>
    Public Overridable Function RowInSource(ByVal rowInTable As Integer) As Integer
        Dim value As Integer = rowInTable
        If HasHeader Then
            value += 1
        End If
        ' A negative SkipRows is ignored rather than subtracted.
        If SkipRows > 0 Then
            Return value + SkipRows
        End If
        Return value
    End Function

    ''' <summary>
    ''' Returns the row number in the table for a specific row number in the data source. If row 0 is assumed to be a 
    ''' data row in a data source, this function returns the corresponding row index in the table. If the file has
    ''' any header and/or skips rows, this function takes this into account. In case the corresponding line in the 
    ''' source is not a data (or a skipped row, the returned value is invalid).
    ''' </summary>
    ''' <param name="rowInSource">The line if the source data for which we want the table row index.</param>
    ''' <returns>The corresponding row index in the file table. If the line corresponds to a skipped row, or the header, the returned is meaningless.</returns>
    Public Function RowInTable(ByVal rowInSource As Integer) As Integer
        Dim value As Integer = rowInSource
        If HasHeader Then
            value -= 1
        End If
        If SkipRows > 0 Then
            Return value - SkipRows
        End If
        Return value
    End Function

    ''' <summary>
    ''' The current row/line number that is going to be read from the data source. This is a zero based value, means the header has index 0.
    ''' </summary>
    ''' <remarks>This variable is used to modify the current line during the process of file reading.</remarks>
    Public Property CurrentRow() As Integer
        Get
            Return _current_row
        End Get
        Set(ByVal value As Integer)
            _current_row = value
        End Set
    End Property
    Private _current_row As Integer

#End Region

#Region " Load and Validate Files "

    ''' <summary>
    ''' Expressions are recomputed before Loaded is raised, so handlers already see derived values.
    ''' The event is raised with Me as sender, whatever sender was passed in.
    ''' </summary>
    Public Sub OnLoaded(ByVal sender As Object, ByVal e As EventArgs)
        UpdateExpressionFields()
        RaiseEvent Loaded(Me, e)
    End Sub

    Public Sub OnLoading(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Loading(Me, e)
    End Sub

    Public Sub AddCorrection(ByVal correction As IValueCorrection)
        _corrections.Add(correction)
    End Sub

    ''' <summary>
    ''' Lookup sources are never validated here; they are only read through links. The table is
    ''' cleared after saving, so its rows are gone once this returns.
    ''' </summary>
    Public Sub RunChecks(ByVal wait As AutoResetEvent)
        If Me.IsLookup Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "File - " & Me.AliasName & " is a lookup, so no validation is needed", "Info")
            Return
        End If
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Starting validation of file - " & Me.AliasName, "Info")

        Me.ClearErrors()
        ' Actions is Nothing until the first AddAction, and ClearActions calls Clear on it.
        If Me.Actions IsNot Nothing Then
            Me.ClearActions()
        End If

        'Load File
        Try
            ' Format and IO failures are traced and then rethrown unchanged. Other exceptions pass
            ' through without a trace.
            Me.Load(wait)

            'Load Links whether columns are loaded or not
            Me.LoadLinkColumns(wait)
        Catch ex As FormatTableException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to load the file due to wrong format in line." & ex.Message, "Error")
            Throw
        Catch ex As IOException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to load the file due to IO error." & ex.Message, "Error")
            Throw
        End Try

        Me.OnValidating(New EventArgs)
        Me.ClearSortedChecks()

        Dim rule As IDataRule
        ' AllColumns includes expression columns, so their checks run too. Excluded columns add no
        ' checks. The schema relays the progress events of the columns and rules, joined once.
        For Each column As DataColumn In Me.AllColumns
            If Not column.Exclude Then
                RemoveHandler column.Validating, AddressOf Schema.OnColumnValidating
                AddHandler column.Validating, AddressOf Schema.OnColumnValidating
                RemoveHandler column.Validated, AddressOf Schema.OnColumnValidated
                AddHandler column.Validated, AddressOf Schema.OnColumnValidated
                For Each rule In column.Checks
                    RemoveHandler rule.Evaluated, AddressOf Schema.OnRuleEvaluated
                    AddHandler rule.Evaluated, AddressOf Schema.OnRuleEvaluated
                    Me.AddCheckToSorted(rule)
                Next
            End If
        Next
        Me.SortSortedChecks()

        ' Each failure is wrapped with the column of the failing rule. A ValidationColumnException
        ' raised by a rule becomes a ValidationTableException for this table.
        For Each rule In Me.SortedChecks
            Try
                rule.Column.OnValidating(New EventArgs)
                rule.RunChecks(wait)
                rule.Column.OnValidated(New ColumnValidatedEventArgs(True))
            Catch ex As InterruptedException
                Throw New ValidationColumnException(rule.Column, ex)
            Catch ex As IOException
                Throw New ValidationColumnException(rule.Column, ex)
            Catch ex As XmlException
                Throw New ValidationColumnException(rule.Column, ex) 'If we need to skip filter rows, this exception should not happen
            Catch ex As ValidationColumnException
                Throw New ValidationTableException(Me, ex)
            Catch ex As DetailsConditionException
                Throw New ValidationColumnException(rule.Column, ex)
            End Try
        Next

        Dim checker As UniqueChecker
        ' AfterProcess of the unique checks runs only after every rule has gone over all rows.
        ' Rules of these two types must be UniqueChecker, or the cast throws InvalidCastException.
        For Each rule In Me.SortedChecks
            If rule.Type = DataRuleType.Unique OrElse rule.Type = DataRuleType.MultipleColumnUnique Then
                checker = CType(rule, UniqueChecker)
                checker.AfterProcess()
            End If
        Next


        Me.ClearSortedChecks()

        'Save valid data
        Me.SaveValid()

        'Clear FileTable
        Me.Clear()

        'Notify that file is validated
        Me.OnValidated(New SourceValidatedEventArgs(True))
    End Sub

    ''' <summary>
    ''' Returns the text before the first dot with square brackets removed. Example: "[A].[B]" gives
    ''' "A". A name without a dot gives Nothing.
    ''' </summary>
    Public Shared Function GetFileAlias(ByVal fullColumnName As String) As String
        If fullColumnName Like "*.*" Then
            Dim result As String = Left(fullColumnName, InStr(fullColumnName, ".") - 1)
            result = Replace(result, "[", "")
            result = Replace(result, "]", "")
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Values come in AllColumns order: source columns first, then expressions.
    ''' </summary>
    Public Function Row(ByVal lineNumber As Integer) As String()
        Dim currentValues As New List(Of String)
        For Each column As DataColumn In Me.AllColumns
            currentValues.Add(column(lineNumber))
        Next

        Dim result(currentValues.Count - 1) As String
        ' lineNumber is reused here as the array index, after all column values have been read.
        For lineNumber = 0 To currentValues.Count - 1
            result(lineNumber) = currentValues(lineNumber)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds a new list on each call: source columns first, then expressions. Every item in
    ''' SourceColumns must be a DataColumn, or the cast throws.
    ''' </summary>
    Public ReadOnly Property AllColumns() As IEnumerable(Of DataColumn)
        Get
            Dim columns As New List(Of DataColumn)
            Dim dc As DataColumn
            For Each col As TableColumn In Me.SourceColumns
                dc = CType(col, DataColumn)
                columns.Add(dc)
            Next

            For Each col As ExpressionColumn In Me.Expressions
                dc = col
                columns.Add(dc)
            Next
            Return columns

        End Get
    End Property

    ''' <summary>
    ''' Loads all links for other objects which are loaded from linked files as a column data.
    ''' </summary>
    Private Function LoadLinkColumns(ByVal wait As AutoResetEvent) As Boolean
        If Me.Links Is Nothing Then
            Return True
        End If

        For Each link As DataLink In Me.Links
            If Not link.Load(wait) Then
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Link was not loaded for files: " & link.Data.AliasName & "<->" & link.Lookup.AliasName, "Error")
                Return False
            End If
        Next

        'This step belongs to the file that has a link with another file as a lookup
        Return True
    End Function

    ''' <summary>
    ''' _row_actions must not be Nothing here, because Clear is called on it directly.
    ''' </summary>
    Public Sub ClearActions()
        For Each col As DataColumn In Me.AllColumns
            For Each rule As IDataRule In col.Checks
                If rule.Action IsNot Nothing Then
                    rule.Action.Reset()
                End If
            Next
        Next
        _row_actions.Clear()
    End Sub

    Public Sub ClearCorrections()
        If _corrections IsNot Nothing Then
            _corrections.Clear()
        End If
    End Sub


    Friend ReadOnly Property Actions() As List(Of List(Of IRowAction))
        Get
            Return _row_actions
        End Get
    End Property

    Friend ReadOnly Property Corrections() As List(Of IValueCorrection)
        Get
            Return _corrections
        End Get
    End Property

    ''' <summary>
    ''' Kept so Interrupted can poll the same event the loader was given.
    ''' </summary>
    Dim _stopProcess As AutoResetEvent
    Public Sub Load(ByVal wait As AutoResetEvent)
        _stopProcess = wait
        Me.Initiate()
        Me.DataLoader.Load(Me, wait) 'Each table loads by its own specific loader object which is stored in FileReader
    End Sub
    ''' <summary>
    ''' Every column is initiated before any column initiates its rules, so rules may rely on all
    ''' columns being ready. A saver name is resolved here and replaces the current ValidSaver.
    ''' </summary>
    Public Overridable Sub Initiate()
        For Each column As DataColumn In Me.SourceColumns
            column.Initiate()
        Next
        For Each column As DataColumn In Me.SourceColumns
            column.InitiateInRules()
        Next
        If Not String.IsNullOrEmpty(_record_saver_name) Then
            Me._valid_saver = Me.Schema.RecordSavers.Item(_record_saver_name)
        End If
    End Sub
    Public Sub Load(ByVal wait As AutoResetEvent, ByVal rows As Integer)
        _stopProcess = wait
        Me.Initiate()
        Me.DataLoader.Load(Me, wait, rows) 'Each table loads by its own specific loader object which is stored in FileReader
    End Sub

#End Region

    ''' <summary>
    ''' Determines whether a column with the specified name is among the columns to load.
    ''' </summary>
    ''' <param name="name">The name of the column, compared without regard to case.</param>
    Public Overridable Function ColumnForLoadExists(ByVal name As String) As Boolean
        ' Nothing and empty names return False. Names are compared without regard to case.
        If name Is Nothing Or name = "" Then
            Return False
        End If
        For Each col As DataColumn In Me.ColumnsToLoad
            If UCase(col.Name) = UCase(name) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' An expression column is removed only from the expression list. Any other column is removed
    ''' from both the source columns and the columns to load.
    ''' </summary>
    Public Sub Remove(ByVal column As DataColumn)
        Select Case column.ColumnType
            Case DataColumnType.Expression
                _expressions.Remove(CType(column, ExpressionColumn))
            Case Else
                Me.SourceColumns.Remove(column)
                If _columns_load IsNot Nothing Then
                    _columns_load.Remove(column)
                End If
        End Select

    End Sub

    Public Property IsLookup() As Boolean
        Get
            Return _is_lookup
        End Get
        Set(ByVal value As Boolean)
            _is_lookup = value
        End Set
    End Property

    ''' <summary>
    ''' The link is taken only when its Data source has this alias, compared without regard to case.
    ''' Otherwise it returns False and nothing changes. Both keys are initiated as the link is
    ''' added.
    ''' </summary>
    Public Function AddLink(ByVal link As DataLink) As Boolean
        If link Is Nothing Then
            Throw New ArgumentException("Link object should not be nothing.", "link")
        End If
        If Not Me.SameAliasWith(link.Data) Then
            Return False
        End If
        Me.Links.Add(link)
        link.ForeignKey.Initiate()
        link.PrimaryKey.Initiate()
        Return True
    End Function

    ''' <summary>
    ''' Duplicates are found by reference, so two distinct column objects with the same name are
    ''' both kept.
    ''' </summary>
    Public Overridable Sub AddColumnToLoad(ByVal item As DataColumn)
        If _columns_load Is Nothing Then
            _columns_load = New List(Of DataColumn)
        End If
        For Each col As DataColumn In _columns_load
            If col Is item Then
                Exit Sub
            End If
        Next
        _columns_load.Add(item)
    End Sub

    ''' <summary>
    ''' Adds a column to the source columns. A name already there, ignoring case, is refused with
    ''' ColumnExistsException.
    ''' </summary>
    Public Sub AddColumn(ByVal column As TableColumn)
        If ColumnExists(column.Name) Then
            Throw New ColumnExistsException("Column " & column.Name & " already exists in " & AliasName & ".", Me, column)
        End If
        SourceColumns.Add(column)
    End Sub

    Public Sub AddExpression(ByVal item As ExpressionColumn)
        If _expressions Is Nothing Then
            _expressions = New List(Of ExpressionColumn)
        End If
        _expressions.Add(item)
    End Sub

    ''' <summary>
    ''' The list must already exist, created by AddColumnToLoad or ColumnsToLoad.
    ''' </summary>
    Public Overridable Sub RemoveColumnToLoad(ByVal item As DataColumn)
        _columns_load.Remove(item)
    End Sub

    ''' <summary>
    ''' The list must already exist. Order comes from the DataColumn comparison.
    ''' </summary>
    Friend Sub ColumnsToLoadSort()
        _columns_load.Sort()
    End Sub

    Public Property Comment() As String Implements ICommentable.Comment
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the list on first access, so this never returns Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property ColumnsToLoad() As IEnumerable(Of DataColumn)
        Get
            If _columns_load Is Nothing Then
                _columns_load = New List(Of DataColumn)
            End If
            Return _columns_load
        End Get
    End Property

    ''' <summary>
    ''' Compares aliases without regard to case. Nothing never matches.
    ''' </summary>
    Public Function SameAliasWith(ByVal file As DataSource) As Boolean
        If file Is Nothing Then
            Return False
        End If
        Return UCase(Me.AliasName) = UCase(file.AliasName)
    End Function
    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode
    End Function

    ''' <summary>
    ''' Finds an expression by name without regard to case and returns Nothing if none matches. name
    ''' must not be Nothing.
    ''' </summary>
    Default Public ReadOnly Property Expression(ByVal name As String) As ExpressionColumn
        Get
            For Each expr As ExpressionColumn In _expressions
                If expr.Name.ToUpper = name.ToUpper Then
                    Return expr
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns all expressions for a data source.
    ''' </summary>
    Public ReadOnly Property Expressions() As IEnumerable(Of ExpressionColumn)
        Get
            Return _expressions
        End Get
    End Property

    ''' <summary>
    ''' An expression column takes precedence over a source column of the same name.
    ''' </summary>
    Public Shadows ReadOnly Property Column(ByVal name As String) As DataColumn
        Get
            If Me.Expression(name) Is Nothing Then
                Return CType(MyBase.Column(name), DataColumn)
            End If
            Return Me.Expression(name)
        End Get
    End Property

    Public Shadows ReadOnly Property Column(ByVal index As Integer) As DataColumn
        Get
            Return CType(MyBase.Column(index), DataColumn)
        End Get
    End Property

    Public Property ColumnToLoad(ByVal name As String) As DataColumn
        Get
            ' The list must already exist when this is read.
            For Each col As DataColumn In _columns_load
                If UCase(col.Name) = UCase(name) Then
                    Return col
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As DataColumn)
            ' Like the getter, this needs the list to exist already.
            For i As Integer = 0 To _columns_load.Count - 1
                If UCase(_columns_load(i).Name) = UCase(name) Then
                    _columns_load(i) = value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns the first link whose lookup has the same alias as lookup. lookup must not be
    ''' Nothing.
    ''' </summary>
    Public Function GetLink(ByVal lookup As DataSource) As DataLink
        For Each link As DataLink In Me.Links
            If lookup.SameAliasWith(link.Lookup) Then
                Return link
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' index must be within the action list. A row slot holding Nothing is left alone.
    ''' </summary>
    Public Sub SortActions(ByVal index As Integer)
        If _row_actions(index) IsNot Nothing Then
            _row_actions(index).Sort()
        End If
    End Sub

#Region " Properties "

    Private WithEvents _valid_saver As RecordSaver

    ''' <summary>
    ''' Assigning Nothing is ignored and keeps the previous saver. Assigning a saver also stores its
    ''' alias, so if that alias is not empty, Initiate replaces this saver with the schema's saver
    ''' of that name.
    ''' </summary>
    Public Property ValidSaver() As RecordSaver
        Get
            Return _valid_saver
        End Get
        Set(ByVal value As RecordSaver)
            If value Is Nothing Then
                Return 'In this case, we should decide whether data is going to be saved to database or file
            End If
            _record_saver_name = value.AliasName
            _valid_saver = value
        End Set
    End Property
    Private _record_saver_name As String
#End Region


#Region " Validation "
    Public MustOverride Sub SaveValid()

    ''' <summary>
    ''' Modifies values to be saves in the invalid records files.
    ''' </summary>
    Public MustOverride Sub ApplyCorrections()

    Public MustOverride ReadOnly Property SourceType() As SourceType

#End Region

    ''' <summary>
    ''' A row slot is added only when rowIndex equals the current count, so rows must arrive in
    ''' order. An index further ahead adds no slot and the action is dropped. A Nothing action only
    ''' reserves a Nothing slot, which HasActions(row) reports as False. Example: with 3 slots,
    ''' AddAction(Nothing, 3) adds slot 3, and a later AddAction(a, 3) turns it into a list holding
    ''' a.
    ''' </summary>
    Public Sub AddAction(ByVal action As IRowAction, ByVal rowIndex As Integer)
        If _row_actions Is Nothing Then
            _row_actions = New List(Of List(Of IRowAction))
        End If

        'If _row_actions(rowIndex) is the first action of its own type, then we have not defined this index of list.
        If _row_actions.Count = rowIndex Then
            If action Is Nothing Then
                _row_actions.Add(Nothing)
            Else
                _row_actions.Add(New List(Of IRowAction))
            End If
        End If

        If action Is Nothing Then
            Exit Sub
        End If


        'Add it to the list of actions corresponding to its own row
        If _row_actions.Count > rowIndex Then
            If _row_actions(rowIndex) Is Nothing Then
                _row_actions(rowIndex) = New List(Of IRowAction)
            End If
            _row_actions(rowIndex).Add(action)
        End If
    End Sub

    ''' <summary>
    ''' When any actions exist, rowNumber must be below the number of row slots.
    ''' </summary>
    Public ReadOnly Property HasActions(ByVal rowNumber As Integer) As Boolean
        Get
            If Me.HasActions Then
                If _row_actions(rowNumber) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Polls without blocking. A successful wait resets the AutoResetEvent, so only the first check
    ''' after a stop request throws. Load must have run first so that _stopProcess is set.
    ''' </summary>
    Friend Sub Interrupted()
        If _stopProcess.WaitOne(0, False) Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Process execution was stopped by user.", "Process")
            Throw New InterruptedException("Process was interupted during validation of file: " & AliasName & ".")
        End If
    End Sub

    Public ReadOnly Property HasActions() As Boolean
        Get
            Return _row_actions IsNot Nothing AndAlso _row_actions.Count > 0
        End Get
    End Property


    ''' <summary>
    ''' Writes Columns, then Comment, then Expressions. The constructor accepts them in any order.
    ''' Needs a schema and a ValidSaver.
    ''' </summary>
    Public Overridable Function GetNode() As System.Xml.XmlNode Implements System.Xml.IHasXmlNode.GetNode
        Dim sourceNode As XmlNode = Document.CreateElement(XmlName())
        CustomGeneralFunctions.XmlNodeAppendAttribute(sourceNode, "Alias", AliasName)

        Dim colsnode As XmlNode = Document.CreateElement("Columns")
        sourceNode.AppendChild(colsnode)

        For Each col As IHasXmlNode In SourceColumns
            colsnode.AppendChild(col.GetNode)
        Next

        ' Only database and text-file savers are written. Any other saver writes neither
        ' attribute, so reading the node back gives a DummyRecordSaver.
        Select Case ValidSaver.RecordSaverType
            Case RecordSaverType.Database
                If Not String.IsNullOrEmpty(ValidSaver.AliasName) Then
                    CustomGeneralFunctions.XmlNodeAppendAttribute(sourceNode, "RecordSaver", ValidSaver.AliasName)
                End If
            Case RecordSaverType.TextFile
                Dim recordSaver As FileRecordSaver = CType(ValidSaver, FileRecordSaver)
                If Not String.IsNullOrEmpty(recordSaver.Path) Then
                    CustomGeneralFunctions.XmlNodeAppendAttribute(sourceNode, "SaveTo", recordSaver.Path)
                End If
        End Select


        ' In VB, comparing a String with Nothing treats Nothing as empty, so an empty comment
        ' writes no element.
        If Not Comment Is Nothing AndAlso Comment <> Nothing Then
            Dim commentNode As XmlNode = Me.Document.CreateElement("Comment")
            sourceNode.AppendChild(commentNode)
            commentNode.InnerText = Comment
        End If


        ' The Expressions element is written only when at least one expression exists.
        Dim isFirst As Boolean = True
        Dim exprsNode As XmlNode = Nothing
        For Each expr As ExpressionColumn In Expressions
            If isFirst Then
                exprsNode = Me.Document.CreateElement("Expressions")
                sourceNode.AppendChild(exprsNode)
                isFirst = False
            End If
            exprsNode.AppendChild(expr.GetNode)
        Next

        Return sourceNode
    End Function

    ''' <summary>
    ''' "File" and "OleDbDataSource" are the names DataSourceCreator accepts. Anything that returns
    ''' "None" is rejected there on reading.
    ''' </summary>
    Private Function XmlName() As String
        Select Case Me.SourceType
            Case FlatFileLibrary.DataSources.SourceType.FlatFile
                Return "File"
            Case FlatFileLibrary.DataSources.SourceType.Excel

            Case FlatFileLibrary.DataSources.SourceType.Database
                Return "OleDbDataSource"
        End Select
        Return "None"
    End Function

End Class

''' <summary>
''' Picks the source class from the element name of the definition.
''' </summary>
Public NotInheritable Class DataSourceCreator
    Private Sub New()
    End Sub

    Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema) As DataSource
        Dim definitionNav As XPathNavigator = definition.CreateNavigator
        Select Case definitionNav.Name
            Case "File"
                Return FlatFileCreator.Create(definition, schema)
            Case "OleDbDataSource"
                Return New OleDbDataSource(definition, schema)
            Case Else
                Throw New XmlException("Unexpected node name:" & definitionNav.Name)
        End Select
    End Function
End Class

''' <summary>
''' FlatFile is tested before OleDbDataSource. Any other type throws NotImplementedException.
''' </summary>
Public NotInheritable Class DataSourceTypeIdentifier
    Private Sub New()
    End Sub

    Public Shared Function IdentifyType(ByVal source As DataSource) As SourceType
        If TypeOf source Is FlatFile Then 'FlatFile
            Return SourceType.FlatFile
        ElseIf TypeOf source Is OleDbDataSource Then
            Return SourceType.Database
        End If

        Throw New NotImplementedException()
    End Function
End Class

End Namespace
