' Checks a query by counting its rows and testing that count against a numeric condition. Each
' constructor sets up the base query and then builds one NumericCondition that holds the expected
' count and the operator. CommandResult puts the executed query's scalar into that condition and
' returns the outcome. AppendAttributes writes the count and operator back as RowCount and
' Condition, the same attributes the XML constructor reads.
Imports System.Xml
Imports System.Xml.XPath

    ''' <summary>
    ''' Compares the number of records returned by the query with the given count
    ''' </summary>
    ''' <remarks></remarks>
Public Class CardinalityQueryChecker
    Inherits QueryChecker
    Private _cond As NumericCondition

    Public Sub New(ByVal connection As Connection, ByVal templateName As String, ByVal queryName As String, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn, ByVal condition As String, ByVal rows As Integer)
        MyBase.New(connection, templateName, queryName, parent, column)
        ' The condition string is passed to NumericCondition as it is; the expected count becomes
        ' its second value and the query result its first.
        _cond = New NumericCondition(rows, condition)
    End Sub

    Public Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal recordsCount As Integer, ByVal conditionOperator As EnumOperator)
        MyBase.New(connection, tableName)
        _cond = New NumericCondition(recordsCount, conditionOperator)
    End Sub

    Public Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(definition, parent, column)
        Dim xmlnav As XPathNavigator = definition.CreateNavigator
        Dim cardinality As Integer
        Dim cardinalityString As String
        ' A missing RowCount attribute gives an empty string, which leads to the XmlException
        ' below instead of a zero count.
        cardinalityString = xmlnav.GetAttribute("RowCount", "")
        If Not String.IsNullOrEmpty(cardinalityString) Then
            Try
                ' The implicit string-to-Integer conversion throws for text such as "abc"; any
                ' such failure is rethrown as XmlException with the original as inner exception.
                cardinality = cardinalityString
            Catch ex As Exception
                Throw New XmlException("Cardinality should be numberic", ex)
            End Try
            Dim condition As String = xmlnav.GetAttribute("Condition", "")
            _cond = New NumericCondition(cardinality, condition)
        Else
            Throw New XmlException("Either Exists or Cardinality attributes should be provided in Query rule")
        End If
    End Sub

    Protected Overrides Sub AppendAttributes(ByVal definition As System.Xml.XPath.XPathNavigator)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for CardinalityQueryChecker AppendAttributes function.", "definition")
        definition.CreateAttribute("", "RowCount", "", _cond.SecondValue)
        definition.CreateAttribute("", "Condition", "", ConditionTypeParser.GetOperatorType(_cond.ConditionOperator))
    End Sub

    Overrides Property Cardinality() As CardinalityType
        Get
            Return CardinalityType.Condition
        End Get
        Set(ByVal value As CardinalityType)

        End Set
    End Property

    Protected Overrides ReadOnly Property CommandResult() As Boolean
        Get
            Try
                ' The scalar is stored as text in the condition's first value; a FormatException
                ' raised here makes the check fail instead of propagating.
                _cond.FirstValue = Command.ExecuteScalar().ToString
            Catch ex As FormatException
                Return False
            End Try
            Return _cond.Result
        End Get
    End Property

    Overrides ReadOnly Property SelectClause() As String
        Get
            Return "SELECT COUNT(*) "
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the expected count through the condition's second value, converting between
    ''' Integer and its string form.
    ''' </summary>
    Property RowsCount() As Integer
        Get
            Return _cond.SecondValue
        End Get
        Set(ByVal value As Integer)
            _cond.SecondValue = value.ToString
        End Set
    End Property

    Property Condition() As EnumOperator
        Get
            Return _cond.ConditionOperator
        End Get
        Set(ByVal Value As EnumOperator)
            _cond.ConditionOperator = Value
        End Set
    End Property

End Class
