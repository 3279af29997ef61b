Imports System.Runtime.CompilerServices
Imports System.Xml
Imports System.Xml.XPath

<Assembly: InternalsVisibleToAttribute("FlatFileTest")> 
<Assembly: InternalsVisibleToAttribute("FlatFileLibrary")> 

''' <summary>
''' This class is a parent for the general classes of row validation rules: <see cref="FlatFileLibrary.ValueCompareChecker">ValueCompareChecker</see>, <see cref="FlatFileLibrary.FieldsCompareChecker">FieldsCompareChecker</see>, <see cref="FlatFileLibrary.QueryChecker">QueryChecker</see>, <see cref="FlatFileLibrary.RequiredChecker">RequiredChecker</see>, <see cref="FlatFileLibrary.UniqueChecker">UniqueChecker</see>, <see cref="FlatFileLibrary.VBExpressionChecker">VBExpressionChecker</see> and <see cref="FlatFileLibrary.GoogleMapsGeoChecker">GoogleMapsGeoChecker</see>. The method <see cref="FlatFileLibrary.GeneralChecker.Create">Create</see> of this class can create instance of the listed above classes basing on the passed parameters.  
''' </summary>
''' <remarks>GeneralChecker class is marked as MustInherit. So, no instance of this class can be created.</remarks>
''' <seealso cref="FlatFileLibrary.IDataRule">IDataRule</seealso>
Partial Public MustInherit Class GeneralChecker
    Implements IDataRule, ICloneable, IHasXmlNode, IComparable
    ''' <summary>
    ''' Default construstor. Is used by <see cref="FlatFileLibrary.GeneralChecker.Clone">Clone</see> method.
    ''' </summary>
    Protected Sub New()

    End Sub
    ''' <summary>
    ''' Overloaded constuctor. In the Rule´s xml template,<paramref name="definition"/>, should contains the attributes, that define the behavior of the rule. Also, it may contains a condition under which the rule will be evaluated and a row action that will be performed if the rule is not passed validation. 
    ''' </summary>
    ''' <param name="column">Column on which the rule is applied to.</param>
    ''' <param name="parent"> Contains a reference to the object that holds validation object collection as IDataRule.Where property, when the reference does not point to IDataRule object that holds this object as IDataRule.Where property</param>
    ''' <seealso cref="FlatFileLibrary.DataColumn">DataColumn</seealso>
    ''' <seealso cref="FlatFileLibrary.IDataRule">IDataRule</seealso>
    Protected Sub New(ByVal column As DataColumn, ByVal parent As IDataRule)
        Me._column = column
        Me._parent = parent
        ' A rule built under a parent that is already inside a Where condition counts as inside
        ' one too. Without a parent, InWhere stays False.
        If Not parent Is Nothing Then
            Me._in_where = parent.InWhere
        End If
    End Sub
    ''' <summary>
    ''' Sets the <paramref name="column"/> to point to the column from another table.
    ''' </summary>
    ''' <remarks>Column name in the xml definiton specifies a column in the  linked table. As a result file validation could not be started until both linked tables are not loaded and initiated</remarks>
    ''' <param name="column">Column that is reffered to linked table</param>
    ''' <param name="parent">Table to which column should belong.</param>
    ''' <param name="link">Containes links that contains lookup table</param>
    ''' <returns>Returns False if column does not beling to the parent table and link was not initiated</returns>
    ''' <remarks>Returns True on success</remarks>
    Protected Shared Function SetLink(ByVal parent As IDataRule, ByRef column As DataColumn, ByRef link As DataLink) As Boolean
        ' Runs only when the parent's data source has a link to the column's data source. The
        ' ByRef column is then swapped for the column of the same name in the link's lookup table,
        ' and link receives that link. parent.Column must be set.
        If parent.Column.DataSource.LinkExists( _
            column.DataSource) Then
            link = parent.Column.DataSource.GetLink( _
                column.DataSource)
            column = link.Lookup.Column(column.Name)
        Else
            logger.LogError("File link does not exist: from " & column.DataSource.AliasName & " to " & parent.Column.DataSource.AliasName, "SetLink")
            Return False
        End If
        Return True
    End Function

    ''' <inheritdoc/>
    Public Overridable Property InWhere() As Boolean Implements IDataRule.InWhere
        Get
            Return _in_where
        End Get
        Set(ByVal value As Boolean)
            Me._in_where = value
        End Set
    End Property
    Public Property Parent() As IDataRule Implements IDataRule.Parent
        Get
            Return _parent
        End Get
        Set(ByVal value As IDataRule)
            ' Assigning Nothing is ignored and the old parent is kept. A new parent can switch
            ' InWhere on but never clears it.
            If Not value Is Nothing Then
                Me._parent = value
                If Me._parent.InWhere Then
                    _in_where = True
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Provides a mechanism to create check object based on the xml defnition.
    ''' </summary>
    ''' <param name="definition">Definition of the check.</param>
    ''' <param name="parent">Object that contains the reference to the created object as IDataRule.Where propery.</param>
    ''' <param name="inWhere">True if the object is contained in the AndChecksCollection as IDataRule.Where property, False - otherwize.</param>
    ''' <returns>Returns the defnition object based on the type of the check indicated in the definiton by "Type" property.</returns>
    ''' <seealso cref="FlatFileLibrary.IDataRule">IDataRule</seealso>
    Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn, ByVal inWhere As Boolean) As GeneralChecker
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for FlatFile Create function.", "definition")

        ' The explicit flag is set after construction, so it overrides whatever the constructor
        ' inherited from the parent.
        Dim check As GeneralChecker = Create(definition, parent, column)
        check.InWhere = inWhere
        Return check
    End Function
    ''' <summary>
    ''' Provides a mechanism to create check object based on the xml defnition.
    ''' </summary>
    ''' <param name="definition">Definition of the check.</param>
    ''' <param name="parent">Object that contains the reference to the created object as IDataRule.Where propery.</param>
    ''' <returns>Returns the check object based on the type of the check indicated in the definiton by "Type" property.</returns>
    ''' <seealso cref="FlatFileLibrary.IDataRule">IDataRule</seealso>
    Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn) As GeneralChecker
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for GeneralChecker Create function.", "definition")
        Dim navigator As XPathNavigator = definition.CreateNavigator()

        ' The rule type comes from the element's local name, not from an attribute. Unknown names
        ' map to None, and Records and Reference are not handled below, so all of these reach
        ' NotImplementedException.
        Dim type As DataRuleType = GetCheckType(navigator.LocalName)
        Dim inWhere As Boolean

        Dim flatFileCheck As GeneralChecker

        Select Case type
            Case DataRuleType.Required
                flatFileCheck = New RequiredChecker(parent, column)
            Case DataRuleType.Empty
                flatFileCheck = New EmptyChecker(parent, column)
            Case DataRuleType.Length, DataRuleType.Value
                flatFileCheck = New ValueCompareChecker(definition, parent, column)
            Case DataRuleType.Compare
                flatFileCheck = New FieldsCompareChecker(definition, parent, column)
            Case DataRuleType.AndContainer, DataRuleType.OrContainer, DataRuleType.NotContainer
                ' Containers take the parent's InWhere, or False when there is no parent.
                If Not parent Is Nothing Then inWhere = parent.InWhere
                flatFileCheck = ChecksCollection.CreateRuleCollection(definition, parent, column, inWhere)
            Case DataRuleType.Unique
                flatFileCheck = UniqueChecker.CreateUniqueRule(definition, parent, column)
            Case DataRuleType.Query
                flatFileCheck = FlatFileLibrary.QueryChecker.CreateQueryCheck(definition, parent, column)
            Case DataRuleType.Expression
                flatFileCheck = New VBExpressionChecker(definition, parent, column)
            Case DataRuleType.GoogleGeo
                flatFileCheck = New GoogleMapsGeoChecker(definition, parent, column)
            Case Else
                Throw New NotImplementedException
        End Select

        ' Each child lookup uses a fresh navigator because MoveToChild moves the navigator it is
        ' called on. Reusing one would search for Action inside Where. This step must follow
        ' construction because the Where collection needs the finished checker as its parent and
        ' column.
        Dim ruleXml As XPathNavigator = definition.CreateNavigator()
        If ruleXml.MoveToChild("Where", "") Then
            flatFileCheck.Where = DirectCast(ChecksCollection.CreateRuleCollection(ruleXml, flatFileCheck, flatFileCheck.Column, True), AndChecksCollection)
        End If

        Dim actionXml As XPathNavigator = definition.CreateNavigator()
        If actionXml.MoveToChild("Action", "") Then
            flatFileCheck.Action = RowAction.Create(actionXml, flatFileCheck)
        End If


        Return flatFileCheck
    End Function
    ''' <inheritdoc/>
    Public Sub Replace(ByVal rule As IDataRule) Implements IDataRule.Replace
        If rule Is Nothing Then _
            Throw New ArgumentException("Can not replace data rule with Nothing value.", "rule")

        ' This rule leaves its parent first. The new rule then takes over its InWhere flag and a
        ' copy of its Where bound to the new rule. Only a ChecksCollection parent can take the new
        ' rule; any other parent raises NotImplementedException.
        Remove()
        rule.InWhere = Me.InWhere
        rule.Where = WhereClone(rule)
        If TypeOf _parent Is ChecksCollection Then
            Dim par As ChecksCollection = DirectCast(_parent, ChecksCollection)
            par.Add(rule)
        Else
            Throw New NotImplementedException
        End If
    End Sub
    ''' <inheritdoc/>
    Public Sub Remove() Implements IDataRule.Remove
        ' A collection parent may hold this rule either as its Where or in Checks, so both cases
        ' are handled. A non-collection parent must hold it as Where.
        If TypeOf _parent Is ChecksCollection Then
            If _parent.Where Is Me Then
                _parent.Where = Nothing
            Else
                DirectCast(_parent, ChecksCollection).Checks.Remove(Me)
            End If
        ElseIf _parent.Where Is Me Then
            _parent.Where = Nothing
        Else
            Throw New NotImplementedException
        End If
    End Sub


    Friend ReadOnly Property Document() As XmlDocument
        Get
            If Not Column Is Nothing Then
                Return Column.Document
            End If
            Return Nothing
        End Get
    End Property

    Protected Sub AppendActionXml(ByVal definition As XPathNavigator)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for GeneralChecker AppendActionXml function.", "definition")

        If Not _action Is Nothing Then

            ' The action node is built in the column's document so that it can be appended to this
            ' definition.
            definition.AppendChild(_action.GetNode(Document).CreateNavigator())
        End If
    End Sub


    ''' <inheritdoc/>
    Public ReadOnly Property HasWhere() As Boolean Implements IDataRule.HasWhere
        Get
            ' A Where with no checks counts as absent, so no Where element is written for it.
            If _where Is Nothing OrElse _
                Where.Checks Is Nothing OrElse _
                _where.Checks.Count <= 0 Then Return False
            Return True
        End Get
    End Property

    ''' <inheritdoc/>
    Public Overridable Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent) Implements IDataRule.RunChecks
        ' The handle is stored before Initiate so that Evaluate can poll it. This base method does
        ' not call Evaluate itself.
        _wait = wait
        Initiate()
    End Sub

    Public Property CurrentRow() As Integer Implements IDataRule.CurrentRow
        Get
            Return Me.Column.DataSource.CurrentRow
        End Get
        Set(ByVal value As Integer)
            Me.Column.DataSource.CurrentRow = value
        End Set
    End Property


    ''' <summary>
    ''' The function checks if the conditions, specified in the <see cref="FlatFileLibrary.GeneralChecker.Where">Where</see> collection, are true and if they are all valid true the check will be evaluated.
    ''' </summary>
    Public Overridable Sub Evaluate() Implements IDataRule.Evaluate
        If Column Is Nothing Then
            logger.LogError("Column is not set for the check", "GeneralChecker.Evaluate")
            OnEvaluated(False, 0)
            Return
        Else
            If Column.Index < 0 Then
                logger.LogError("Column " & Column.FullName & " index is not set or is out of range", "GeneralChecker.Evaluate")
            End If
        End If
        Dim i As Integer
        Dim m As RowAction
        Dim errors As Integer
        ' Every row is visited, even when a Where condition skips it. AddAction below runs once
        ' per row with Nothing for rows that passed or were skipped.
        For i = 0 To Column.DataSource.Rows - 1
            ' Setting the shared row position lets Field and Current read the row under
            ' evaluation. All rules on the same data source share this position.
            Column.DataSource.CurrentRow = i
            m = Nothing

            If _where Is Nothing OrElse _where.Evaluate(i) Then

                Try
                    If Not Evaluate(i) Then
                        errors += 1
                        m = _action
                        ' Error rows are reported 1-based. For example, index 0 is recorded as row
                        ' 1.
                        _column.Table.AddError(_column, i + 1, m, Column(i), Me)
                    End If
                Catch ex As FormatException
                    errors += 1
                    m = _action
                    ' A row whose value cannot be parsed counts as a failure. It is recorded
                    ' against a DummyDataRule carrying the exception instead of this rule.
                    _column.Table.AddError(_column, i + 1, m, Column(i), New DummyDataRule(_column, ex))
                Catch ex As IndexOutOfRangeException
                    Trace.WriteLineIf(DefaultSwitch.TraceError, _
                        "Index out of range in rule evaluation for column" _
                            & Column.Name & "(" & i & ")", "Error")

                    logger.LogError("Index out of range in rule evaluation for column", "GeneralChecker.Evaluate", Column.Name & "(" & i & ")")
                    OnEvaluated(False, errors)
                    Return
                End Try
            End If
            _column.DataSource.AddAction(m, i)
            ' WaitOne(0) polls without blocking. A signalled handle ends validation after the
            ' current row, raising Evaluated with False before InterruptedException.
            If (Not _wait Is Nothing) AndAlso _wait.WaitOne(0, False) Then
                OnEvaluated(False, errors)
                Throw New InterruptedException("File validation was stopped", _column.Table.AliasName, Column.Name)
            End If
        Next
        ' True here means the pass finished, not that every row passed. For example, 10 rows with
        ' 3 failures raise Evaluated(True, 3).
        OnEvaluated(True, errors)
    End Sub
    ''' <summary>
    ''' The function is raised when file validation by the check instance is completed. Passes the result of check to the parent objects that consists the instance of the check.
    ''' </summary>
    ''' <param name="result"></param>
    ''' <seealso cref="FlatFileLibrary.IDataRule">IDataRule</seealso>
    Private Sub OnEvaluated(ByVal result As Boolean, ByVal errors As Integer)
        RaiseEvent Evaluated(Me, New EvaluatedEventArgs(result, errors))
    End Sub
    ''' <summary>
    ''' Provides the way to define the type of the check based on its description
    ''' </summary>
    ''' <param name="check">Type of the check</param>
    ''' <returns>Returns the type of the check</returns>
    ''' <seealso cref="FlatFileLibrary.DataRuleType"></seealso>
    Public Shared Function GetCheckType(ByVal check As String) As DataRuleType
        Select Case check
            Case "Length"
                Return DataRuleType.Length
            ' "Column" is an alias for Value, and "Where" is an alias for And.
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
    ''' Returns the content of the type attribute for the check.
    ''' </summary>
    ''' <seealso cref="FlatFileLibrary.DataRuleType"></seealso>
    Public Shared Function GetCheckType(ByVal check As DataRuleType) As String
        ' This mapping is not the inverse of the one above. Compare gives "Attribute",
        ' MultipleColumnUnique gives "Unique", Dummy gives "Format" and None gives "Unidentified".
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
        If HasWhere Then
            ruleXml.AppendChild(WhereXml.CreateNavigator)
        End If
    End Sub


    Public ReadOnly Property WhereXml() As IXPathNavigable Implements IDataRule.WhereXml
        Get
            If HasWhere Then
                ' The element is created in the column's document. Each condition is serialised by
                ' its own GetNode.
                Dim whereEl As XmlNode = Document.CreateNode(XmlNodeType.Element, "", "Where", "")
                For Each rule As GeneralChecker In _where
                    whereEl.AppendChild(rule.GetNode)
                Next
                Return whereEl
            End If
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property ErrorMessage() As String Implements IDataRule.ErrorMessage
        Get
            Dim rs As String = DataRuleMessage
            If Not _where Is Nothing Then
                Dim condition As String = DirectCast(Where, ChecksCollection).DataRuleMessage
                If Not String.IsNullOrEmpty(condition) Then
                    ' For example, a rule message "A" with condition "B" gives "A", a line break,
                    ' " WHERE", a line break, a tab and then "B".
                    rs &= vbCrLf & " WHERE" & vbCrLf & vbTab & condition
                End If
            End If
            Return rs
        End Get
    End Property

    Public Overridable Property Action() As RowAction Implements IDataRule.Action
        Get
            Return _action
        End Get
        Set(ByVal value As RowAction)
            _action = value
        End Set
    End Property

    Public Property Where() As AndChecksCollection Implements IDataRule.Where
        Get
            Return _where
        End Get
        Set(ByVal value As AndChecksCollection)
            ' Any collection assigned here is marked as being in a Where and is re-parented to
            ' this rule. Nothing just clears the condition.
            Me._where = value
            If Not value Is Nothing Then
                DirectCast(Me._where, ChecksCollection).InWhere = True
                value.Parent = Me
            End If
        End Set
    End Property

    ''' <summary>
    ''' Makes a copy of <see cref="FlatFileLibrary.GeneralChecker">GeneralChecker</see> and its where check and returns it as an object. It makes shallow copy of validation rule object and the GeneralChecker.Where is any object by making calling its own <see cref="FlatFileLibrary.IDataRule.Clone">Clone</see> method.
    ''' </summary>
    ''' <returns>The cloned object</returns>
    ''' <seealso cref="FlatFileLibrary.IDataRule.Clone"></seealso>
    Public Overridable Function Clone() As Object Implements IDataRule.Clone, ICloneable.Clone
        ' The copy is rebuilt from this rule's own XML, so it shares no state with the original. A
        ' subclass whose GetNode cannot serialise must override this method.
        Dim fac As GeneralChecker = Create(GetNode, Parent, Column)

        Return fac
    End Function
    ''' <summary>
    ''' Clones the Where object in order to provide the way for IDataRule.Where moving from the old parent object to the new one.
    ''' </summary>
    ''' <param name="parent">The new parent object that is going to have the Where property</param>
    ''' <returns>Deep copy of the Where property with the new parent.</returns>
    Public Function WhereClone(ByVal parent As IDataRule) As AndChecksCollection Implements IDataRule.WhereClone
        If Not _where Is Nothing Then
            Dim cl As AndChecksCollection = DirectCast(DirectCast(_where, ChecksCollection).Clone, AndChecksCollection)
            ' The copy is bound to the new owner, leaving the original Where with this rule.
            cl.Parent = parent
            Return cl
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Common function to identify columns
    ''' </summary>
    Public Overridable Sub InitiateMyColumns() Implements IDataRule.InitiateMyColumns
        If Not _where Is Nothing Then DirectCast(_where, ChecksCollection).InitiateMyColumns()
    End Sub
    ''' <inheritdoc/>
    Public Overridable Function SetIndexes() As Boolean Implements IDataRule.SetIndexes
        ' Without a Where there is nothing to index, so the result is True.
        If _where Is Nothing OrElse DirectCast(_where, ChecksCollection).SetIndexes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <inheritdoc/>
    Public Property Column() As DataColumn Implements IDataRule.Column
        Get
            Return _column
        End Get
        Set(ByVal value As DataColumn)
            Me._column = value
        End Set
    End Property

    ''' <inheritdoc/>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Unique rules are greater than all others and rules of the same kind are equal, so a
        ' sort moves Unique rules to the end.
        Dim other As GeneralChecker = TryCast(obj, GeneralChecker)
        Dim otherUnique As Boolean = other IsNot Nothing AndAlso other.Type = DataRuleType.Unique
        Dim meUnique As Boolean = (Type = DataRuleType.Unique)
        Return meUnique.CompareTo(otherUnique)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function
    ''' <summary>
    ''' Returns content of the cell for the specified field under evaluation
    ''' </summary>
    ''' <param name="name">Returns content of the cell for the field under evaluation</param>
    ''' <value>Returns cell content</value>
    ''' <returns>Cell content</returns>
    ''' <remarks>
    ''' <b> for general use only</b>
    ''' </remarks>
    Default Public ReadOnly Property Field(ByVal name As String) As String
        Get
            Dim t As DataTable = Column.DataSource
            If t(name) Is Nothing Then
                ' Both lookups read the cell at CurrentRow, so the value follows the row set by
                ' Evaluate.
                Return t.Column(name)(CurrentRow)
            End If
            Return t(name).Cell(CurrentRow)
        End Get
    End Property
    ''' <summary>
    ''' Returns content of the cell under evaluation
    ''' </summary>
    ''' <value>Returns cell content</value>
    ''' <returns>Cell content</returns>
    ''' <remarks>
    ''' <b> for general use only</b>
    ''' </remarks>
    Public ReadOnly Property Current() As String
        Get
            Return Column(Column.DataSource.CurrentRow)
        End Get
    End Property
End Class
