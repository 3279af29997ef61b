' Checks referential integrity between two flat-file sources by looking up each row's foreign key
' value among the primary key cells of a lookup source and keeping the outcome in a per-row index.
' Load creates the execution lookup and registers the primary key column on it through Initiate.
' It then loads the lookup and calls PopulateIndex, which records errors and row actions for
' unmatched rows when enforcement is on. LookupRow and Evaluate read that index, and RunChecks
' builds it first when it is empty. Keys are compared through a delegate chosen by the
' case-sensitivity setting, which every constructor sets.
Imports System.Xml
Imports System.Xml.XPath
Namespace DataSources
    ''' <summary>
    ''' Class describes in indirect reference in the data.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class DataLink
        Implements IHasXmlNode
        Implements IDataRule
        Implements System.IDisposable

        Private _pk As DataColumn
        Private _fk As DataColumn
        ''' <summary>
        ''' Source created by Load from the lookup definition; ExecutionLookup falls back to Lookup
        ''' while this is Nothing.
        ''' </summary>
        Private _execution_lookup As DataSource
        Private _files As FlatFileSchema
        ''' <summary>
        ''' Chosen by SetCompareKeys; PopulateIndex calls it for each non-empty foreign value
        ''' against each non-empty primary key cell until one matches.
        ''' </summary>
        Private CompareKeys As CompareKeysFunc
        Private _action As IRowAction
        Private _enforce As Boolean
        ''' <summary>
        ''' Optional filter: in PopulateIndex an unmatched row is reported only when this is Nothing
        ''' or evaluates to True for that row.
        ''' </summary>
        Private _where As AndChecksCollection
        ''' <summary>
        ''' Created on the first AddColumn call; once it is set, AddColumn takes its second branch.
        ''' </summary>
        Private _extChecks As AndChecksCollection
        ''' <summary>
        ''' One entry per foreign row, in row order: [row] when no match was found, or [row,
        ''' lookupRow] holding the position of the first matching primary key cell.
        ''' </summary>
        Private _index As List(Of List(Of Integer))

        Protected Delegate Function CompareKeysFunc(ByVal primaryKey As String, ByVal foreignKey As String) As Boolean

        Public Property PrimaryKey() As DataColumn
            Get
                Return _pk
            End Get
            Set(ByVal value As DataColumn)
                _pk = value
            End Set
        End Property
        Public Property ForeignKey() As DataColumn
            Get
                Return _fk
            End Get
            Set(ByVal value As DataColumn)
                _fk = value
            End Set
        End Property
        ''' <summary>
        ''' Source that owns the foreign key column; reading it with no ForeignKey set throws.
        ''' </summary>
        Public ReadOnly Property Data() As DataSource
            Get
                Return _fk.DataSource
            End Get
        End Property
        Public ReadOnly Property FileName() As String
            Get
                Return _fk.Table.AliasName
            End Get
        End Property
        ''' <summary>
        ''' Nothing when no primary key is set, because Lookup is then Nothing.
        ''' </summary>
        Public ReadOnly Property LookupName() As String
            Get
                If Lookup Is Nothing Then Return Nothing Else Return Lookup.AliasName
            End Get
        End Property

        ''' <summary>
        ''' Property is set when the data foreign key validation fails.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Enforce() As Boolean
            Get
                Return _enforce
            End Get
            Set(ByVal value As Boolean)
                _enforce = value
            End Set
        End Property


        ''' <summary>
        ''' Only flat-file lookups are supported; any other source type throws
        ''' NotImplementedException before anything is loaded. The order matters: Initiate adds the
        ''' primary key column to the execution lookup created just before it, and the lookup is
        ''' loaded before PopulateIndex scans its key cells. False is returned without loading when
        ''' the foreign source is Nothing. wait is passed through to the lookup's Load.
        ''' </summary>
        Public Function Load(ByVal wait As Threading.AutoResetEvent) As Boolean

            Dim source_type As SourceType = DataSourceTypeIdentifier.IdentifyType(Lookup)
            If source_type = SourceType.FlatFile Then
                _execution_lookup = FlatFileCreator.Create(Me.Lookup, _files)
            Else
                Throw New NotImplementedException
            End If

            Me.Initiate()

            If Data Is Nothing Then
                Trace.WriteIf(GlobalErr.DefaultSwitch.TraceError, "File " + FileName + " was not defined. Please correct your schema", "FileLink.Load")
                Return False
            End If
            Trace.WriteIf(GlobalErr.DefaultSwitch.TraceInfo, "Starting load of source for relational link: " + Lookup.AliasName, "Info")

            Lookup.Load(wait)

            Trace.WriteIf(GlobalErr.DefaultSwitch.TraceInfo, "Loaded source for relational link: " + Lookup.AliasName, "Info")

            Me.PopulateIndex()

            Return True
        End Function

        ''' <summary>
        ''' Plain VB string equality, used when CaseSensitive is True.
        ''' </summary>
        Protected Function CompareKeysCase(ByVal primaryKey As String, ByVal foreignKey As String) As Boolean
            Return primaryKey = foreignKey
        End Function

        ''' <summary>
        ''' Compares the upper-cased forms, so "abc" and "ABC" match; used when CaseSensitive is
        ''' False.
        ''' </summary>
        Protected Function CompareKeyNoCase(ByVal primaryKey As String, ByVal foreignKey As String) As Boolean
            Return (UCase(primaryKey) = UCase(foreignKey))
        End Function

        ''' <summary>
        ''' Walks every row of the foreign key's table and appends one index entry per row,
        ''' recording only the first matching primary key. It throws ColumnNameException when either
        ''' key is unset or when the foreign column has no index. Example, case-insensitive, with
        ''' foreign value "ab" and lookup cells "", "AB", "ab": the empty cell is skipped but still
        ''' counted, "AB" matches at position 1, and the entry becomes [row, 1]. When
        ''' case-sensitive, the entry becomes [row, 2].
        ''' </summary>
        Public Sub PopulateIndex()

            If _index Is Nothing Then
                _index = New List(Of List(Of Integer))
            End If

            Dim row_action As IRowAction = Nothing
            ' An action that has no column of its own is given the foreign key column.
            If _action IsNot Nothing AndAlso _action.Column Is Nothing Then
                _action.Column = Me.ForeignKey
            End If

            Dim foreign_col As DataColumn = _fk
            Dim lookup_col As DataColumn = _pk

            If foreign_col Is Nothing Then
                Throw New ColumnNameException("Foreign Key was not assigned in the data link.")
            End If

            If foreign_col.Index < 0 Then
                Throw New ColumnNameException("Foreign Key column Index has not been assigned: " + _fk.FullName + "", foreign_col)
            End If

            If lookup_col Is Nothing Then
                Throw New ColumnNameException("Primary Key was not assigned in the data link.")
            End If

            ' Upper bound of the loop, so an empty table gives -1 and no rows are scanned.
            Dim foreign_rows_count As Integer = foreign_col.Table.RowsCount - 1
            Dim foreign_value As String
            Dim found As Boolean = False
            Dim primary_key As String
            Dim row As Integer, lookup_row As Integer
            Dim rows As List(Of Integer)

            For row = 0 To foreign_rows_count

                foreign_value = foreign_col(row)
                found = False

                rows = New List(Of Integer)
                rows.Add(row)

                ' Empty foreign values are not looked up: their index entry holds the row alone. They
                ' count as not found, so they fail when enforced.
                If Len(foreign_value) > 0 Then
                    lookup_row = 0
                    For Each primary_key In lookup_col.Cells
                        If Len(primary_key) > 0 Then
                            If CompareKeys(foreign_value, primary_key) Then
                                rows.Add(lookup_row)
                                found = True
                                Exit For
                            End If
                        End If
                        lookup_row += 1
                    Next
                End If
                _index.Add(rows)

                ' Reported errors use 1-based row numbers. A reported row then passes _action to
                ' AddAction, and every other row passes Nothing.
                If Not found AndAlso _enforce Then
                    If _where Is Nothing OrElse _where.Evaluate(row) Then
                        Data.AddError(foreign_col, row + 1, row_action, foreign_value, Me)
                        row_action = _action
                    End If
                End If

                Data.AddAction(row_action, row)

                row_action = Nothing
            Next

        End Sub

        ''' <summary>
        ''' Returns the lookup row matched for a foreign row, or -1 when the index is not built or
        ''' empty, when row is past its end, or when the row had no match. Example: entry [4, 7]
        ''' gives 7 and entry [4] gives -1. A negative row throws.
        ''' </summary>
        Public Function LookupRow(ByVal row As Integer) As Integer

            If _index Is Nothing OrElse _index.Count = 0 Then
                Return -1
            ElseIf row >= _index.Count Then
                Return -1
            End If

            ' Every row has its entry at its own position; element 0 is the row itself.
            If _index(row)(0) = row Then
                If _index(row).Count > 1 Then
                    Return _index(row)(1)
                Else
                    Return -1
                End If
            Else
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Falls back to Lookup until Load has created a separate execution source.
        ''' </summary>
        Public ReadOnly Property ExecutionLookup() As DataSource
            Get
                If _execution_lookup IsNot Nothing Then
                    Return _execution_lookup
                Else
                    Return Lookup
                End If
            End Get
        End Property

        Public ReadOnly Property Lookup() As DataSource
            Get
                If _pk IsNot Nothing Then
                    Return _pk.DataSource
                End If
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' Registers the primary key column on the execution lookup, then prepares the Where checks
        ''' and their columns; Load calls this before loading the lookup.
        ''' </summary>
        Public Sub Initiate() Implements IDataRule.Initiate

            Me.AddColumn(_pk)

            If _where IsNot Nothing Then
                _where.Initiate()
                _where.InitiateMyColumns()
            End If

        End Sub

        ''' <summary>
        ''' Schema document that GetNode uses to create elements; Nothing when no schema was given.
        ''' </summary>
        Friend ReadOnly Property Document() As XmlDocument
            Get
                If _files IsNot Nothing Then
                    Return _files.Document
                End If
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' Method adds the column to the execution lookup source in not already there.
        ''' </summary>
        ''' <param name="column">Column to add</param>
        ''' <remarks></remarks>
        Public Sub AddColumn(ByVal column As DataColumn)

            ' On the first call, the checks collection is created from the column, and the column
            ' is added to the execution lookup unless one with the same name is already there.
            ' Later calls search Lookup's source columns for the same instance and return if it is
            ' found; otherwise the column is appended to the execution lookup's source columns.
            If _extChecks Is Nothing Then
                _extChecks = New AndChecksCollection(column)
                If Not ExecutionLookup.ColumnExists(column.Name) Then
                    ExecutionLookup.AddColumn(column)
                End If
            Else
                Dim col As DataColumn
                For Each col In Lookup.SourceColumns
                    If col Is column Then
                        column = col
                        Return
                    End If
                Next
                ExecutionLookup.SourceColumns.Add(column)
            End If

        End Sub

        ''' <summary>
        ''' Defaults: not enforced and case-sensitive.
        ''' </summary>
        Public Sub New(ByVal foreignKey As DataColumn, ByVal primaryKey As DataColumn, ByVal schema As FlatFileSchema)
            Me.New(foreignKey, primaryKey, schema, False, True)
        End Sub

        ''' <summary>
        ''' Case-sensitive by default.
        ''' </summary>
        Public Sub New(ByVal foreignKey As DataColumn, ByVal primaryKey As DataColumn, ByVal schema As FlatFileSchema, ByVal enforce As Boolean)
            Me.New(foreignKey, primaryKey, schema, enforce, True)
        End Sub

        ''' <summary>
        ''' Constructs the link instance.
        ''' </summary>
        ''' <param name="foreignKey">The data column to which the link has reference</param>
        ''' <param name="primaryKey">The lookup column against which the referencial data is checked</param>
        ''' <param name="schema"></param>
        ''' <param name="enforce"></param>
        ''' <param name="caseSensitive"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal foreignKey As DataColumn, ByVal primaryKey As DataColumn, ByVal schema As FlatFileSchema, ByVal enforce As Boolean, ByVal caseSensitive As Boolean)
            _pk = primaryKey
            _fk = foreignKey
            _enforce = enforce
            _files = schema
            ' Set through the property so that the compare delegate is chosen as well.
            Me.CaseSensitive = caseSensitive
        End Sub

        ''' <summary>
        ''' The copy shares the same key columns and schema and keeps the enforcement and case
        ''' settings; its Action, Where and index start unset.
        ''' </summary>
        Public Function Copy() As DataLink
            Return New DataLink(_fk, _pk, _files, _enforce, _case_sensitive)
        End Function

        ''' <summary>
        ''' Builds the link from an element whose DataFile and ForeignKey attributes name the
        ''' foreign side and whose Lookup and PrimaryKey attributes name the lookup side.
        ''' </summary>
        Sub New(ByVal definition As IXPathNavigable, ByVal files As FlatFileSchema)

            If definition Is Nothing Then
                Throw New ArgumentException("Definition is not provided for DataLink initialiser.", "definition")
            End If

            _files = files

            Dim nav As XPathNavigator = definition.CreateNavigator()
            Dim data_link_element As XPathNavigator

            ' Enforcement stays off unless an Enforce child is found below.
            _enforce = False

            Dim file_fk_name As String = nav.GetAttribute("DataFile", "")
            Dim file_pk_name As String = nav.GetAttribute("Lookup", "")
            Dim pk_name As String = nav.GetAttribute("PrimaryKey", "")
            Dim fk_name As String = nav.GetAttribute("ForeignKey", "")

            ' A NullReferenceException while resolving file or column names is rethrown as
            ' XmlException with the cause attached. An unknown column name gives Nothing.
            Try
                _fk = files(file_fk_name).Column(fk_name)
                _pk = files(file_pk_name).Column(pk_name)
                If _fk Is Nothing OrElse _pk Is Nothing Then Throw New NullReferenceException("Link column not found: " & If(_fk Is Nothing, fk_name, pk_name) & ".")
            Catch ex As NullReferenceException
                Throw New XmlException("Wrong definition of the relational link. Check file and column names.", ex)
            End Try

            ' Only the exact text "False" turns case sensitivity off; a missing attribute, "false"
            ' or any other value leaves it on.
            _case_sensitive = (nav.GetAttribute("CaseSensitive", "") <> "False")
            SetCompareKeys(_case_sensitive)

            ' Only the first Enforce child is read, since the loop exits after it. Inside it,
            ' Action builds the row action and Where builds a check collection on the foreign key
            ' column, marked as a where clause.
            If nav.MoveToFirstChild() Then
                Do
                    If nav.Name = "Enforce" Then
                        _enforce = True
                        data_link_element = nav.CreateNavigator
                        If data_link_element.MoveToFirstChild() Then
                            Do
                                If data_link_element.Name = "Action" Then
                                    Me.Action = RowActionCreator.Create(data_link_element, Me)
                                ElseIf data_link_element.Name = "Where" Then
                                    Me.Where = ChecksCollection.CreateRuleCollection(data_link_element, Me, Me.Column, True)
                                    _where.InWhere = True
                                End If
                            Loop While data_link_element.MoveToNext()
                        End If
                        Exit Do
                    End If
                Loop While nav.MoveToNext()
            End If

        End Sub

        ''' <summary>
        ''' Backs CaseSensitive; the property setter also swaps the compare delegate.
        ''' </summary>
        Private _case_sensitive As Boolean

        ''' <summary>
        ''' The getter always returns False and the setter ignores its value.
        ''' </summary>
        Public Property InWhere() As Boolean Implements IDataRule.InWhere
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' The getter always returns Nothing and the setter discards its value.
        ''' </summary>
        Public Property Parent() As IDataRule Implements IDataRule.Parent
            Get
                Return Nothing
            End Get
            Set(ByVal value As IDataRule)

            End Set
        End Property

        ''' <summary>
        ''' Every constructor reaches this, so CompareKeys is set before PopulateIndex uses it.
        ''' </summary>
        Public Sub SetCompareKeys(ByVal caseSensitive As Boolean)
            If caseSensitive Then
                CompareKeys = New CompareKeysFunc(AddressOf Me.CompareKeysCase)
            Else
                CompareKeys = New CompareKeysFunc(AddressOf Me.CompareKeyNoCase)
            End If
        End Sub

        ''' <summary>
        ''' Writes the same attribute names the XML constructor reads. CaseSensitive is written only
        ''' when False, which matches the reader's default of True. A schema is required, because
        ''' elements are created from its document.
        ''' </summary>
        Public Function GetNode() As System.Xml.XmlNode Implements IHasXmlNode.GetNode

            Dim link_node As XmlNode = Document.CreateElement("Link")

            CustomGeneralFunctions.XmlNodeAppendAttribute(link_node, "PrimaryKey", _pk.Name)
            CustomGeneralFunctions.XmlNodeAppendAttribute(link_node, "ForeignKey", _fk.Name)
            CustomGeneralFunctions.XmlNodeAppendAttribute(link_node, "Lookup", Me.LookupName)
            CustomGeneralFunctions.XmlNodeAppendAttribute(link_node, "DataFile", FileName)
            If Not _case_sensitive Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(link_node, "CaseSensitive", "False")
            End If

            If Enforce Then
                Dim enforce_node As XmlNode = Document.CreateElement("Enforce")
                Dim node As IHasXmlNode = _action
                If node IsNot Nothing Then
                    enforce_node.AppendChild(node.GetNode)
                End If
                link_node.AppendChild(enforce_node)
            End If

            Return link_node

        End Function

        ''' <summary>
        ''' Clears the lookup source, not the execution lookup; nothing happens when no primary key
        ''' is set.
        ''' </summary>
        Public Sub Flush()

            If Lookup IsNot Nothing Then
                Lookup.Clear()
            End If

        End Sub

        Public Property CaseSensitive() As Boolean
            Get
                Return _case_sensitive
            End Get
            Set(ByVal value As Boolean)
                _case_sensitive = value
                SetCompareKeys(value)
            End Set
        End Property

        ''' <summary>
        ''' Passes only when the entry holds a match for its data row. row is a position in the
        ''' index and throws when it is beyond it.
        ''' </summary>
        Public Function Evaluate(ByVal row As Integer) As Boolean Implements IDataRule.Evaluate

            ' Also throws when the index has not been built.
            Dim row_info As List(Of Integer) = _index(row)
            If row_info IsNot Nothing Then
                ' A count of 2 means PopulateIndex found a match, since it stores at most one
                ' lookup row per entry.
                If row_info.Count = 2 Then
                    If row_info(0) = row Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Builds the index first when it is empty, then reports every unmatched row on the foreign
        ''' key's table with a 1-based row number. It passes _action to AddAction for those rows and
        ''' Nothing for matched rows. Enforce and Where are not consulted in this pass.
        ''' </summary>
        Public Sub RunChecks(ByVal wait As Threading.AutoResetEvent) Implements IDataRule.RunChecks

            If _index Is Nothing OrElse _index.Count = 0 Then
                Me.PopulateIndex()
            End If

            Dim row_action As IRowAction
            Dim row, num_of_errors As Integer

            For row = 0 To _index.Count - 1
                row_action = Nothing
                If Not Evaluate(row) Then
                    num_of_errors += 1
                    Column.Table.AddError(Column, row + 1, row_action, Column(row), Me)
                    row_action = _action
                End If
                Column.DataSource.AddAction(row_action, row)
            Next

        End Sub

        ''' <summary>
        ''' The rule's column is the foreign key, and setting it replaces ForeignKey.
        ''' </summary>
        Public Property Column() As DataColumn Implements IDataRule.Column
            Get
                Return _fk
            End Get
            Set(ByVal value As DataColumn)
                Me.ForeignKey = value
            End Set
        End Property

        Public ReadOnly Property ErrorMessage() As String Implements IDataRule.ErrorMessage
            Get
                Return "Reference between " + FileName + " and " + LookupName + " is broken"
            End Get
        End Property

        Public Property Action() As IRowAction Implements IDataRule.Action
            Get
                Return _action
            End Get
            Set(ByVal value As IRowAction)
                _action = value
            End Set
        End Property

        Public ReadOnly Property Type() As DataRuleType Implements IDataRule.Type
            Get
                Return DataRuleType.Reference
            End Get
        End Property

        Public ReadOnly Property DataRuleMessage() As String Implements IDataRule.DataRuleMessage
            Get
                Return "Field " + _fk.FullName + " is a foreign key to the field " + _pk.FullName + "."
            End Get
        End Property

        Public ReadOnly Property HasWhere() As Boolean Implements IDataRule.HasWhere
            Get
                ' True only when a Where exists and holds at least one check.
                Return Not _where Is Nothing AndAlso Not Where.Checks Is Nothing AndAlso _where.Checks.Count > 0
            End Get
        End Property

        Public Property Where() As AndChecksCollection Implements IDataRule.Where
            Get
                Return _where
            End Get
            Set(ByVal value As AndChecksCollection)
                _where = value
            End Set
        End Property

        Public ReadOnly Property RuleName() As String Implements IDataRule.RuleName
            Get
                Return "Relational link"
            End Get
        End Property

        Public Sub Remove() Implements IDataRule.Remove
            ' Detaches the link from the foreign key's data source.
            Data.Links.Remove(Me)
        End Sub

        Public Event Evaluated As EventHandler(Of EvaluatedEventArgs) Implements IDataRule.Evaluated

        ''' <summary>
        ''' Returns a clone of the Where checks reparented to the given rule, or Nothing when there
        ''' is no Where.
        ''' </summary>
        Public Function WhereClone(ByVal parent As IDataRule) As AndChecksCollection
            If _where IsNot Nothing Then
                Dim result As AndChecksCollection = Where.Clone()
                result.Parent = parent
                Return result
            End If
            Return Nothing
        End Function

#Region " IDisposable Support "

        Private disposedValue As Boolean

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then

            End If
            Me.disposedValue = True
        End Sub

        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
