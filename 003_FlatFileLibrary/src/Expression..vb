Imports Eval3.eval3lib
Imports System.Xml
Imports System.Reflection

''' <summary>
''' Examines value from the <paramref name="Column"/> or implicitly provided expression
'''  against the <see cref="Value"/> for the operator set by the <see cref="OperatorType"/>
''' </summary>
''' <remarks> Uses <see cref="Eval3.eval3lib.Evaluator">Evaluator</see> to compute expression using native .VB functions 
'''  evaluation. As <see cref="Condition"/> <see cref="VBExpressionChecker"/> uses Base to compare 
'''  expression evaluation result with the <see cref="Value"/> </remarks>
Public Class VBExpressionChecker
    Inherits FlatFileLibrary.CompareChecker

    ''' <summary>
    ''' Execute expression written using VB syntax
    ''' </summary>
    ''' <remarks>This evaluator works with in-build function only. To add abilities to evaluate functions from different libraries 
    ''' use <see cref="M:AddEnvironmentFunctions(object)"/>  method</remarks>
    Private WithEvents _evaluator As Evaluator

    ''' <summary>
    ''' Initiates the evaluator to evaluate fields as string
    ''' </summary>
    ''' <param name="expression">VB expression to evaluate</param>
    ''' <param name="condition">Comparison operator</param>
    ''' <param name="value">Result of comparison</param>
    ''' <param name="parent">Rule Parent</param>
    ''' <param name="column">Column for which value test is performed</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal expression As String, ByVal condition As EnumOperator, ByVal value As String, _
        ByVal parent As IDataRule, ByVal column As DataColumn)
        ' Call Base constructor
        MyBase.New(column, parent, condition, value)
        ' This must run after the base constructor, because the evaluator functions are built
        ' from Column.DataSource.Schema.
        SetObjectAttributes(expression)
    End Sub

    ''' <summary>
    ''' Set VB expression to be evaluated and add Evaluator functions
    ''' from this object and modEvaluator object
    ''' </summary>
    ''' <param name="expression">VB expression</param>
    ''' <remarks>Additionaly <see cref="Evaluator"/> assumes that all fields after the evaluation are strings 
    ''' therefore the built-in date functions will not work here </remarks>
    Private Sub SetObjectAttributes(ByVal expression As String)

        Me._expression = expression
        ' Create Evaluator object
        Me._evaluator = New Evaluator(Eval3.eParserSyntax.Vb, False)
        ' Add functions to evaluating schema
        Me._evaluator.AddEnvironmentFunctions(Me)
        ' Schema-aware functions come from the column's data source. They are fixed when the
        ' object is built, so a later change of data source does not reach them.
        Me._evaluator.AddEnvironmentFunctions(New EvaluationFunctions(Me.Column.DataSource.Schema))
        Me._expression = expression

    End Sub

#Region " --- Retrieve properties from Xml schema file ---"
    ''' <summary>
    ''' Parse xml node structure to store values
    ''' </summary>
    ''' <param name="definition">Expression check node at validation schema file </param>
    ''' <param name="parent">Field connected with this rule</param>
    ''' <remarks>Should not be called internally</remarks>
    Friend Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        ' Attributes read are VB, Value, Condition, Type and Format. Only Condition is
        ' required. The rest may be absent and become empty strings.
        MyBase.New(column, parent)
        Dim _expression As String
        With definition.CreateNavigator
            _expression = .GetAttribute("VB", "")
            Value = .GetAttribute("Value", "")
            OperatorString = .GetAttribute("Condition", "")
            Dim _field_type As String = .GetAttribute("Type", "")
            ' An empty or unknown Type becomes StringType through the property setter below.
            Me.ExpressionParametersType = _field_type
            Me._format = .GetAttribute("Format", "")
            If String.IsNullOrEmpty(Me.OperatorString) Then
                Throw New XmlException("Compare rule is missing Condition attribute")
            End If
        End With

        ' The evaluator is created only after the base constructor has set Column, which it
        ' needs for the schema functions.
        Me.SetObjectAttributes(_expression)
    End Sub
#End Region


#Region " --- Expression properties ---"

    Private _expression As String
    Private _format As String
    Private _type As EnumBenchmarkType

    ''' <summary>
    ''' Date/time Format of the vales where IsDate is expected
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Format() As String
        Get
            Return Me._format
        End Get
        Set(ByVal value As String)
            Me._format = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets expression for evaluation.
    ''' </summary>
    Public Property Expression() As String
        Get
            Return Me._expression
        End Get
        Set(ByVal value As String)
            Me._expression = value
        End Set
    End Property

    ''' <summary>
    ''' Type of the expected result 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParametersType() As EnumBenchmarkType
        Get
            Return Me._type
        End Get
        Set(ByVal value As EnumBenchmarkType)
            Me._type = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets type of comparable field
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property ExpressionParametersType() As String
        Get
            ' These names are the ones the setter accepts, so a Type attribute written by
            ' GetNode reads back to the same enum value.
            Select Case Me._type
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
        Set(ByVal Value As String)
            ' Anything other than String, Number or DateTime, including an empty value, falls
            ' back to string comparison.
            If Not String.IsNullOrEmpty(Value) Then
                Select Case Value

                    Case "String"
                        Me._type = EnumBenchmarkType.StringType
                    Case "Number"
                        Me._type = EnumBenchmarkType.[Numeric]
                    Case "DateTime"
                        Me._type = EnumBenchmarkType.DateType
                    Case Else
                        Me._type = EnumBenchmarkType.StringType
                End Select
            Else
                Me._type = EnumBenchmarkType.StringType
            End If


        End Set
    End Property

#End Region

    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return "Expression: " & Me._expression & " " & Me.OperatorString & " " & Me.Value & "."
        End Get
    End Property

    ''' <summary>
    ''' This needs Initiate to have run first, since it reads the parsed formula. The formula
    ''' result, turned into a string, is compared with the evaluated benchmark value.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Try
            Me.Condition.FirstValue = Evaluator.ConvertToString(Me._formula.value)
            Me.Condition.SecondValue = Me.EvaluatedValue
        Catch ex As ArgumentException
            Return False
        Catch ex As TargetInvocationException
            ' exception caused by function call
            Return False
        Catch ex As FormatException
            'mi.Invoke throws FormatException when could not convert value to double/datetime or string
            'while the delegate expects value of different type
            Return False
        End Try
        Return Me.Condition.Result
    End Function

    Public Overloads Overrides Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent)
        ' The base run comes first, then the parameterless Evaluate of the base class walks
        ' the rows.
        MyBase.RunChecks(wait)
        Me.Evaluate()
    End Sub

#Region " --- Construct XML schema ---"

    ''' <summary>
    ''' Creates node that presents Expression check
    ''' </summary>
    ''' <remarks>Called internally only</remarks>
    Friend Overrides Function GetNode() As System.Xml.XmlNode
        ' Attribute names match the ones the XML constructor reads, so a saved node can be
        ' loaded again.
        Dim xml_expression As XmlElement = Document.CreateElement("", "Expression", "")
        CustomGeneralFunctions.XmlNodeAppendAttribute(xml_expression, "VB", Me._expression)

        ' Add condition node
        CustomGeneralFunctions.XmlNodeAppendAttribute( _
            xml_expression, "Condition", Me.OperatorString)

        ' Add Value node
        CustomGeneralFunctions.XmlNodeAppendAttribute( _
            xml_expression, "Value", Me.Value)
        ' Format is left out when empty. Type is always written, so a node loaded without Type
        ' is saved back with Type="String".
        If Not String.IsNullOrEmpty(Me.Format) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute( _
             xml_expression, "Format", Me.Format)
        End If

        CustomGeneralFunctions.XmlNodeAppendAttribute( _
            xml_expression, "Type", Me.ExpressionParametersType)
        Me.AppendWhereXml(xml_expression.CreateNavigator)
        Me.AppendActionXml(xml_expression.CreateNavigator)
        Return xml_expression
    End Function
#End Region

#Region " --- Create rule object ---"
    ''' <summary>
    ''' Parse formula, requires output type, creates condition, validate field type against the condition type 
    ''' </summary>
    ''' <remarks></remarks>
    Private _formula As Eval3.eval3lib.Formula
    Friend Overrides Sub Initiate()
        MyBase.Initiate()
        ' The expression is parsed here and not in the constructor, so a change made through
        ' the Expression property before Initiate is the one that runs.
        Me._formula = Me._evaluator.Parse(Me._expression)
        Select Case Me._type
            Case EnumBenchmarkType.DateType
                ' The values given to these conditions are only placeholders. Evaluate
                ' replaces both FirstValue and SecondValue for every row.
                Me.Condition = New DateCondition(Now.ToString(Me._format), Me._format, OperatorType)
            Case EnumBenchmarkType.Numeric
                Me.Condition = New NumericCondition(Nothing, Me.OperatorType)
            Case EnumBenchmarkType.StringType
                Me.Condition = FlatFileLibrary.Condition.Create("dummy", OperatorType)
            Case Else
                Me.Condition = FlatFileLibrary.Condition.Create("dummy", Me.OperatorType)
        End Select
        ' The Where clause is set up only when it exists and holds at least one check.
        If Not (Me.Where Is Nothing) AndAlso Me.Where.Count > 0 Then
            ' Parse columns that are included into this rule
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            Dim col As ChecksCollection = Me.Where
            col.Initiate()
        End If
    End Sub
#End Region

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Expression"
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Expression
        End Get
    End Property
End Class
