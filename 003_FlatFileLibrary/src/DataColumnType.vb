''' <summary>
''' Kinds of data column, numbered 0, 1, 2 and 4, so each non-None value has its own bit.
''' </summary>
Public Enum DataColumnType
    None = 0
    File = 1
    Expression = 2
    External = 4
End Enum
