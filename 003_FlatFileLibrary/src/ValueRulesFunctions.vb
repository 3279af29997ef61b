''' <summary>
''' Signature for functions mapping one string value to another.
''' </summary>
Public Delegate Function ValueRuleFunction(ByVal value As String) As String
