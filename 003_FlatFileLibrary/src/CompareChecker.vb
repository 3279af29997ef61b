''' <summary>
''' Defines a checker that has the condition-value elements
''' </summary>
Partial Public MustInherit Class CompareChecker
    Inherits GeneralChecker

    ''' <summary>
    ''' Leaves the operator IsNotSet and the value Nothing, so both must be supplied through the
    ''' properties before Initiate.
    ''' </summary>
    Protected Sub New(ByVal column As DataSources.DataColumn, ByVal parent As IDataRule)
        MyBase.New(column, parent)
    End Sub

    ''' <summary>
    ''' Stores the operator as an enum and keeps its text form in step.
    ''' </summary>
    Protected Sub New(ByVal column As DataSources.DataColumn, ByVal parent As IDataRule, _
                      ByVal condition As EnumOperator, ByVal value As String)
        MyBase.New(column, parent)
        _operator = condition
        _operator_str = ConditionTypeParser.GetOperatorType(condition)
        _value = value
    End Sub

    ''' <summary>
    ''' While the enum is set, the text is regenerated from it. A string assigned here is read back
    ''' only while the operator is IsNotSet, and Initiate reparses it.
    ''' </summary>
    Public Property OperatorString() As String
        Get
            If _operator <> EnumOperator.IsNotSet Then
                Return ConditionTypeParser.GetOperatorType(_operator)
            Else
                Return _operator_str
            End If
        End Get
        Set(ByVal value As String)
            _operator_str = value
        End Set
    End Property

    ''' <summary>
    ''' Reparses the operator from the stored text and value, overwriting the enum. For IsLike and
    ''' RegularExpression the raw value is used. Any other operator compiles the value as a formula,
    ''' with evaluation functions for the column's schema and this checker as environments. Column
    ''' and its DataSource must be set first.
    ''' </summary>
    Friend Overrides Sub Initiate()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating CompareChecker", "Data Rule")
        _operator = ConditionTypeParser.GetOperatorType(_operator_str, _value)
        If _operator <> EnumOperator.RegularExpression And _
            _operator <> EnumOperator.IsLike Then
            _formulas2 = New FormulaCollection(_value)
            _formulas2.AddEnvironment(New EvaluationFunctions(Me.Column.DataSource.Schema))
            _formulas2.AddEnvironment(Me)
            _formulas2.Initiate()
        Else
            _formulas2 = Nothing
        End If
    End Sub

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal val As String)
            _value = val
        End Set
    End Property
    ''' <summary>
    ''' Returns the formula result once Initiate has compiled one; before that, and for IsLike or
    ''' RegularExpression, it returns the raw Value.
    ''' </summary>
    Protected ReadOnly Property EvaluatedValue() As String
        Get
            If _formulas2 IsNot Nothing Then
                Return _formulas2.Value
            Else
                Return Me.Value
            End If
        End Get
    End Property

    Public Property Condition() As Condition
        Get
            Return _cond
        End Get
        Set(ByVal value As Condition)
            _cond = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the text form in step, so a later Initiate reparses the same operator.
    ''' </summary>
    Public Property OperatorType() As EnumOperator
        Get
            Return _operator
        End Get
        Set(ByVal value As EnumOperator)
            _operator = value
            _operator_str = ConditionTypeParser.GetOperatorType(value)
        End Set
    End Property

    ''' <summary>
    ''' Starts as IsNotSet, which makes OperatorString fall back to the stored text.
    ''' </summary>
    Private _operator As EnumOperator = EnumOperator.IsNotSet
    Private _operator_str As String
    Private _value As String
    Private _formulas2 As FormulaCollection
    Private _cond As Condition

End Class
