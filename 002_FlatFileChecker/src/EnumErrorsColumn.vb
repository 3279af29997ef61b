''' <summary>
''' Identifies the columns of an errors table by position, SourceAlias being 0 and RecordNumber 7.
''' </summary>
Friend Enum EnumErrorsColumn
    SourceAlias
    Column
    Row
    Value
    ErrID
    Action
    ErrValue
    RecordNumber

End Enum
