' Checks each row by evaluating a VB-syntax expression with the Eval3 evaluator and comparing its
' text result with the rule's Value through a Condition. The rule is built either from arguments
' or from an Expression XML element, and GetNode writes the same attributes back. Initiate parses
' the expression once and creates a Condition of the configured type. Evaluate then fills that
' Condition for every row with the expression result and EvaluatedValue.
Imports Eval3
Imports Eval3.eval3lib
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports FlatFileLibrary.DataSources

Public Class VBExpressionChecker : Inherits CompareChecker

    Public Sub New(ByVal expression As String, ByVal condition As EnumOperator, ByVal value As String, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent, condition, value)
        SetObjectAttributes(expression)
    End Sub

    Private WithEvents _evaluator As Evaluator

    Private Sub SetObjectAttributes(ByVal expression As String)
        _expression = expression
        ' Registers this checker and an EvaluationFunctions built over the column's schema as
        ' environment functions, so the expression can call functions from both.
        _evaluator = New Evaluator(eParserSyntax.Vb, False)
        _evaluator.AddEnvironmentFunctions(Me)
        _evaluator.AddEnvironmentFunctions(New EvaluationFunctions(Column.DataSource.Schema))
        _expression = expression
    End Sub
    Friend Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        Dim node As XPathNavigator = definition.CreateNavigator
        Dim expressionText As String = node.GetAttribute("VB", "")
        Me.Value = node.GetAttribute("Value", "")
        Me.OperatorString = node.GetAttribute("Condition", "")
        Dim typeName As String = node.GetAttribute("Type", "")
        Me.ExpressionParametersType = typeName
        _format = node.GetAttribute("Format", "")
        ' Condition is the only attribute that must be present. XPathNavigator.GetAttribute
        ' returns an empty string for a missing VB, Value, Type or Format, and an empty Type
        ' becomes StringType.
        If String.IsNullOrEmpty(Me.OperatorString) Then
            Throw New XmlException("Compare rule is missing Condition attribute")
        End If
        SetObjectAttributes(expressionText)
    End Sub

    Public Property Format() As String
        Get
            Return _format
        End Get
        Set(ByVal value As String)
            _format = value
        End Set
    End Property
    Public Property Expression() As String
        Get
            Return _expression
        End Get
        Set(ByVal value As String)
            _expression = value
        End Set
    End Property
    Public Property ParametersType() As EnumBenchmarkType
        Get
            Return _type
        End Get
        Set(ByVal value As EnumBenchmarkType)
            _type = value
        End Set
    End Property

    ''' <summary>
    ''' Maps between the Type attribute text and _type. Empty or unrecognised text becomes
    ''' StringType, and the getter returns "String" for any enum value outside the three named ones.
    ''' </summary>
    Friend Property ExpressionParametersType() As String
        Get
            Select Case _type
                Case EnumBenchmarkType.DateType
                    Return "DateTime"
                Case EnumBenchmarkType.StringType
                    Return "String"
                Case EnumBenchmarkType.Numeric
                    Return "Number"
                Case Else
                    Return "String"
            End Select
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                Select Case value
                    Case "String"
                        _type = EnumBenchmarkType.StringType
                    Case "Number"
                        _type = EnumBenchmarkType.Numeric
                    Case "DateTime"
                        _type = EnumBenchmarkType.DateType
                    Case Else
                        _type = EnumBenchmarkType.StringType
                End Select
            Else
                _type = EnumBenchmarkType.StringType
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return "Expression: " & _expression & " " & OperatorString & " " & Value & "."
        End Get
    End Property

    ''' <summary>
    ''' Relies on Initiate having parsed _formula. Argument, conversion and format errors, including
    ''' exceptions thrown by functions invoked from the expression, make the row fail with False
    ''' instead of stopping the run.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Try
            Condition.FirstValue = Evaluator.ConvertToString(_formula.value)
            Condition.SecondValue = EvaluatedValue
        Catch ex As ArgumentException
            Return False
        Catch ex As Reflection.TargetInvocationException
            Return False
        Catch ex As FormatException
            Return False
        End Try

        Return Condition.Result

    End Function
    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim node As XmlElement = Document.CreateElement("", "Expression", "")
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "VB", _expression)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Condition", OperatorString)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Value", Value)
        ' Format is written only when set, so reloading the node gives an empty format again.
        If Not String.IsNullOrEmpty(Format) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Format", Format)
        End If
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Type", ExpressionParametersType)
        AppendWhereXml(node.CreateNavigator)
        AppendActionXml(node.CreateNavigator)

        Return node
    End Function
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Expression"
        End Get
    End Property

    Friend Overrides Sub Initiate()

        MyBase.Initiate()

        ' Parsed once here; each Evaluate call re-runs the parsed command for its row.
        _formula = _evaluator.Parse(_expression)
        ' The first values given here are placeholders, because Evaluate overwrites FirstValue for
        ' every row; only the comparison type and the operator matter. For example, Type "Number"
        ' gives a NumericCondition that starts at 0.
        Select Case _type
            Case EnumBenchmarkType.DateType
                Condition = New DateCondition(Now.ToString(_format), _format, OperatorType)
            Case EnumBenchmarkType.Numeric
                Condition = New NumericCondition(0, OperatorType)
            Case EnumBenchmarkType.StringType
                Condition = ConditionCreator.Create("dummy", OperatorType)
            Case Else
                Condition = ConditionCreator.Create("dummy", OperatorType)
        End Select
        ' Where-clause rules are initiated together with this rule so they are ready before any
        ' row is evaluated.
        If Not Me.Where Is Nothing AndAlso Me.Where.Count > 0 Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            CType(Me.Where, ChecksCollection).Initiate()
        End If
    End Sub

    Private _expression As String
    Private _type As EnumBenchmarkType
    Private _format As String
    Private _formula As Eval3.eval3lib.Command

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Expression
        End Get
    End Property
End Class
