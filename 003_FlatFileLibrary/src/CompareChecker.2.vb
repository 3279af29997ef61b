' Holds the operator, comparison value and Condition object shared by compare-type rules. The
' operator is kept both as an enum and as text: OperatorType updates both together, while
' OperatorString stores only text, which Initiate later turns into the enum. Initiate also parses
' the value as formulas, evaluated against schema functions and the rule itself, unless the
' operator is a regular expression or like match.
Partial Public MustInherit Class CompareChecker

    Inherits GeneralChecker

    Protected Sub New(ByVal column As DataColumn, ByVal parent As IDataRule)
        MyBase.New(column, parent)
    End Sub
    ''' <summary>
    ''' Creates new check class
    ''' </summary>
    ''' <param name="column">Column to be checked</param>
    ''' <param name="parent">Parent for the check</param>
    ''' <param name="condition">Condition for the check</param>
    ''' <param name="value">Value to compare with</param>
    Protected Sub New(ByVal column As DataColumn, ByVal parent As IDataRule, ByVal condition As EnumOperator, ByVal value As String)
        MyBase.New(column, parent)

        _operator = condition
        _value = value

    End Sub

    Public Property OperatorString() As String
        Get
            ' Once the enum is set, it takes precedence over any stored text until Initiate
            ' derives the enum again.
            If Me._operator <> EnumOperator.IsNotSet Then
                Return Condition.GetOperatorType(Me._operator)
            End If

            Return Me._operator_str
        End Get
        Set(ByVal value As String)
            Me._operator_str = value
        End Set
    End Property


    Friend Overrides Sub Initiate()

        If GlobalErr.DefaultSwitch.TraceInfo Then _
        Trace.WriteLine("Initiating CompareChecker", "Data Rule")

        Me._operator = Condition.GetOperatorType(Me._operator_str, Me._value)

        ' Regular expression and like patterns stay raw text; every other operator parses the
        ' value as formulas, with both environments added before the collection's Initiate.
        If Not Me._operator = EnumOperator.RegularExpression AndAlso _
           Not Me._operator = EnumOperator.IsLike Then

            Me._formulas = New FormulaCollection(Me._value)
            Me._formulas.AddEnvironment(New EvaluationFunctions(Me.Column.DataSource.Schema))
            Me._formulas.AddEnvironment(Me)
            Me._formulas.Initiate()

        Else
            Me._formulas = Nothing
        End If


    End Sub

    Private _formulas As FormulaCollection

    ''' <summary>
    ''' Value to be compared with
    ''' </summary>
    ''' <value></value>
    Public Property Value() As String
        Get
            Return Me._value
        End Get
        Set(ByVal value As String)
            Me._value = value
        End Set
    End Property
    Protected ReadOnly Property EvaluatedValue() As String
        Get
            ' Before Initiate runs, _formulas is unset and the raw value is returned.
            If Not Me._formulas Is Nothing Then
                Return Me._formulas.Value
            Else
                Return Me.Value
            End If
        End Get
    End Property

    Public Property Condition() As Condition
        Get
            Return Me._cond
        End Get
        Set(ByVal value As Condition)
            Me._cond = value
        End Set
    End Property


    Public Property OperatorType() As EnumOperator
        Get
            Return Me._operator
        End Get
        Set(ByVal value As EnumOperator)
            Me._operator = value
            Me._operator_str = Condition.GetOperatorType(value)
        End Set
    End Property
End Class
