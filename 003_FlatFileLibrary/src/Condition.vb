' Serves as the base for field conditions: the benchmark (SecondValue) and the operator are set
' first, then each field value goes into FirstValue and Result reports whether it matches. Setting
' ConditionOperator binds a private delegate to one of the Evaluate* methods, which subclasses
' implement for their own value type. The = and != bindings read SecondValue, so the benchmark
' must already be set when the operator is assigned. Result handles an unset operator and blank
' field values before it calls the bound evaluator. Shared helpers classify benchmark text for
' ConditionCreator and check how many benchmark values an operator accepts.
Imports System.Security.Permissions
Imports System.Text.RegularExpressions

Public MustInherit Class Condition
	''' <summary>
	''' Set by subclasses' FirstValue setters when the field text is blank; Result reads it before
	''' calling the bound evaluator.
	''' </summary>
	Private _is_empty_value As Boolean
	''' <summary>
	''' While this stays IsNotSet, Result returns True without evaluating anything.
	''' </summary>
	Private _condition_type As EnumOperator = EnumOperator.IsNotSet
	Private _benchmark_type As EnumBenchmarkType = EnumBenchmarkType.None
	''' <summary>
	''' Holds the inverse of AllowBlankValues. Its default of False means a bare instance allows
	''' blanks, so Result returns True for a blank field under a comparison operator.
	''' </summary>
	Private _required As Boolean
	''' <summary>
	''' Stays Nothing until ConditionOperator is assigned. Result calls it only after its IsNotSet
	''' check.
	''' </summary>
	Private Evaluate As EvalFunc
	Private _two_nulls_are_equal As Boolean = True

	Protected Property IsEmptyValue() As Boolean
		Get
			Return Me._is_empty_value
		End Get
		Set(ByVal value As Boolean)
			Me._is_empty_value = value
		End Set
	End Property

	Public Property TwoNullsAreEqual() As Boolean
		Get
			Return _two_nulls_are_equal
		End Get
		Set(ByVal value As Boolean)
			_two_nulls_are_equal = value
		End Set
	End Property

	Public MustOverride Property FirstValue() As String
	Public MustOverride Property SecondValue() As String

	''' <summary>
	''' Gives the operator text and then the benchmark, e.g. Greater with benchmark 5 gives "&gt;
	''' 5". The null tests have no benchmark, so they give just "IS NULL" or "IS NOT NULL".
	''' </summary>
	Public Overrides Function ToString() As String
		Select Case Me._condition_type
			Case EnumOperator.IsNull, EnumOperator.IsNotNull
				Return ConditionTypeParser.GetOperatorType(Me._condition_type)
			Case Else
				Return ConditionTypeParser.GetOperatorType(Me._condition_type) & " " & Me.SecondValue
		End Select
	End Function

#Region "Static"
	''' <summary>
	''' Returns the position of the first entry in RegExpDateFormats that matches the whole string
	''' (anchored with ^ and $), or -1 for Nothing or no match. ConditionCreator uses this position
	''' as an index into ConditionDateFormat.DateFormats, so the two lists must stay in the same
	''' order.
	''' </summary>
	Friend Shared Function IsDateFormat(ByVal value As String) As Integer
		If value Is Nothing Then Return -1
		Dim i As Integer = 0
		For Each v As String In ConditionDateFormat.RegExpDateFormats
			If System.Text.RegularExpressions.Regex.IsMatch(value, "^" & v & "$") Then Return i
			i += 1
		Next
		Return -1
	End Function


	''' <summary>
	''' Classifies benchmark text so ConditionCreator can choose a subclass, and the order of the
	''' checks decides the result. For example, "7" with IN becomes NumericArray because a single
	''' number counts as a one-item list, while "7" with &gt; becomes Numeric, provided no date
	''' pattern matches first.
	''' </summary>
	Friend Shared Function GetValueType(ByVal value As String, ByVal oper As EnumOperator) As EnumBenchmarkType
		If oper = EnumOperator.IsLike Then Return EnumBenchmarkType.StringType
		If oper = EnumOperator.RegularExpression Then Return EnumBenchmarkType.StringType
		' A blank benchmark with = or != gives None, and ConditionCreator then builds a
		' StringCondition for it.
		If oper = EnumOperator.IsEqual OrElse oper = EnumOperator.NotEquals Then
			If String.IsNullOrEmpty(value) Then Return EnumBenchmarkType.None
		End If
		If String.IsNullOrEmpty(value) Then
			If oper = EnumOperator.IsNull OrElse oper = EnumOperator.IsNotNull Then
				Return EnumBenchmarkType.None
			End If
		End If
		' Dates are tested before numbers, so text that matches a date pattern is never classed as
		' numeric.
		If IsDateFormat(value) >= 0 Then Return EnumBenchmarkType.DateType

		' Passing Nothing as the format makes each piece of the list be matched against the date
		' patterns.
		If DateCondition.IsListOfDates(value, Nothing) Then Return EnumBenchmarkType.DateArray
		If NumericCondition.IsListOfNumbers(value) AndAlso _
		 (oper = EnumOperator.IsIn OrElse oper = EnumOperator.IsBetween) Then Return EnumBenchmarkType.NumericArray
		If IsNumeric(value) Then Return EnumBenchmarkType.Numeric
		' Delimited text under any other operator falls through to a single StringType benchmark.
		If StringCondition.ContainsDelimiter(value) AndAlso _
			(oper = EnumOperator.IsIn OrElse oper = EnumOperator.IsBetween) Then Return EnumBenchmarkType.StringArray
		Return EnumBenchmarkType.StringType
	End Function
#End Region

	''' <summary>
	''' Assigning the operator rebinds Evaluate. For = and !=, SecondValue is read at that moment:
	''' an empty benchmark binds the null tests instead, e.g. = with no benchmark binds
	''' EvaluateIsNull. For that reason the benchmark has to be set first.
	''' </summary>
	Public Property ConditionOperator() As EnumOperator
		Get
			Return _condition_type
		End Get
		Set(ByVal value As EnumOperator)
			_condition_type = value
			Select Case value
				Case EnumOperator.IsEqual
					If String.IsNullOrEmpty(Me.SecondValue) Then
						Me.Evaluate = AddressOf Me.EvaluateIsNull
					Else
						Me.Evaluate = AddressOf Me.EvaluateEquals
					End If
				Case EnumOperator.NotEquals
					If String.IsNullOrEmpty(Me.SecondValue) Then
						Me.Evaluate = AddressOf Me.EvaluateNotNull
					Else
						Me.Evaluate = AddressOf Me.EvaluateNotEquals
					End If
				Case EnumOperator.Greater : Me.Evaluate = AddressOf Me.EvaluateGreater
				Case EnumOperator.Less : Me.Evaluate = AddressOf Me.EvaluateLess
				Case EnumOperator.EqualsOrLess : Me.Evaluate = AddressOf Me.EvaluateEqualLess
				Case EnumOperator.EqualsOrGreater : Me.Evaluate = AddressOf Me.EvaluateEqualGreater
				Case EnumOperator.IsIn : Me.Evaluate = AddressOf Me.EvaluateIN
				Case EnumOperator.IsLike : Me.Evaluate = AddressOf Me.EvaluateLike
				Case EnumOperator.RegularExpression : Me.Evaluate = AddressOf Me.EvaluateRegularExpression
				Case EnumOperator.IsNull : Me.Evaluate = AddressOf Me.EvaluateIsNull
				Case EnumOperator.IsNotNull : Me.Evaluate = AddressOf Me.EvaluateNotNull
				Case EnumOperator.IsBetween : Me.Evaluate = AddressOf Me.EvaluateBetween
				' IsNotSet cannot be assigned. Values not listed here leave the previous binding
				' in place.
				Case EnumOperator.IsNotSet : Throw New ArgumentException("Operator vaue is not set for codition.")
			End Select
		End Set
	End Property

	Public Property AllowBlankValues() As Boolean
		Get
			Return Not Me._required
		End Get
		Set(ByVal value As Boolean)
			Me._required = Not value
		End Set
	End Property

	Protected Property BenchmarkType() As EnumBenchmarkType
		Get
			Return Me._benchmark_type
		End Get
		Set(ByVal value As EnumBenchmarkType)
			Me._benchmark_type = value
		End Set
	End Property


	Private Delegate Function EvalFunc() As Boolean

	''' <summary>
	''' Evaluates condition and returns TRUE or FALSE. 
	''' It returns if field matches condition parameters.
	''' </summary>
	''' <returns></returns>
	Public ReadOnly Property Result() As Boolean
		Get
			' An unset operator accepts every field.
			If Me._condition_type = EnumOperator.IsNotSet Then Return True
			If Me._is_empty_value Then
				Select Case Me._condition_type
					Case EnumOperator.IsNull
						Return True
					Case EnumOperator.IsNotNull
						Return False
					' = and != still run their evaluators on blank fields. The date and numeric
					' EvaluateEquals methods check IsEmptyValue themselves.
					Case EnumOperator.IsEqual, EnumOperator.NotEquals
						Return Evaluate()
					Case Else
						' For example, > on a blank field returns True when blanks are allowed and
						' False when they are required.
						Return Not Me._required
				End Select
			Else
				Return Evaluate()
			End If
		End Get
	End Property

	''' <summary>
	''' Enforces benchmark counts per operator: BETWEEN needs exactly 2, IN needs at least 1, the
	''' null tests need 0, and every other operator needs exactly 1. For example, &gt; with two
	''' values throws the "does not support arrays" error, and with zero values it throws the "blank
	''' values" error.
	''' </summary>
	Protected Shared Sub CheckConditionDetails(ByVal condition As EnumOperator, ByVal arraySize As Integer)
		Select Case condition
			Case EnumOperator.IsBetween
				If arraySize <> 2 Then Throw New ArgumentException("Between operator can only accept two values.", "arraySize")
			Case EnumOperator.IsIn
				If arraySize < 1 Then Throw New ArgumentException("In operator requires at least one value.", "arraySize")
			Case EnumOperator.IsNull, EnumOperator.IsNotNull
				If arraySize > 0 Then
					Throw New ArgumentException("Operator (" & ConditionTypeParser.GetOperatorType(condition) & ") in condition does not support arrays.", "condition")
				End If
			Case Else
				If arraySize > 1 Then
					Throw New ArgumentException("Operator (" & ConditionTypeParser.GetOperatorType(condition) & ") in condition does not support arrays.", "condition")
				ElseIf arraySize < 1 Then
					Throw New ArgumentException("Operator (" & ConditionTypeParser.GetOperatorType(condition) & ") in condition does not support blank values.", "condition")
				End If
		End Select
	End Sub

	Protected ReadOnly Property ConditionType() As EnumOperator
		Get
			Return Me._condition_type
		End Get
	End Property

#Region "Calculations"

	''' <summary>
	''' These defaults derive the compound operators by negation: != is not =, &gt;= is not &lt;,
	''' and &lt;= is not &gt;. The date and numeric subclasses override them with direct
	''' comparisons.
	''' </summary>
	Protected Overridable Function EvaluateNotEquals() As Boolean
		Return Not Me.EvaluateEquals()
	End Function


	Protected Overridable Function EvaluateEqualGreater() As Boolean
		Return Not Me.EvaluateLess()
	End Function

	Protected Overridable Function EvaluateEqualLess() As Boolean
		Return Not Me.EvaluateGreater()
	End Function

#End Region

	''' <summary>
	''' The base version only writes a trace error and returns True, so any field passes.
	''' </summary>
	Protected Overridable Function EvaluateRegularExpression() As Boolean
		Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, _
										 "Function EvaluateRegularExpression must be called from StringCondition object", "Error")

		Return True
	End Function


	Protected Overridable Function EvaluateNotSet() As Boolean
		Return True
	End Function


	''' <summary>
	''' Negates whatever the subclass's EvaluateIsNull returns.
	''' </summary>
	Protected Overridable Function EvaluateNotNull() As Boolean
		Return Not Me.EvaluateIsNull()
	End Function

	Protected MustOverride Function EvaluateEquals() As Boolean
	Protected MustOverride Function EvaluateGreater() As Boolean
	Protected MustOverride Function EvaluateLess() As Boolean
	Protected MustOverride Function EvaluateIN() As Boolean
	Protected MustOverride Function EvaluateLike() As Boolean
	Protected MustOverride Function EvaluateBetween() As Boolean
	Protected MustOverride Function EvaluateIsNull() As Boolean


End Class
