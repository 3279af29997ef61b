''' <summary>
''' Chooses whether a value checker tests the value itself or its length.
''' </summary>
Public Enum ValueCheckerType
    Value
    Length
End Enum
