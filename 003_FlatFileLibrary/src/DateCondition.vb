' Implements conditions on dates parsed with one exact .NET format string under the invariant
' culture. The constructor parses the benchmark as one date or as a delimited list for IN and
' BETWEEN, and it checks the count with CheckConditionDetails. FirstValue then parses each field
' with the same format before Result runs the comparisons. The file also defines the exception
' type that reports bad condition parameters, with its own stored message that survives
' serialization.
Imports System.Globalization

Public Class DateCondition
	Inherits Condition

	Private val1 As Date
	Private val2 As Date
	''' <summary>
	''' Set only for IN and BETWEEN. When it is Nothing, the single benchmark in val2 is used.
	''' </summary>
	Private val2_arr As Date()
	''' <summary>
	''' Holds the last field text that failed to parse, so the FirstValue getter can return it.
	''' </summary>
	Private _wrong_format_value As String
	Private _format As String 'information on the type of date

	''' <summary>
	''' The format is required and is stored before parsing, because SecondValue and FirstValue
	''' reuse it. The benchmark values are set before the operator so the = and != bindings see a
	''' non-empty SecondValue.
	''' </summary>
	Public Sub New(ByVal value As String, ByVal format As String, ByVal operatorValue As EnumOperator)
		If String.IsNullOrEmpty(value) Then Throw New ArgumentException("Value must no be empty for this DateCondition constructor.", "value")
		If String.IsNullOrEmpty(format) Then Throw New ArgumentException("Format must be provided in this DateCondition constructor", "format")
		Me._format = format
		Select Case operatorValue
			Case EnumOperator.IsNotNull
			Case EnumOperator.IsLike : Throw New ArgumentException("Like operator was used in Date condition.")
			Case EnumOperator.IsIn, EnumOperator.IsBetween
				' Each piece must parse with the given format. For example, three dates with
				' BETWEEN parse here but fail the count check below.
				If DateCondition.IsListOfDates(value, format) Then
					Me.SetSecondValue(DateCondition.CDateArray(value, format))
				Else
					Throw New ArgumentException("Date condition has date in the wrong format: " & value & ".")
				End If
			Case Else
				Dim Date1 As Date
				If Date.TryParseExact(value, format, CultureInfo.InvariantCulture, DateTimeStyles.None, Date1) Then
					Me.SetSecondValue(Date1)
				Else
					Throw New ArgumentException("Date condition has date in the wrong format: " & value & ".")
				End If
		End Select
		' The count check then applies. For example, BETWEEN with a list of two passes, while IN
		' with a single date becomes a one-item list and also passes.
		ConditionOperator = operatorValue
		If Not Me.val2_arr Is Nothing Then
			CheckConditionDetails(Me.ConditionOperator, UBound(Me.val2_arr) + 1)
		ElseIf Not String.IsNullOrEmpty(value) Then
			CheckConditionDetails(Me.ConditionOperator, 1)
		Else
			CheckConditionDetails(Me.ConditionOperator, 0)
		End If
	End Sub

	''' <summary>
	''' Each overload also records the benchmark type, which keeps single dates and lists apart.
	''' </summary>
	Protected Sub SetSecondValue(ByVal value As Date)
		BenchmarkType = EnumBenchmarkType.DateType
		Me.val2 = value
	End Sub

	Protected Sub SetSecondValue(ByVal value() As Date)
		BenchmarkType = EnumBenchmarkType.DateArray
		Me.val2_arr = value
	End Sub

	Public Overrides Property SecondValue() As String
		Get
			' Each date is written back with the stored format, so the text round-trips through
			' the setter.
			Dim tmp As Date
			Dim sep As Boolean
			' Lists are joined with the configured delimiter.
			If Me.val2_arr Is Nothing Then Return (val2.ToString(Me._format))
			Dim txt As String = ""
			sep = True
			For Each tmp In Me.val2_arr
				If sep Then
					sep = False
				Else
					txt &= My.Settings.ConditionArrayDelimiter
				End If
				txt &= tmp.ToString(_format)
			Next
			Return (txt)
		End Get
		Set(ByVal value As String)
			' The whole text is tried as a single date first. IN wraps a single date in a one-item
			' list, and BETWEEN rejects it because it needs two dates.
			If String.IsNullOrEmpty(value) Then Throw New ArgumentException("Benchmark value must not be empty for Date Condition.", "value")
			Dim myValue As Date
			If Date.TryParseExact(value, _format, _
			      CultureInfo.InvariantCulture, DateTimeStyles.None, myValue) Then
				If ConditionOperator = EnumOperator.IsIn Then
					SetSecondValue(New Date() {myValue})
				ElseIf ConditionOperator <> EnumOperator.IsBetween Then
					SetSecondValue(myValue)
				Else
					Throw New ArgumentException("Expected two date values for Between operator. Only one date was provided: " & value, value)
				End If
			ElseIf (DateCondition.IsListOfDates(value, _format)) Then 'try an array
				' A list is accepted only for IN and BETWEEN. This setter does not check the
				' count; the constructor does.
				If (ConditionOperator = EnumOperator.IsIn OrElse ConditionOperator = EnumOperator.IsBetween) Then
					SetSecondValue(DateCondition.CDateArray(value, _format))
				Else
					Throw New ArgumentException("Got array of days for operator that does not except arrays: " & value, "value")
				End If
			Else
				Throw New ArgumentException("Failed to parse string " & value & " into a date or a list of dates of following format" & _
																												_format & ".", "value")
			End If
		End Set
	End Property

	''' <summary>
	''' Sets field to a requested "first" value, checks type of the argument.
	''' Checks value correctness and throws error if value is not in correct format.
	''' </summary>
	''' <value></value>
	''' <remarks>Throws FormatException with info on error.</remarks>
	Public Overrides Property FirstValue() As String
		Get
			If IsEmptyValue Then Return Nothing
			If String.IsNullOrEmpty(_format) Then
				If String.IsNullOrEmpty(Me._wrong_format_value) Then
					Return Format(val1, "dd/MM/yyyy")
				Else
					Return Me._wrong_format_value
				End If
			Else
				Return Format(val1, _format)
			End If
		End Get
		Set(ByVal Value As String)
			' A blank value leaves val1 as it was. Result decides blanks before comparing,
			' except for = and !=, which look at IsEmptyValue themselves.
			IsEmptyValue = String.IsNullOrEmpty(Value)
			'try one date
			If IsEmptyValue Then Exit Property
			' When parsing fails, TryParseExact leaves val1 at Date.MinValue. The bad text is kept
			' for the getter, and the caller gets a FormatException.
			If Not Date.TryParseExact(Value, _format, CultureInfo.InvariantCulture, DateTimeStyles.None, val1) Then
				_wrong_format_value = Value
				Throw New FormatException("Date value does not match the specified date format: " & Value & " / " & Me._format & ".")
			End If
		End Set
	End Property

	''' <summary>
	''' Splits on the configured delimiter, trims each piece and parses it exactly. Any piece that
	''' fails rejects the whole list with an ArgumentException.
	''' </summary>
	Private Shared Function CDateArray(ByVal value As String, ByVal format As String) As Date()
		Dim myArray() As String = Split(value, My.Settings.ConditionArrayDelimiter)
		Dim nAr() As Date = CType(Array.CreateInstance(GetType(Date), UBound(myArray) + 1), Date())
		Dim i As Integer
		For i = 0 To UBound(nAr)
			If Not Date.TryParseExact(Trim(myArray(i)), format, CultureInfo.InvariantCulture, DateTimeStyles.None, nAr(i)) Then
				Throw New ArgumentException("Value is not a valid array of dates", "value")
			End If
		Next
		Return nAr
	End Function

	''' <summary>
	''' With a format, each trimmed piece must parse exactly. Without one, each untrimmed piece must
	''' match one of the date patterns. A single date with no delimiter counts as a list of one, and
	''' blank text gives False.
	''' </summary>
	Public Shared Function IsListOfDates(ByVal value As String, ByVal format As String) As Boolean
		Dim delim As String = My.Settings.ConditionArrayDelimiter
		If String.IsNullOrEmpty(value) Then Return False
		Dim i As Integer, temp As Date
		Dim myArray() As String = Split(value, delim)
		For i = 0 To UBound(myArray)
			If Not String.IsNullOrEmpty(format) Then
				If Not Date.TryParseExact(Trim(myArray(i)), format, CultureInfo.InvariantCulture, DateTimeStyles.None, temp) Then Return False
			Else
				If Condition.IsDateFormat(myArray(i)) < 0 Then Return False
			End If
		Next
		Return True
	End Function

#Region "Calculations"
	''' <summary>
	''' Checks if one date is equal to another date.
	''' Returns true if both dates are the same, false if they are not the same.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Overrides Function EvaluateEquals() As Boolean
		' A blank field equals no date: val1 still holds the last date set.
		Return Not IsEmptyValue AndAlso (Date.Compare(val1, val2) = 0)
	End Function

	Protected Overrides Function EvaluateNotEquals() As Boolean
		Return IsEmptyValue OrElse (Date.Compare(val1, val2) <> 0)
	End Function

	''' <summary>
	''' Both ends are inclusive, with element 0 as the lower bound and element 1 as the upper bound.
	''' For bounds d1 and d2, a field equal to d1 or d2 passes. If the bounds are given in reverse
	''' order, no date passes.
	''' </summary>
	Protected Overrides Function EvaluateBetween() As Boolean
		If Date.Compare(val1, val2_arr(0)) < 0 OrElse _
		 Date.Compare(val1, val2_arr(1)) > 0 Then Return False
		Return True
	End Function

	Protected Overrides Function EvaluateGreater() As Boolean
		Return Date.Compare(val1, val2) > 0
	End Function

	Protected Overrides Function EvaluateEqualGreater() As Boolean
		Return Date.Compare(val1, val2) >= 0
	End Function

	Protected Overrides Function EvaluateLess() As Boolean
		Return Date.Compare(val1, val2) < 0
	End Function

	Protected Overrides Function EvaluateEqualLess() As Boolean
		Return Date.Compare(val1, val2) <= 0
	End Function

	''' <summary>
	''' The loop stops at the first match. Without a match, myKey ends at Length, e.g. 3 for three
	''' dates, and 3 &lt;= 2 gives False.
	''' </summary>
	Protected Overrides Function EvaluateIN() As Boolean
		Dim myKey As Integer
		For myKey = 0 To Me.val2_arr.Length - 1
			If Date.Compare(Me.val1, Me.val2_arr(myKey)) = 0 Then
				Exit For
			End If
		Next
		Return (myKey <= Me.val2_arr.Length - 1)
	End Function

	Protected Overrides Function EvaluateLike() As Boolean
		Throw New NotImplementedException("This function should not be called for DateCondition.")
	End Function


	Protected Overrides Function EvaluateIsNull() As Boolean
		Throw New NotImplementedException("This function should not be called for DateCondition.")
	End Function

	Protected Overrides Function EvaluateRegularExpression() As Boolean
		Throw New NotImplementedException("This function should not be called for DateCondition.")
	End Function
#End Region

End Class

''' <summary>
''' Keeps its own message text, which the Message override returns instead of the base message.
''' </summary>
<Serializable()> Public Class DetailsConditionException
	Inherits Exception
	Private _message As String
	Private _type As String

	Sub New()
		MyBase.New()
		' Captures the base class's default message, because Message is overridden.
		_message = MyBase.Message
	End Sub

	''' <summary>
	''' This constructor is used for deserialization of information.
	''' </summary>
	''' <param name="info">Serialization information.</param>
	''' <param name="s">Streaming Context</param>
	''' <remarks>This constructor is used for deserialization</remarks>
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal s As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, s)
		' Reads the same keys that GetObjectData writes, so the two must stay in step.
		Me._message = info.GetString("conditionMessage")
		Me._type = CStr(info.GetValue("type", GetType(String)))
	End Sub

	Sub New(ByVal benchmark As String, ByVal condition As EnumOperator, ByVal innerException As Exception)
		MyBase.New("Error in parameters of condition.", innerException)
		' The base gets a generic message, while Message returns the detailed one. For example,
		' Greater with benchmark "5" gives "Parameters in condition (> 5) were wrong."
		_message = "Parameters in condition (" & ConditionTypeParser.GetOperatorType(condition) & " " & benchmark & ") were wrong."
	End Sub

	Sub New(ByVal message As String, ByVal benchmark As String, ByVal condition As EnumOperator)
		' The benchmark and operator arguments are not stored, so only the message is kept.
		MyBase.New(message)
		_message = message
	End Sub

	Sub New(ByVal message As String)
		_message = message
	End Sub

	''' <summary>
	''' This method is used for serialization of information.
	''' </summary>
	''' <param name="info">Serialization information</param>
	''' <param name="context">Serialization context</param>
	''' <remarks>This method is used for serialization</remarks>
	<System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, _
				Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
	Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		' Adds the custom message and the type to the base exception's serialized data.
		MyBase.GetObjectData(info, context)
		info.AddValue("conditionMessage", Me._message)
		info.AddValue("type", Me._type)
	End Sub

	Sub New(ByVal message As String, ByVal innerException As Exception)
		MyBase.New(message, innerException)
		_message = message
	End Sub

	''' <summary>
	''' Get message for this exception.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Message() As String
		Get
			Return Me._message
		End Get
	End Property
End Class
