Imports System.Xml
Imports System.Xml.XPath
Imports Eval3
Imports Eval3.eval3lib

Namespace DataSources

''' <summary>
''' Calculated column: its value in each row is a VB expression, for example
''' <c>&lt;Expression Name="Total" VB="CDbl(Field(&quot;Price&quot;)) * CInt(Field(&quot;Qty&quot;))"/&gt;</c>.
''' Field(name) reads another column of the same row; the schema's functions (EvaluationFunctions)
''' can be called too. Values are computed by PopulateValues once the rows are loaded.
''' </summary>
Public Class ExpressionColumn
    Inherits DataColumn

    Private _expression As String
    Private _values As New List(Of String)
    Private _row As Integer

    Friend Sub New(ByVal definition As XPathNavigator, ByVal source As DataSource)
        MyBase.New(definition, source)
        _expression = definition.GetAttribute("VB", "")
    End Sub

    Public Sub New(ByVal source As DataSource, ByVal name As String, ByVal expression As String)
        MyBase.New(source, name)
        _expression = expression
    End Sub

    Public Property Expression() As String
        Get
            Return _expression
        End Get
        Set(ByVal value As String)
            _expression = value
        End Set
    End Property

    ''' <summary>
    ''' Computes the column's value for every loaded row of its data source.
    ''' </summary>
    Public Sub PopulateValues()
        _values.Clear()
        If String.IsNullOrEmpty(_expression) Then Return
        Dim evaluator As New Evaluator(eParserSyntax.Vb, False)
        evaluator.AddEnvironmentFunctions(Me)
        evaluator.AddEnvironmentFunctions(New EvaluationFunctions(DataSource.Schema))
        Dim formula As opCode = evaluator.Parse(_expression)
        For _row = 0 To DataSource.RowsCount - 1
            Try
                _values.Add(Evaluator.ConvertToString(formula.value))
            Catch ex As Reflection.TargetInvocationException
                ' As a rule does with a value it cannot read: the row is a data error, and the run goes on.
                _values.Add(Nothing)
                DataSource.AddError(Me, _row + 1, Nothing, Nothing, New DummyDataRule(Me, ex))
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Value of another column of the row being calculated.
    ''' </summary>
    Public ReadOnly Property Field(ByVal name As String) As String
        Get
            Return DataSource.Column(name)(_row)
        End Get
    End Property

    Default Public Overrides Property Cell(ByVal index As Integer) As String
        Get
            Return _values(index)
        End Get
        Set(ByVal value As String)
            _values(index) = value
        End Set
    End Property

    Public Overrides ReadOnly Property ColumnType() As DataColumnType
        Get
            Return DataColumnType.Expression
        End Get
    End Property

    ''' <summary>
    ''' Written as an Expression element: the Column element's attributes and rules, and VB.
    ''' </summary>
    Public Overrides Function GetNode() As XmlNode
        Dim column As XmlNode = MyBase.GetNode()
        Dim node As XmlNode = Document.CreateElement("Expression")
        For Each attribute As XmlAttribute In column.Attributes
            node.Attributes.Append(CType(attribute.Clone(), XmlAttribute))
        Next
        XmlNodeAppendAttribute(node, "VB", _expression)
        While column.HasChildNodes
            node.AppendChild(column.FirstChild)
        End While
        Return node
    End Function

End Class
End Namespace
