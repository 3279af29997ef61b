' Base class for rules that check each row against an OleDb query, either one built from a table
' name plus field conditions or one described by a named template. A rule is configured by a
' constructor or the XML definition, and CreateQueryCheck chooses the concrete subclass. Initiate
' then prepares the field conditions, builds one reusable command and opens the connection. For
' each row, Evaluate refreshes the condition parameters and reads CommandResult. Dispose closes
' the connection and releases the command.
Imports System.Xml.XPath
Imports System.Data.OleDb
Imports System.Xml

Public MustInherit Class QueryChecker
    Inherits GeneralChecker
    Implements IDisposable

#Region " Initiators "

    Protected Sub New(ByVal connection As Connection, ByVal tableName As String)
        _table = tableName
        _connection = connection
    End Sub

    ''' <summary>
    ''' Table-based form: the field conditions and the FROM clause come from later AddField calls
    ''' and the table name.
    ''' </summary>
    Protected Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        _table = tableName
        _connection = connection
    End Sub

    ''' <summary>
    ''' Template-based form: the template is looked up by name in the column's table schema, and the
    ''' query is built from it.
    ''' </summary>
    Protected Sub New(ByVal connection As Connection, ByVal templateName As String, ByVal queryName As String, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        _connection = connection
        _template = column.Table.Schema.Templates(templateName)
        _query_template = New TemplateQuery(queryName, Me)
    End Sub

    ''' <summary>
    ''' Reads the Connection attribute to pick a schema connection by name. Without a Template
    ''' attribute, the From child's inner XML becomes the table name and each WhereFields child
    ''' becomes a field condition. With one, the first child element is the template query
    ''' definition.
    ''' </summary>
    Protected Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        Dim node As XPathNavigator
        Dim xpathNodes As XPathNodeIterator
        Dim connectionName As String
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for QueryChecker initialiser.", "definition")
        Dim nav = definition.CreateNavigator()
        connectionName = nav.GetAttribute("Connection", "")
        _connection = Me.Column.DataSource.Schema.Connections(connectionName)
        Dim templateName As String = nav.GetAttribute("Template", "")
        If String.IsNullOrEmpty(templateName) Then
            ' A separate navigator is moved to From, so nav stays on the rule element for the
            ' WhereFields select that follows.
            Dim queryNav As XPathNavigator = nav.CreateNavigator
            queryNav.MoveToChild("From", "")
            TableName = queryNav.InnerXml
            xpathNodes = nav.Select("WhereFields/*")
            For Each node In xpathNodes
                AddField(node)
            Next
        Else
            _template = parent.Column.DataSource.Schema.Templates(templateName)
            nav.MoveToFirstChild()
            _query_template = New TemplateQuery(CType(nav, IXPathNavigable), Me)
        End If
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Forwards to the template query, so this overload only applies to template-based checkers.
    ''' </summary>
    Public Sub AddField(ByVal queryName As String, ByVal attribute As String, ByVal value As String, ByVal condition As EnumOperator)
        _query_template.AddField(queryName, attribute, value, condition)
    End Sub


    ''' <summary>
    ''' Sets Owner so the condition refers back to this checker.
    ''' </summary>
    Public Sub AddField(ByVal field As FieldCondition)
        _fields.Add(field)
        field.Owner = Me
    End Sub


    ''' <summary>
    ''' Chooses the condition type by element name; elements other than ValueField and MapField are
    ''' ignored.
    ''' </summary>
    Friend Sub AddField(ByVal xNavigator As XPathNavigator)
        Dim nav = xNavigator.CreateNavigator
        Select Case nav.LocalName
            Case "ValueField"
                AddField(New ValueFieldCondition(nav, Me))
            Case "MapField"
                AddField(New MappedFieldCondition(nav, Me, Column))
        End Select
    End Sub


    ''' <summary>
    ''' Keeps the new field at the old field's position. If oldField is not in the list, IndexOf
    ''' gives -1 and Insert throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ReplaceField(ByVal oldField As FieldCondition, ByVal newField As FieldCondition)
        Dim location As Integer = _fields.IndexOf(oldField)
        _fields.Remove(oldField)
        _fields.Insert(location, newField)
    End Sub


    Public Sub RemoveField(ByVal field As FieldCondition)
        _fields.Remove(field)
    End Sub


    ''' <summary>
    ''' Builds one parameterised command from SelectClause, the table and the field conditions. The
    ''' first condition is prefixed with WHERE and each later one with AND. With a table T and
    ''' conditions whose texts are c1 and c2, the text becomes SelectClause + " FROM T WHERE c1 AND
    ''' c2". Each condition adds its own parameters in the same order as its text.
    ''' </summary>
    Private Sub InitiateCommand()
        Dim field_condition As FieldCondition
        Dim command_text As String
        Dim firstCondition As Boolean
        _cmd = New OleDbCommand
        command_text = String.Concat(SelectClause, " FROM ", _table)
        firstCondition = True
        For Each field_condition In _fields
            With field_condition
                If firstCondition Then
                    command_text = String.Concat(command_text, " WHERE ")
                    firstCondition = False
                Else
                    command_text = String.Concat(command_text, " AND ")
                End If
                command_text = String.Concat(command_text, .ConditionText)
                .AddParameters(_cmd)
            End With
        Next
        ' For every cardinality other than Condition, a closing parenthesis is appended after the
        ' conditions.
        If Cardinality <> CardinalityType.Condition Then command_text = String.Concat(command_text, ")")
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, command_text, "Command Sql")
        _cmd.CommandText = command_text
        _cmd.CommandType = CommandType.Text
        _cmd.Connection = Connection.b
    End Sub


    Public Overrides Sub RunChecks(ByVal wait As Threading.AutoResetEvent)
        MyBase.RunChecks(wait)
        Evaluate()
    End Sub


    ''' <summary>
    ''' A blank value never reaches the database: it passes only when the column allows blanks.
    ''' Otherwise each condition refreshes its parameters on the shared command before CommandResult
    ''' is read.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Dim bDoesExist As Boolean
        If String.IsNullOrEmpty(Column.Item(row)) Then
            If Column.AllowBlankValues Then
                Return True
            Else
                Return False
            End If
        End If
        For Each condition As FieldCondition In _fields
            condition.UpdateParameters()
        Next
        bDoesExist = CommandResult
        Return bDoesExist
    End Function


#Region " Abstract Functions "

    ''' <summary>
    ''' Conditions are initiated before InitiateCommand, which reads their ConditionText and
    ''' parameters. The connection is opened once here and stays open until Dispose.
    ''' </summary>
    Friend Overrides Sub Initiate()
        For Each item As FieldCondition In Fields
            item.Initiate()
        Next
        InitiateCommand()
        Connection.Open()
        If Not Where Is Nothing Then CType(Where, ChecksCollection).Initiate()
    End Sub


    ''' <summary>
    ''' Writes a Query element that the XML constructor can read back. Without a template it writes
    ''' a From child and WhereFields children; otherwise it writes a Template attribute and the
    ''' template's node.
    ''' </summary>
    Friend Overrides Function GetNode() As XmlNode
        Dim myElement As XmlElement
        Dim field As FieldCondition
        Dim fromNode As XmlNode
        Dim fields As XmlNode

        myElement = Document.CreateElement("Query", "")
        XmlNodeAppendAttribute(myElement, "Connection", _connection.Name)
        AppendAttributes(myElement.CreateNavigator)
        If _query_template Is Nothing Then
            fromNode = Document.CreateElement("From")
            fromNode.InnerText = TableName
            myElement.AppendChild(fromNode)

            fields = Document.CreateElement("WhereFields")
            myElement.AppendChild(fields)

            For Each field In _fields
                fields.AppendChild(field.GetNode)
            Next
        Else
            XmlNodeAppendAttribute(myElement, "Template", _query_template.Template.Name)
            ' The template node is appended before the Where and Action XML, because the
            ' constructor reads the template definition from the first child element.
            myElement.AppendChild(_query_template.GetNode)
        End If
        AppendWhereXml(myElement.CreateNavigator)
        AppendActionXml(myElement.CreateNavigator)
        Return myElement
    End Function

#End Region

#End Region

#Region " Properties & Members "

    ''' <summary>
    ''' Field conditions in the order they appear in the WHERE clause; the list is created empty for
    ''' every instance.
    ''' </summary>
    Private _fields As New List(Of FieldCondition)
    Private _table As String
    Private _connection As Connection
    Private _template As Template
    Private _query_template As TemplateQuery
    Private _cmd As OleDbCommand


    Public Property TableName() As String
        Get
            Return _table
        End Get
        Set(ByVal value As String)
            _table = value
        End Set
    End Property


    Public ReadOnly Property Template() As Template
        Get
            Return _template
        End Get
    End Property


    Public ReadOnly Property Fields() As IEnumerable(Of FieldCondition)
        Get
            Return _fields
        End Get
    End Property


    Protected ReadOnly Property Command() As OleDbCommand
        Get
            Return _cmd
        End Get
    End Property


    Public ReadOnly Property Connection() As Connection
        Get
            Return _connection
        End Get
    End Property


    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Query
        End Get
    End Property


    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Query"
        End Get
    End Property


    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            If _query_template Is Nothing Then
                Return "Query rule."
            Else
                Return _query_template.DataRuleMessage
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


    ''' <summary>
    ''' A definition with a non-empty Exists attribute produces an ExistsQueryChecker.
    ''' </summary>
    Public Shared Function CreateQueryCheck(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn) As GeneralChecker
        Dim nav As XPathNavigator
        Dim existsField As String
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for QueryChecker CreateQueryCheck function.", "definition")
        nav = definition.CreateNavigator()
        existsField = nav.GetAttribute("Exists", "")
        If String.IsNullOrEmpty(existsField) Then
            'Default to cardinality query checker
            Return New CardinalityQueryChecker(definition, parent, column)
        Else
            Return New ExistsQueryChecker(definition, parent, column)
        End If
    End Function


    Private disposedValue As Boolean

    ''' <summary>
    ''' Managed cleanup runs only once and only when disposing is True; the flag is set on every
    ''' call.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                _connection.Close()
                If Not _cmd Is Nothing Then _cmd.Dispose()
            End If
        End If
        disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
