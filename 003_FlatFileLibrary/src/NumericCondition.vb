''' <summary>
''' Implements conditions on Decimal values: the benchmark is either one number or, for IN and
''' BETWEEN, a delimited list. FirstValue converts each field with IsNumeric and CType and keeps the
''' text of a failed conversion. The Evaluate* overrides then compare val1 against val2 or the list.
''' The string constructor applies CheckConditionDetails itself, while the decimal constructors
''' leave the operator to the caller or set it without checks.
''' </summary>
Public Class NumericCondition
	Inherits Condition

	Private val1 As Decimal
	Private val2 As Decimal
	Private val2_arr As Decimal()
	Private _wrong_format_value As String

	''' <summary>
	''' Initializes object with a single benchmark value.
	''' </summary>
	Public Sub New(ByVal value As Decimal)
		Me.SetSecondValue(value)
	End Sub

	Public Sub New(ByVal value As Decimal, ByVal operatorType As EnumOperator)
		Me.SetSecondValue(value)
		Me.ConditionOperator = operatorType
	End Sub

	Public Sub New(ByVal value As Decimal, ByVal operatorText As String)
		Me.SetSecondValue(value)
		' The decimal text is never empty, so "=" and "!=" bind to the value comparisons.
		Me.ConditionOperator = ConditionTypeParser.GetOperatorType(operatorText, value.ToString)
	End Sub

	Public Sub New(ByVal value As String, ByVal condition As EnumOperator)
		Select Case condition
			' These operators have no numeric meaning and are rejected before any parsing.
			Case EnumOperator.IsNotSet, EnumOperator.IsNull, EnumOperator.IsNotNull, _
			 EnumOperator.IsLike, EnumOperator.RegularExpression
				Throw New ArgumentException("Operator is not allowed in the NumericCondition: " & _
																ConditionTypeParser.GetOperatorType(condition) & ".", "condition")
			Case Else
				Dim delim As String = My.Settings.ConditionArrayDelimiter
				' At this point val2 is still 0, so SecondValue is "0" and = or != bind to the
				' value comparisons.
				Me.ConditionOperator = condition
				If String.IsNullOrEmpty(value) Then Throw New ArgumentNullException("value", "Condition must have an array of numeric values.")
				Dim TempValue As Decimal
				' Text with no delimiter that parses as a Decimal becomes the single benchmark.
				' Everything else goes through CDecimalArray, which throws if any piece is not
				' numeric.
				If Not value.Contains(delim) AndAlso Decimal.TryParse(value, TempValue) Then
					Me.SetSecondValue(TempValue)
				Else
					Me.SetSecondValue(NumericCondition.CDecimalArray(value, delim))
				End If
				' For example, BETWEEN with one number leaves val2_arr as Nothing, so the count is
				' 1 and the check throws. IN with one number passes, and EvaluateIN then compares
				' against val2.
				If Not Me.val2_arr Is Nothing Then
					CheckConditionDetails(condition, UBound(Me.val2_arr) + 1)
				ElseIf Not String.IsNullOrEmpty(value) Then
					CheckConditionDetails(condition, 1)
				Else
					CheckConditionDetails(condition, 0)
				End If
		End Select
	End Sub

	Public Sub SetSecondValue(ByVal value As Decimal)
		Me.val2 = value
	End Sub

	Public Sub SetSecondValue(ByVal value() As Decimal)
		' An empty list is rejected here, before any count check.
		If value Is Nothing OrElse value.Length = 0 Then Throw New ArgumentException("Array must contain at least one value", "value")
		Me.val2_arr = value
	End Sub


	Public Overrides Property SecondValue() As String
		Get
			Dim c As Decimal
			Dim sep As Boolean
			' A single benchmark is returned as is. A list is joined with commas, not with the
			' configured delimiter.
			If Me.val2_arr Is Nothing Then Return (val2)
			Dim txt As String = ""
			sep = True
			For Each c In Me.val2_arr
				If sep Then
					sep = False
				Else
					txt &= ","
				End If
				txt &= c.ToString
			Next
			Return (txt)
		End Get
		Set(ByVal value As String)
			' Only the single value is replaced; any existing list is kept. Non-numeric text
			' resets val2 to 0 and logs a warning before the exception.
			If IsNumeric(value) Then
				val2 = CType(value, Decimal)
			Else
				val2 = CType(0, Decimal)
				Trace.WriteIf(GlobalErr.DefaultSwitch.TraceWarning, _
											"Non-numeric value was set to NumericCondition.SecondValue: " & value & ".")
				Throw New ArgumentException("Value is not numeric: " & value & ".", "value")
			End If
		End Set
	End Property

	''' <summary>
	''' Sets field to requested value, checks type of the argument.
	''' Checks value correctness and throws error if value is not in correct format.
	''' </summary>
	''' <value></value>
	''' <remarks>Throws FormatException with info on error.</remarks>
	Public Overrides Property FirstValue() As String
		Get
			' Returns the last text that failed to convert while one is recorded, otherwise the
			' converted number.
			If Me._wrong_format_value Is Nothing Or Me._wrong_format_value = "" Then
				Return val1
			Else
				Return Me._wrong_format_value
			End If
		End Get
		Set(ByVal Value As String)
			' In Visual Basic, comparing a string to Nothing with = is also true for "", so both
			' blank forms mark the field empty. The early exit then leaves val1 unchanged.
			IsEmptyValue = Value = Nothing Or Value Is Nothing
			If Value = Nothing Then Exit Property
			If IsNumeric(Value) Then
				' A successful conversion clears the recorded bad text.
				val1 = CType(Value, Decimal)
				Me._wrong_format_value = Nothing
			Else
				val1 = CType(0, Decimal)
				_wrong_format_value = Value
				Throw New FormatException("Value is not numeric: " & Value & ".")
			End If
		End Set
	End Property

	''' <summary>
	''' Each piece split on the configured delimiter must pass IsNumeric. A single number with no
	''' delimiter counts as a list of one.
	''' </summary>
	Public Shared Function IsListOfNumbers(ByVal value As String) As Boolean
		Dim delim As String = My.Settings.ConditionArrayDelimiter
		Dim i As Integer
		Dim myArray() As String = Split(value, delim)
		For i = 0 To UBound(myArray)
			If Not IsNumeric(myArray(i)) Then Return False
		Next
		Return True
	End Function

#Region "Calculations"
	Protected Overrides Function EvaluateEquals() As Boolean
		' A blank field equals no number: val1 still holds the last number set.
		Return Not IsEmptyValue AndAlso (Decimal.Compare(Me.val1, Me.val2) = 0)
	End Function

	Protected Overrides Function EvaluateGreater() As Boolean
		Return (Decimal.Compare(Me.val1, Me.val2) > 0)
	End Function

	Protected Overrides Function EvaluateEqualGreater() As Boolean
		Return (Decimal.Compare(Me.val1, Me.val2) >= 0)
	End Function

	Protected Overrides Function EvaluateLess() As Boolean
		Return (Decimal.Compare(Me.val1, Me.val2) < 0)
	End Function

	Protected Overrides Function EvaluateEqualLess() As Boolean
		Return (Decimal.Compare(Me.val1, Me.val2) <= 0)
	End Function

	Protected Overrides Function EvaluateBetween() As Boolean
		' Both bounds are inclusive, and And evaluates both comparisons. For example, with bounds
		' 10 and 20, a value of 20 passes and 21 fails.
		Return (Decimal.Compare(Me.val1, Me.val2_arr(0)) >= 0 And Decimal.Compare(Me.val1, Me.val2_arr(1)) <= 0)
	End Function

	Protected Overrides Function EvaluateIN() As Boolean
		Dim i As Integer
		' IN with a single number is stored in val2, not as a list, so it falls back to a plain
		' equality test.
		If Me.val2_arr Is Nothing Then Return Decimal.Compare(Me.val1, Me.val2) = 0
		For i = 0 To Me.val2_arr.Length - 1
			If Decimal.Compare(Me.val1, Me.val2_arr(i)) = 0 Then
				Exit For
			End If
		Next
		' After the loop, i is below Length only if the loop stopped on a match. For example, with
		' three values and no match, i ends at 3.
		Return (i <= Me.val2_arr.Length - 1)
	End Function

	Protected Overrides Function EvaluateLike() As Boolean
		Throw New NotImplementedException("EvaluateLike is not accesible from the NumericCondition.")
	End Function


	Protected Overrides Function EvaluateIsNull() As Boolean
		' Result reaches this only for a non-blank field. It returns True unless the last field
		' text failed to convert.
		Return String.IsNullOrEmpty(Me._wrong_format_value)
	End Function
#End Region

	''' <summary>
	''' Each piece is trimmed before IsNumeric and CType. The error names the failing index, e.g.
	''' "3" and "x" fails at position 1.
	''' </summary>
	Private Shared Function CDecimalArray(ByVal value As String, ByVal delimeter As String) As Decimal()
		Dim myArray() As String
		Dim i As Integer, tmp As String
		myArray = Split(value, delimeter)
		Dim nAr() As Decimal = CType(Array.CreateInstance(GetType(Decimal), UBound(myArray) + 1), Decimal())
		For i = 0 To UBound(nAr)
			tmp = Trim(myArray(i))
			If IsNumeric(tmp) Then
				nAr(i) = CType(tmp, Decimal)
			Else
				Throw New ArgumentException("Value " & tmp & " is not numeric at " & CStr(i) & " positions of the array.", "value")
			End If
		Next
		Return nAr
	End Function

End Class
