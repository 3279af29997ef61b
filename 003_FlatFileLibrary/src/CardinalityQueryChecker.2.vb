Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath
''' <summary>
''' QueryChecker calculates number of rows returned by the query.
''' </summary>
Public Class CardinalityQueryChecker
    Inherits QueryChecker
    ''' <summary>
    ''' Overload constructor 
    ''' </summary>
    ''' <param name="connection">Connection should provide the way to connect to the file database.</param>
    ''' <param name="templateName">Template name should contain the name of the template xml file.</param>
    ''' <param name="queryName">Query name should contain the sql query name.</param>
    ''' <param name="parent">The parent class that contains implementation of the IDataRule.Where property.</param>
    ''' <param name="column">Column under validation.</param>
    ''' <param name="condition">Condition of number of rows</param>
    ''' <param name="rows">Number of rows returned by the query.</param>
    Public Sub New(ByVal connection As Connection, ByVal templateName As String, _
                   ByVal queryName As String, _
                   ByVal parent As IDataRule, _
                   ByVal column As DataColumn, _
                   ByVal condition As String, _
                   ByVal rows As Integer)
        MyBase.New(connection, templateName, queryName, parent, column)

        _cond = New NumericCondition(rows, condition)
    End Sub
    ''' <summary>
    ''' Overload constuctor
    ''' </summary>
    ''' <param name="connection">Connection should provide the way to connect to the file database.</param>
    ''' <param name="tableName">Template name should contain the name of the template xml file.</param>
    ''' <param name="recordsCount">Number of rows returned by the query.</param>
    ''' <param name="conditionOperator">Condition of number of rows</param>
    Public Sub New(ByVal connection As Connection, ByVal tableName As String, _
                   ByVal recordsCount As Integer, _
                   ByVal conditionOperator As EnumOperator)
        MyBase.New(connection, tableName)
        _cond = New NumericCondition(recordsCount, conditionOperator)
    End Sub
    ''' <inheritdoc />
    ''' <remarks>
    ''' <para>The xml definition should contain the following attributes:</para>
    ''' <list type="bullet">
    ''' <item><description>
    ''' RowCount 
    ''' </description></item>
    ''' <item><description>
    ''' Condition
    ''' </description></item>
    ''' </list>
    ''' </remarks>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(definition, parent, column)

        Dim nav As XPathNavigator = definition.CreateNavigator

        Dim rows_att As String = nav.GetAttribute("RowCount", "")
        ' RowCount is required. A missing or empty attribute raises XmlException.
        If Not String.IsNullOrEmpty(rows_att) Then
            Dim rows As Integer
            Try
                ' CInt accepts text such as "7" and rounds decimals such as "7.6" to 8. Any text
                ' it cannot convert becomes an XmlException wrapping the original error.
                rows = CInt(rows_att)
            Catch ex As Exception
                Throw New XmlException("Cardinality should be numberic", ex)
            End Try
            Dim cond_op As String = nav.GetAttribute("Condition", "")

            ' The operator text from the Condition attribute is interpreted by NumericCondition.
            _cond = New NumericCondition(rows, cond_op)
        Else
            Throw New XmlException("Either Exists or Cardinality attributes should be provided in Query rule")
        End If
    End Sub
    ''' <inheritdoc />
    Protected Overrides Sub AppendAttributes(ByVal definition As XPathNavigator)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for CardinalityQueryChecker AppendAttributes function.", "definition")

        ' These attributes mirror what the XML constructor reads, so a rule written out here can
        ' be recreated from its node.
        definition.CreateAttribute("", "RowCount", "", _cond.SecondValue)
        definition.CreateAttribute("", "Condition", "", FlatFileLibrary.Condition.GetOperatorType(_cond.a))
    End Sub

    Private _cond As NumericCondition
    ''' <inheritdoc />
    Public Overrides Property Cardinality() As CardinalityType
        Get
            ' This rule always compares counts, so assignments to this property are ignored.
            Return CardinalityType.Condition
        End Get
        Set(ByVal value As CardinalityType)

        End Set
    End Property

    Protected Overrides ReadOnly Property CommandResult() As Boolean
        Get
            Try
                ' The COUNT result becomes the first operand and RowCount the second. For example,
                ' 3 returned rows with RowCount 0 and a greater-than operator pass the row.
                _cond.FirstValue = Command.ExecuteScalar.ToString
            Catch ex As FormatException
                Return False
            End Try

            Return _cond.Result
        End Get
    End Property

    Public Overrides ReadOnly Property SelectClause() As String
        Get
            Return "SELECT COUNT(*) "
        End Get
    End Property
    ''' <summary>
    ''' Returns number of rows to be used as a second condition operand.
    ''' </summary>
    ''' <value>Returns integer number</value>
    ''' <returns>Number of rows</returns>
    Public Property RowsCount() As Integer
        Get
            ' The limit is stored as text in the condition, so it is converted in both directions.
            Return CInt(_cond.SecondValue)
        End Get
        Set(ByVal value As Integer)
            _cond.SecondValue = value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Returns condition operator to be used.
    ''' </summary>
    ''' <value>Returns condition operator to be used.</value>
    ''' <returns>Condition operator</returns>
    Public Property Condition() As EnumOperator
        Get
            Return _cond.a
        End Get
        Set(ByVal value As EnumOperator)
            _cond.a = value
        End Set
    End Property
End Class
