Imports System.Xml
Imports System.Xml.XPath
''' <summary>
''' Base class for validator rules that verifies data
''' </summary>
''' <remarks></remarks>
Partial Public MustInherit Class GeneralChecker
    Implements IDataRule
    Implements ICloneable
    Implements IHasXmlNode
    Implements IComparable

    ''' <summary>
    ''' Rule evaluation occurs in separated thread, and this event is notification for a primary thread if execution is completed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Evaluated As EventHandler(Of EvaluatedEventArgs) Implements IDataRule.Evaluated

    ''' <summary>
    ''' Leaves Column unset, so Document returns Nothing and XML building fails until a column is
    ''' assigned.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Initiates the rule
    ''' </summary>
    ''' <param name="column">Column that the rule is added to</param>
    ''' <param name="parent">Rule parent</param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal column As DataSources.DataColumn, ByVal parent As IDataRule)
        Me.Column = column
        _parent = parent
        ' A rule created under a Where-clause parent is marked InWhere too.
        If _parent IsNot Nothing Then _in_where = parent.InWhere
    End Sub

    ''' <summary>
    ''' Create link between tables if it does not exists
    ''' </summary>
    ''' <param name="parent">Rule parent</param>
    ''' <param name="column">Column of referenced table</param>
    ''' <param name="link">Link to the table</param>
    ''' <remarks></remarks>
    Protected Shared Sub SetLink(ByVal parent As IDataRule, ByRef column As DataSources.DataColumn, ByRef link As DataSources.DataLink)
        ' Needs parent and parent.Column set. On success the ByRef column is replaced by the
        ' column of the same name in the link's lookup source; without a link it traces and
        ' throws.
        If parent.Column.DataSource.LinkExists(column.DataSource) Then
            link = parent.Column.DataSource.GetLink(column.DataSource)
            column = link.Lookup.Column(column.Name)
        Else
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Relational link does not exist between " + column.DataSource.AliasName + " and " + parent.Column.DataSource.AliasName, "Error")
            Throw New DataLinkNotExistsException(column, parent.Column)
        End If
    End Sub

    Overridable Property InWhere() As Boolean Implements IDataRule.InWhere
        Get
            Return _in_where
        End Get
        Set(ByVal value As Boolean)
            _in_where = value
        End Set
    End Property
    ''' <summary>
    ''' Represents the rule that the current rule is child for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Parent() As IDataRule Implements IDataRule.Parent
        Get
            Return _parent
        End Get
        Set(ByVal value As IDataRule)
            ' Nothing is ignored, so the parent cannot be cleared through this setter.
            If value IsNot Nothing Then
                _parent = value
                ' Reparenting can only switch InWhere on; it never clears it.
                If _parent.InWhere Then _in_where = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Removes reference of the current object from parent object.
    ''' For instance if reference of a rule is removed from collection, the rule will not be evaluated during the validation process.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Remove() Implements IDataRule.Remove
        ' Under a ChecksCollection the rule is removed from Where or from Checks. Under any other
        ' parent only the Where position can be removed; other positions throw.
        If TypeOf (_parent) Is ChecksCollection Then
            'If current object is a part of rules collection Checks
            If (_parent.Where Is Me) Then
                'If current object is Where statement
                Parent.Where = Nothing
            Else
                DirectCast(_parent, ChecksCollection).Checks.Remove(Me)
            End If
        Else
            'If parent is value, length, or records object
            If _parent.Where Is Me Then
                ' If current object is Where statement
                Parent.Where = Nothing
            Else
                Throw New NotImplementedException
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parent xml document
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property Document() As XmlDocument
        Get
            ' The XML document comes from the column, so every GetNode or WhereXml call needs
            ' Column set.
            If Column IsNot Nothing Then Return Column.Document()
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Initiates the action object by xml
    ''' </summary>
    ''' <param name="definition">Xml snippet containing action description</param>
    ''' <remarks></remarks>
    Protected Sub AppendActionXml(ByVal definition As XPathNavigator)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for GeneralChecker AppendActionXml function.", "definition")
        Dim ac As IHasXmlNode
        ' A non-null action must implement IHasXmlNode or the cast throws; a null action appends
        ' nothing.
        ac = DirectCast(_action, IHasXmlNode)
        If _action IsNot Nothing Then definition.AppendChild(ac.GetNode.CreateNavigator)
    End Sub

    ReadOnly Property HasWhere() As Boolean Implements IDataRule.HasWhere
        Get
            ' A Where with no checks counts as absent, so no empty Where element is written.
            If _where Is Nothing OrElse Where.Checks Is Nothing OrElse _where.Checks.Count <= 0 Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Initiates when different thread is used
    ''' </summary>
    ''' <param name="wait">Wait handle allows to interrupt the execution (in the current thread it 
    ''' works)</param>
    ''' <remarks></remarks>
    Overridable Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent) Implements IDataRule.RunChecks
        ' The handle is stored before evaluation starts and is polled after each row.
        _wait = wait
        Initiate()
        Evaluate()
    End Sub

    ''' <summary>
    ''' Current row of validated data source, updated on each iteration
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property CurrentRow() As Integer
        Get
            Return _column.DataSource.CurrentRow
        End Get
        Set(ByVal value As Integer)
            _column.DataSource.CurrentRow = value
        End Set
    End Property

    ''' <summary>
    ''' Evaluates the condition, generates errors and adds actions
    ''' </summary>
    ''' <remarks></remarks>
    Overridable Sub Evaluate()
        ' Column indexes must be set through SetIndexes before evaluation; a negative index stops
        ' before any row is read.
        If _column.Index < 0 Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceWarning, "Index of column " + _column.FullName + " must be greater or equal to zero. Please make sure that indexes are set before the execution.", "Warning")
                Throw New DataSources.ColumnIndexNotSetException(_column)
        End If
        Dim i As Integer = 0
        Dim action As IRowAction
        Dim errCount As Integer
        ' Covers rows 0 to RowsCount-1. With zero rows, Evaluated is raised with True and 0
        ' errors.
        While (i <= _column.DataSource.RowsCount - 1)
            'happy counting by 1...
            Column.DataSource.CurrentRow = i
            action = Nothing
            ' Rows excluded by Where are not checked, but still reach AddAction below with no
            ' action.
            If (_where Is Nothing OrElse _where.Evaluate(i)) Then
                Try
                    If Not Evaluate(i) Then
                        errCount += 1
                        action = _action
                        _column.Table.AddError(_column, i + 1, action, Me.Column(i), Me)
                    End If
                Catch ex As Exception When TypeOf ex Is System.FormatException OrElse TypeOf ex Is DetailsConditionException
                    errCount += 1
                    action = _action
                    Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Format of the value in line " & (i + 1) & " off column " & _column.FullName & " is wrong.", "Info")
                    _column.Table.AddError(_column, i + 1, action, Me.Column(i), New DummyDataRule(_column, ex))
                Catch ex As System.IndexOutOfRangeException
                    Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Index out of range in rule evaluation for column" & Column.Name & "(" & i & ")", "Error")
                    OnEvaluated(False, errCount)
                    Throw
                End Try
            End If

            ' Called for every row. The action is Nothing when the row passed or was filtered out.
            _column.DataSource.AddAction(action, i)
            ' WaitOne(0) polls without blocking. A signalled handle stops the run after the
            ' current row, raising Evaluated(False) before the throw.
            If _wait IsNot Nothing AndAlso _wait.WaitOne(0, False) Then
                'in current thread rules are not validated by separate thread
                OnEvaluated(False, errCount)
                Throw New InterruptedException("File validation was stopped", _column.Table.AliasName, Column.Name)
            End If
            i += 1
        End While
        ' True means every row was visited, not that every row passed; errCount carries the
        ' failures.
        OnEvaluated(True, errCount)
    End Sub

    Private Overloads Sub OnEvaluated(ByVal result As Boolean, ByVal errors As Integer)
        RaiseEvent Evaluated(Me, New EvaluatedEventArgs(result, errors))
    End Sub
    ''' <summary>
    ''' Converts check string to the CheckType enumerator item
    ''' </summary>
    ''' <param name="check">Check description</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCheckType(ByVal check As String) As DataRuleType
        ' "Column" is an alias for Value and "Where" an alias for And; unknown text gives None.
        Select Case check
            Case "Length"
                Return DataRuleType.Length
            Case "Value", "Column"
                Return DataRuleType.Value
            Case "Compare"
                Return DataRuleType.Compare
            Case "Records"
                Return DataRuleType.Records
            Case "Reference"
                Return DataRuleType.Reference
            Case "Required"
                Return DataRuleType.Required
            Case "Empty"
                Return DataRuleType.Empty
            Case "Not"
                Return DataRuleType.NotContainer
            Case "And", "Where"
                Return DataRuleType.AndContainer
            Case "Or"
                Return DataRuleType.OrContainer
            Case "Unique"
                Return DataRuleType.Unique
            Case "Query"
                Return DataRuleType.Query
            Case "Expression"
                Return DataRuleType.Expression
            Case "GoogleGeo"
                Return DataRuleType.GoogleGeo
            Case Else
                Return DataRuleType.None
        End Select
    End Function
    ''' <summary>
    ''' Converts CheckType enumerator item to the string value
    ''' </summary>
    ''' <param name="check">Check type</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCheckType(ByVal check As DataRuleType) As String
        ' Not the exact inverse of the string overload: Compare gives "Attribute",
        ' MultipleColumnUnique gives "Unique", and Dummy gives "Format".
        Select Case check
            Case DataRuleType.Length
                Return "Length"
            Case DataRuleType.Value
                Return "Value"
            Case DataRuleType.Compare
                Return "Attribute"
            Case DataRuleType.Records
                Return "Records"
            Case DataRuleType.Reference
                Return "Reference"
            Case DataRuleType.Required
                Return "Required"
            Case DataRuleType.Empty
                Return "Empty"
            Case DataRuleType.None
                Return "Unidentified"
            Case DataRuleType.Unique
                Return "Unique"
            Case DataRuleType.MultipleColumnUnique
                Return "Unique"
            Case DataRuleType.AndContainer
                Return "And"
            Case DataRuleType.OrContainer
                Return "Or"
            Case DataRuleType.NotContainer
                Return "Not"
            Case DataRuleType.Query
                Return "Query"
            Case DataRuleType.Expression
                Return "Expression"
            Case DataRuleType.GoogleGeo
                Return "GoogleGeo"
            Case DataRuleType.Dummy
                Return "Format"
            Case Else
                Return ""
        End Select
    End Function

    Protected Sub AppendWhereXml(ByVal ruleXml As XPathNavigator)
        If HasWhere() Then
            ruleXml.AppendChild(WhereXml.CreateNavigator)
        End If
    End Sub

#Region "Protected Properties"
    ''' <summary>
    ''' Rule column
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Column() As DataSources.DataColumn Implements IDataRule.Column
        Get
            Return _column
        End Get
        Set(ByVal value As DataSources.DataColumn)
            ' Rejects Nothing, so later members can dereference the column.
            If value Is Nothing Then Throw New ArgumentException("Please set value to a DataColumn object.", "value")
            _column = value
        End Set
    End Property

    ReadOnly Property WhereXml() As IXPathNavigable
        Get
            If HasWhere() Then
                Dim rule As GeneralChecker
                Dim result As XmlNode = Document.CreateNode(XmlNodeType.Element, "", "Where", "")
                ' Each Where rule writes its own node, in collection order.
                For Each rule In _where
                    result.AppendChild(rule.GetNode)
                Next
                Return result
            End If
            Return Nothing
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Composes error message for validation rule
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overridable ReadOnly Property ErrorMessage() As String Implements IDataRule.ErrorMessage

        Get
            Dim message As String = DataRuleMessage
            If _where IsNot Nothing Then
                Dim whereClause As String
                whereClause = DirectCast(Where, ChecksCollection).DataRuleMessage
                ' The WHERE text is added only when the collection produces a non-empty message.
                If Not String.IsNullOrEmpty(whereClause) Then message += vbCrLf + " WHERE" + vbCrLf + vbTab + whereClause
            End If
            Return message
        End Get
    End Property

    Overridable Property Action() As IRowAction Implements IDataRule.Action
        Get
            Return _action
        End Get
        Set(ByVal value As IRowAction)
            _action = value
        End Set
    End Property

    Property Where() As AndChecksCollection Implements IDataRule.Where
        Get
            Return _where
        End Get
        Set(ByVal conditions As AndChecksCollection)
            ' Assigning a collection marks it InWhere and makes this rule its parent; Nothing just
            ' clears the clause.
            _where = conditions
            If Not conditions Is Nothing Then
                DirectCast(_where, ChecksCollection).InWhere = True
                conditions.Parent = Me
            End If
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim rule As IDataRule
        ' The copy is rebuilt from GetNode with the same parent and column, so state that GetNode
        ' does not write is not carried over. Rules whose GetNode throws cannot be cloned.
        rule = DataRuleCreator.Create(GetNode, Parent, Column)
        Return rule
    End Function

    Function WhereClone(ByVal parent As IDataRule) As AndChecksCollection
        If _where IsNot Nothing Then
            ' The copy is attached to the given parent rather than to this rule.
            Dim result As AndChecksCollection = _where.Clone
            result.Parent = parent
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Initiates validator rules before loading data
    ''' </summary>
    ''' <remarks></remarks>
    Overridable Sub InitiateMyColumns()
        If Not _where Is Nothing Then DirectCast(_where, ChecksCollection).InitiateMyColumns()
    End Sub

    ''' <summary>
    ''' Sets indexes for columns after the data is loaded
    ''' </summary>
    ''' <remarks></remarks>
    Overridable Sub SetIndexes()
        If _where IsNot Nothing Then DirectCast(_where, ChecksCollection).SetIndexes()
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' Unique rules run last; the order among the others does not matter.
        Dim other As IDataRule = TryCast(obj, IDataRule)
        Return (Me.Type = DataRuleType.Unique).CompareTo(other IsNot Nothing AndAlso other.Type = DataRuleType.Unique)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function

    Default ReadOnly Property Field(ByVal name As String) As String
        Get
            Dim ds As DataSources.DataSource = Column.DataSource
            ' Looks the name up among the data source items first and falls back to its columns;
            ' both read at CurrentRow.
            If ds.Expression(name) Is Nothing Then
                Return ds.Column(name).Cell(CurrentRow)
            End If
            Return ds.Expression(name).Cell(CurrentRow)
        End Get
    End Property
    ''' <summary>
    ''' Points to the column that call function
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Can be used only within the function for the column</remarks>
    ReadOnly Property Current() As String
        Get
            ' Reads at the data source's CurrentRow, which Evaluate sets for each row.
            Return Column.Cell(Column.DataSource.CurrentRow)
        End Get
    End Property

    Friend MustOverride Sub Initiate() Implements IDataRule.Initiate
    Public MustOverride ReadOnly Property Type() As DataRuleType Implements IDataRule.Type
    Public MustOverride Function Evaluate(ByVal row As Integer) As Boolean Implements IDataRule.Evaluate
    Public MustOverride ReadOnly Property DataRuleMessage() As String Implements IDataRule.DataRuleMessage
    Public MustOverride ReadOnly Property RuleName() As String Implements IDataRule.RuleName
    Friend MustOverride Function GetNode() As XmlNode Implements IHasXmlNode.GetNode

    Private _column As DataSources.DataColumn
    Private _parent As IDataRule 'Checks the data of data sources
    Private _wait As System.Threading.AutoResetEvent
    Private _action As IRowAction
    Private _in_where As Boolean 'Set if condition is used to limit the validation queries
    Private _where As AndChecksCollection

End Class
