''' <summary>
''' Three cardinality cases: not existing, existing, or governed by a condition.
''' </summary>
Public Enum CardinalityType
    NotExists
    Exists
    Condition
End Enum
