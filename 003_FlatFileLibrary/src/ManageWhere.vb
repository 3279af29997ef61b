''' <summary>
''' Callback signature that receives an attribute string when a where condition is added.
''' </summary>
Public Delegate Sub ControlWhereConditionAdded(ByVal attribute As String)
