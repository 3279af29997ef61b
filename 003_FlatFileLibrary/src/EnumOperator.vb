''' <summary>
''' Comparison operators for rules; IsNotSet marks an operator not chosen yet.
''' </summary>
Public Enum EnumOperator
    IsEqual
    NotEquals
    EqualsOrLess
    EqualsOrGreater
    Greater
    Less
    IsLike
    IsIn
    RegularExpression
    IsNotSet
    IsNull
    IsNotNull
    IsBetween
End Enum
