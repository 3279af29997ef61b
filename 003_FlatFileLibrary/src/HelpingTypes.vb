''' <summary>
''' Defines the difference types of condition setups in a check:
''' mapping is that the condition is a fixed value, value is that a value needs to be calculated
''' </summary>
Public Enum FieldConditionType
    Mapping
    Value
End Enum

''' <summary>
''' Deleting Duplicate record is only possible if the duplicate 
''' records are stored thogether.
''' </summary>
Public Enum EnumActionType
    ''' <summary>
    ''' Dummy is the zero value, the default for an unassigned action.
    ''' </summary>
    Dummy
    Delete
    Move
    Replace
    Copy
    Merge
    DupesReport
End Enum

''' <summary>
''' None is the zero value. Array members pair with single-value ones.
''' </summary>
Public Enum EnumBenchmarkType
    None
    StringType
    StringArray
    Numeric
    NumericArray
    DateType
    DateArray
End Enum

''' <summary>
''' Friend, so the database kinds stay internal to this library.
''' </summary>
Friend Enum EnumDatabase
    Oracle
    SqlServer
    MSAccess
    MySql
End Enum
