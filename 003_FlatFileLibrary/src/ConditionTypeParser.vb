''' <summary>
''' Converts between operator enum values and their text forms, such as "=", "IN" or "IS NOT NULL",
''' in both directions. The enum-to-text direction builds the operator part of Condition.ToString
''' and of error messages. The text-to-enum direction reads operator text for ConditionCreator and
''' NumericCondition.
''' </summary>
Public Class ConditionTypeParser

	Public Shared Function GetOperatorType(ByVal value As EnumOperator) As String
		Select Case value
			Case EnumOperator.IsBetween : Return "BETWEEN"
			Case EnumOperator.EqualsOrGreater : Return ">="
			Case EnumOperator.IsEqual : Return "="
			Case EnumOperator.EqualsOrLess : Return "<="
			Case EnumOperator.Greater : Return ">"
			Case EnumOperator.IsIn : Return "IN"
			Case EnumOperator.Less : Return "<"
			Case EnumOperator.IsLike : Return "LIKE"
			Case EnumOperator.NotEquals : Return "!="
			Case EnumOperator.RegularExpression : Return "REGEXP"
			Case EnumOperator.IsNull : Return "IS NULL"
			Case EnumOperator.IsNotNull : Return "IS NOT NULL"
			' No text exists for an unset operator, so it gives Nothing.
			Case EnumOperator.IsNotSet : Return Nothing
			Case Else : Return Nothing
		End Select
	End Function

	Public Shared Function GetOperatorType(ByVal operatorText As String, ByVal value As String) As EnumOperator
		If operatorText Is Nothing Then Return EnumOperator.IsNotSet
		' Upper-casing with the invariant culture accepts "like" or "Between". Surrounding spaces
		' are not trimmed, so " = " gives IsNotSet.
		Dim txt As String = operatorText.ToUpper(Globalization.CultureInfo.InvariantCulture)
		Select Case txt
			Case "="
				' An empty benchmark turns = into IS NULL and != into IS NOT NULL.
				If String.IsNullOrEmpty(value) Then Return EnumOperator.IsNull
				Return EnumOperator.IsEqual
			Case "!="
				If String.IsNullOrEmpty(value) Then Return EnumOperator.IsNotNull
				Return EnumOperator.NotEquals
			Case ">" : Return EnumOperator.Greater
			Case "<" : Return EnumOperator.Less
			Case "<=" : Return EnumOperator.EqualsOrLess
			Case ">=" : Return EnumOperator.EqualsOrGreater
			Case "IN" : Return EnumOperator.IsIn
			Case "LIKE" : Return EnumOperator.IsLike
			Case "REGEXP" : Return EnumOperator.RegularExpression
			' "NOT NULL" is also accepted, although the reverse mapping always writes "IS NOT
			' NULL".
			Case "NOT NULL" : Return EnumOperator.IsNotNull
			Case "IS NOT NULL" : Return EnumOperator.IsNotNull
			Case "IS NULL" : Return EnumOperator.IsNull
			Case "BETWEEN" : Return EnumOperator.IsBetween
			Case Else : Return EnumOperator.IsNotSet
		End Select
	End Function
End Class
