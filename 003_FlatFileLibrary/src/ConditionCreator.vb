''' <summary>
''' Builds a concrete Condition from benchmark text and an operator, given either as an enum value
''' or as operator text parsed by ConditionTypeParser. Condition.GetValueType classifies the
''' benchmark and so picks the date, numeric or string subclass. The operator and the blank rule are
''' then applied to the new object. When the blank rule is not passed, it defaults to False, so
''' blanks are required.
''' </summary>
Public Class ConditionCreator

	Public Shared Function Create(ByVal benchmark As String, ByVal condition As EnumOperator) As Condition
		Return Create(benchmark, condition, False)
	End Function

	Public Shared Function Create(ByVal benchmark As String, ByVal condition As EnumOperator, ByVal allowBlankValues As Boolean) As Condition
		Dim c As Condition

		Select Case FlatFileLibrary.Condition.GetValueType(benchmark, condition)
			Case EnumBenchmarkType.None
				c = New StringCondition(benchmark, condition)
			Case EnumBenchmarkType.DateType, EnumBenchmarkType.DateArray
				' The date format passed in is the one whose pattern matched the benchmark
				' text, or the first date of a list.
				c = New DateCondition(benchmark, ConditionDateFormat.DateFormats(FlatFileLibrary.Condition.IsDateFormat(Split(benchmark, My.Settings.ConditionArrayDelimiter)(0))), condition)
			Case EnumBenchmarkType.Numeric
				' A single number is passed without its operator, which is supplied by the
				' assignment below.
				c = New NumericCondition(CType(benchmark, Decimal))
			Case EnumBenchmarkType.NumericArray
				c = New NumericCondition(benchmark, condition)
			Case EnumBenchmarkType.StringType, EnumBenchmarkType.StringArray
				c = New StringCondition(benchmark, condition)
			Case Else
				c = New StringCondition(benchmark, condition)
		End Select
		' Reassigning the operator after construction rebinds the evaluator now that the benchmark
		' is in place. For the single-number constructor, this is the only place the operator gets
		' set.
		c.ConditionOperator = condition
		c.AllowBlankValues = allowBlankValues
		Return c
	End Function

	Public Shared Function Create(ByVal benchmark As String, ByVal operatorText As String) As Condition
		Return Create(benchmark, operatorText, False)
	End Function

	Public Shared Function Create(ByVal benchmark As String, ByVal operatorText As String, ByVal allowBlankValues As Boolean) As Condition
		Dim tmpCondition As EnumOperator = ConditionTypeParser.GetOperatorType(operatorText, benchmark)
		Return Create(benchmark, tmpCondition, allowBlankValues)
	End Function

	Public Shared Function Create(ByVal condition As String) As Condition
		' The placeholder benchmark is non-empty, so "=" and "!=" parse as IsEqual and NotEquals
		' rather than as the null tests.
		Return Create("dummy", condition)
	End Function
End Class
