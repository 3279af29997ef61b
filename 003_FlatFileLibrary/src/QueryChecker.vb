' Checks a column's cells by running a parameterized OleDb SQL query for each row, with subclasses
' supplying the SELECT part and judging the result. A rule comes either from explicit XML (a From
' table plus WhereFields children) or from a named query template. A template field's value comes
' from an attribute, a Parameter child, the column itself, or a fixed template value. Initiate
' must run before Evaluate. It initiates each FieldCondition, builds the command from
' SelectClause, the table and the ANDed conditions, and opens the connection. Evaluate refreshes
' the field parameters for each row and hands the decision to CommandResult. GetNode writes the
' rule back in the same XML shape the constructor reads, and Dispose closes the connection and the
' command.
Imports Eval3.JetFunctionClass
Imports System.Data.OleDb

Public MustInherit Class QueryChecker
    Inherits GeneralChecker
    Implements IDisposable

    ''' <summary>
    ''' No MyBase.New call is made here, so the column and parent are left to the base type's
    ''' parameterless constructor; only the table and connection are set.
    ''' </summary>
    Protected Sub New(ByVal connection As Connection, ByVal tableName As String)
        _table = tableName
        _connection = connection
    End Sub
    Public Sub New(ByVal connection As Connection, ByVal templateName As String, ByVal queryName As String, ByVal parent As IDataRule, ByVal column As [DataSources].DataColumn)
        Me.New(connection, parent, column)
        ' The template is looked up through the column's table schema, and the table name is taken
        ' from the template, so _table is valid only after this line.
        _query_template = column.Table.Schema.Templates.Template(templateName).RuleTemplate(queryName)
        _table = _query_template.Table
    End Sub
    Protected Sub New(ByVal connection As Connection, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(column, parent)
        _connection = connection
    End Sub
    Protected Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)

        Me.New(connection, parent, column)
        _table = tableName
    End Sub

    Public Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(column, parent)

        Dim xPath As System.Xml.XPath.XPathNavigator = definition.CreateNavigator()
        ' check the parameters.
        Dim connectionName As String = CType(xPath.GetAttribute("Connection", ""), String)
        ' The connection is resolved by name in the data source schema; a missing Connection
        ' attribute gives an empty name from GetAttribute.
        _connection = Me.Column.DataSource.Schema.Connections.Connection(connectionName)

        Dim templateName As String
        'check for Template
        templateName = CType(xPath.GetAttribute("Template", ""), String)

        ' Without a Template attribute the rule is a custom query: a From child is required, and
        ' the WhereFields children become the conditions.
        If String.IsNullOrEmpty(templateName) = True Then
            Dim xQuery As System.Xml.XPath.XPathNavigator
            Dim xFields As System.Xml.XPath.XPathNodeIterator
            xQuery = xPath.CreateNavigator()
            If xQuery.MoveToChild("From", "") = True Then
                ' The From element's inner XML is used verbatim as the table name in the SQL text.
                TableName = xQuery.InnerXml
                ' This selects from xPath, which is still on the rule element, because xQuery has
                ' moved onto From.
                xFields = xPath.Select("WhereFields/*")
                For Each xField As System.Xml.XPath.XPathNavigator In xFields
                    ' Children other than ValueField or MapField are silently ignored by the
                    ' navigator overload of AddField.
                    AddField(xField)
                Next
            Else
                Throw New System.Xml.XmlException("From node must be provided in Cutome Query data rule.")
            End If
        Else
            'Get the query name (inner node)
            xPath.MoveToChild(System.Xml.XPath.XPathNodeType.Element)
            ' After the move, xPath is on the first child element, so the template query name and
            ' the attribute and Parameter lookups below all come from that child.
            Dim queryName As String = xPath.Name


            ' This lookup goes through parent.Column, while the connection lookup above used
            ' Me.Column.
            _query_template = parent.Column.DataSource.Schema.Templates.Template(templateName).RuleTemplate(queryName)
            _table = _query_template.Table


            Dim x As System.Xml.XPath.XPathNavigator = xPath.CreateNavigator()
            ' For each template field the value source is chosen in this order: an attribute on
            ' the query element, then a single Parameter child with a matching Name, then a
            ' mapping to the rule's column, then the template's fixed value. For example, a field
            ' with Attribute "Code" and an element carrying Code="A" gets a value condition of
            ' "A". If the attribute is absent but exactly one Parameter Name="Code" exists, that
            ' node is used. If there is neither, no condition is added.
            For Each Field As TemplateField In _query_template.Fields
                If Not String.IsNullOrEmpty(Field.Attribute) Then
                    If x.MoveToAttribute(Field.Attribute, "") Then
                        AddField(New ValueFieldCondition(Field, Me, x.Value))
                        ' This returns to the element so the next field's MoveToAttribute starts
                        ' from the element and not from an attribute node.
                        x.MoveToParent()
                    Else
                        Dim s As Xml.XPath.XPathNodeIterator = xPath.Select("Parameter[@Name='" & Field.Attribute & "']")
                        ' No matching Parameter skips the field, and more than one is rejected.
                        Select Case s.Count
                            Case 1
                                For Each Param As System.Xml.XPath.XPathNavigator In s
                                    AddField(New ValueFieldCondition(Param, Field, Me))
                                Next
                            Case 0
                                ' do nothing
                            Case Else
                                Throw New System.Xml.XmlException("Template Query Rule cannot have parameter with same attribute name=" & Field.Attribute & " more then once.")
                        End Select
                    End If
                ElseIf Field.Map Then
                    AddField(New MappedFieldCondition(Field, Me, Me.Column))
                Else
                    AddField(New ValueFieldCondition(Field, Me, Field.Value))
                End If
            Next
        End If
    End Sub

    Private ReadOnly _connection As Connection
    Private _table As String

    ''' <summary>
    ''' List order sets both the order of the conditions in the WHERE clause and the order in which
    ''' their parameters are added to the command.
    ''' </summary>
    Private ReadOnly _fields As New List(Of FieldCondition)
    Public Sub AddField(ByVal [field] As FieldCondition)
        _fields.Add([field])
        ' Each added condition gets this rule as its owner.
        [field].Owner = Me
    End Sub
    Friend Sub AddField(ByVal xNavigator As Xml.XPath.XPathNavigator)
        Dim xPath As Xml.XPath.XPathNavigator = xNavigator.CreateNavigator()
        Select Case xPath.LocalName
            Case "ValueField"
                AddField(New ValueFieldCondition(xPath, Me))
            Case "MapField"
                AddField(New MappedFieldCondition(xPath, Me, Column))
        End Select
    End Sub

    ''' <summary>
    ''' oldField must be in the list; otherwise IndexOf returns -1 and Insert throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ReplaceField(ByVal oldField As FieldCondition, ByVal newField As FieldCondition)
        Dim i As Integer = _fields.IndexOf(oldField)
        _fields.Remove(oldField)
        _fields.Insert(i, newField)
    End Sub

    Public Sub RemoveField(ByVal [field] As FieldCondition)
        _fields.Remove([field])
    End Sub
    ''' <summary>
    ''' Builds "&lt;SelectClause&gt; FROM &lt;table&gt; WHERE c1 AND c2 ...", with each condition
    ''' appending its text and then its parameters in the same pass. This keeps the text order and
    ''' the parameter order aligned, which matters because OleDb binds parameters by position. With
    ''' no fields, no WHERE is written.
    ''' </summary>
    Private Sub InitiateCommand()
        _cmd = New OleDbCommand()
        Dim q As String = SelectClause & " FROM " & _table
        Dim first As Boolean = True
        For Each field As FieldCondition In _fields
            With field
                If first Then
                    q &= " WHERE "
                    first = False
                Else
                    q &= " AND "
                End If
                q &= .ConditionText
                .AddParameters(_cmd)
            End With
        Next
        ' For any cardinality other than Condition a closing parenthesis is appended, so
        ' SelectClause for those kinds must open one.
        If Not Cardinality = CardinalityType.Condition Then
            q &= ")"
        End If
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, q, "Command Sql")
        _cmd.CommandText = q
        _cmd.CommandType = CommandType.Text
        ' The command uses the wrapped connection's InnerConnection, which is opened afterwards in
        ' Initiate.
        _cmd.Connection = Connection.InnerConnection
    End Sub

    Public Overloads Overrides Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent)
        MyBase.RunChecks(wait)
    End Sub

    ''' <summary>
    ''' A blank cell skips the query and passes only when the column allows blanks. Otherwise every
    ''' field refreshes its parameters from the current row before CommandResult runs the command.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        If String.IsNullOrEmpty(Column.Cell(row)) Then
            If Column.AllowBlankValues = True Then
                Return True
            Else
                Return False
            End If
        End If

        For Each field As FieldCondition In _fields
            With field
                .UpdateParameters()
            End With
        Next

        Return CommandResult()

    End Function
    ''' <summary>
    ''' Fields are initiated first because InitiateCommand reads their condition text and
    ''' parameters. The connection is opened after the command exists, and the optional Where rules
    ''' come last.
    ''' </summary>
    Friend Overrides Sub Initiate()
        For Each field As FieldCondition In Fields
            field.Initiate()
        Next
        InitiateCommand()
        Connection.Open()
        If Not Me.Where Is Nothing Then
            CType(Where, ChecksCollection).Initiate()
        End If
    End Sub

    ''' <summary>
    ''' Writes a Query element with a Connection attribute and the subclass attributes. It then adds
    ''' either From and WhereFields children (custom query) or a Template attribute plus the
    ''' template's node, followed by the Where and Action children.
    ''' </summary>
    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim xElement As Xml.XmlElement = Document.CreateElement("Query", "")
        CustomGeneralFunctions.XmlNodeAppendAttribute(xElement, "Connection", _connection.Name)
        AppendAttributes(xElement.CreateNavigator())
        If _query_template Is Nothing Then
            Dim xFrom As Xml.XmlNode = Document.CreateElement("From")
            xFrom.InnerText = TableName
            xElement.AppendChild(xFrom)
            Dim xFields As Xml.XmlNode = Document.CreateElement("WhereFields")
            xElement.AppendChild(xFields)
            For Each field As FieldCondition In _fields
                xFields.AppendChild(field.GetNode())
            Next
        Else
            CustomGeneralFunctions.XmlNodeAppendAttribute(xElement, "Template", _query_template.Template.Name)
            xElement.AppendChild(_query_template.GetNode(Me))
        End If
        AppendWhereXml(xElement.CreateNavigator)
        AppendActionXml(xElement.CreateNavigator())

        Return xElement
    End Function

    Public Property TableName() As String
        Get
            Return _table
        End Get
        Set(ByVal value As String)
            _table = value
        End Set
    End Property
    ''' <summary>
    ''' The getter matches the attribute case-insensitively through ToUpper and returns the first
    ''' match cast to ValueFieldCondition, or Nothing when none matches. The setter replaces every
    ''' field whose attribute matches, keeping its position.
    ''' </summary>
    Default Public Property ValueField(ByVal attribute As String) As ValueFieldCondition
        Get
            For Each _field As FieldCondition In _fields
                If TypeOf _field Is FieldCondition AndAlso Not String.IsNullOrEmpty(_field.Attribute) Then
                    If attribute.ToUpper = _field.Attribute.ToUpper Then
                        Dim s As ValueFieldCondition = CType(_field, ValueFieldCondition)
                        Return s
                    End If
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As ValueFieldCondition)
            For i As Integer = 0 To _fields.Count - 1
                Dim _filed As FieldCondition = _fields(i)
                If Not String.IsNullOrEmpty(_filed.Attribute) AndAlso attribute.ToUpper = _filed.Attribute.ToUpper Then
                    _fields(i) = value
                End If
            Next
        End Set
    End Property
    Public ReadOnly Property Fields() As IEnumerable(Of FieldCondition)
        Get
            Return _fields
        End Get
    End Property
    ''' <summary>
    ''' Unlike ValueField, this compares case-sensitively and returns the first match as a plain
    ''' FieldCondition.
    ''' </summary>
    Public ReadOnly Property WhereCondition(ByVal attribute As String) As FieldCondition
        Get
            For Each _field As FieldCondition In _fields
                If _field.Attribute = attribute Then
                    Return _field
                End If
            Next
            Return Nothing
        End Get
    End Property
    Protected ReadOnly Property Command() As OleDbCommand
        Get
            Return _cmd
        End Get
    End Property
    Private _cmd As OleDbCommand
    Public ReadOnly Property Connection() As Connection
        Get
            Return _connection
        End Get
    End Property
    Public Overloads Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Query
        End Get
    End Property
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Query"
        End Get
    End Property


    ''' <summary>Writes the attributes that tell the kind of query rule (Exists, or RowCount and Condition).</summary>
    Protected MustOverride Sub AppendAttributes(ByVal definition As System.Xml.XPath.XPathNavigator)
    ''' <summary>
    ''' Besides its subclass meaning, this decides whether InitiateCommand closes a parenthesis.
    ''' </summary>
    Public MustOverride Property Cardinality() As CardinalityType
    ''' <summary>Runs the command for the current parameter values; True when the row passes.</summary>
    Protected MustOverride ReadOnly Property CommandResult() As Boolean
    ''' <summary>The SQL text before " FROM table".</summary>
    Public MustOverride ReadOnly Property SelectClause() As String

    Private _query_template As TemplateQuery

    ''' <summary>
    ''' Template rules take their message from the template; custom queries return a fixed text.
    ''' </summary>
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            If _query_template Is Nothing Then
                Return "Query rule."
            Else
                Return _query_template.DataRuleMessage(Me)
            End If
        End Get
    End Property
    Public Property QueryTemplate() As TemplateQuery
        Get
            Return _query_template
        End Get
        Set(ByVal value As TemplateQuery)
            _query_template = value
        End Set
    End Property
#Region " IDisposable Pattern"
    ''' <summary>
    ''' A non-empty Exists attribute on the definition selects ExistsQueryChecker; otherwise a
    ''' CardinalityQueryChecker is built from the same definition.
    ''' </summary>
    Public Shared Function CreateQueryCheck(ByVal xmlDefinition As System.Xml.XPath.IXPathNavigable, ByVal parent As FlatFileLibrary.IDataRule, ByVal column As FlatFileLibrary.DataSources.DataColumn) As GeneralChecker
        Dim xPath As Xml.XPath.XPathNavigator = xmlDefinition.CreateNavigator()
        Dim exists As String = CType(xPath.GetAttribute("Exists", ""), String)
        If String.IsNullOrEmpty(exists) Then
            Return New CardinalityQueryChecker(xmlDefinition, parent, column)
        Else
            Return New ExistsQueryChecker(xmlDefinition, parent, column)
        End If
    End Function
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable


    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs at most once. The command is disposed only if Initiate created it, while
        ' the connection is closed on any first explicit Dispose.
        If Not Me.disposedValue Then
            If disposing Then
                _connection.Close()
                If _cmd IsNot Nothing Then _cmd.Dispose()

            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
