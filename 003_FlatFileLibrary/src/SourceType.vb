''' <summary>
''' Represents enumeration of table source type
''' </summary>
Public Enum SourceType
    ''' <summary>
    ''' Members take values 0 to 3 in declared order. Reordering them changes the stored numbers.
    ''' </summary>
    Database
    Excel
    FlatFile
    Xml
End Enum
