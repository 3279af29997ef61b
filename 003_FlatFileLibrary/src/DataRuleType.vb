''' <summary>
''' Every kind of data rule, including the And, Or and Not containers that group other rules.
''' </summary>
Public Enum DataRuleType
    None
    Value
    Length
    Compare
    Reference
    Records
    Required
    Unique
    Empty
    AndContainer
    OrContainer
    NotContainer
    Query
    MultipleColumnUnique
    Expression
    GoogleGeo
    Dummy
End Enum
