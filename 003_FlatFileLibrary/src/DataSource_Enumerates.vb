''' <summary>
''' Layouts for files and file columns, delimited or fixed, each with None as default.
''' </summary>
Public Enum EnumFileType
    None
    Delimited
    Fixed
End Enum
Public Enum FileColumnType
    None
    Delimited
    FixLength
End Enum
