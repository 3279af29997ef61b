''' <summary>
''' Contract for a named process exposing start time, end time and details.
''' </summary>
Public Interface IProcess
    ReadOnly Property StartTime() As Date
    ReadOnly Property EndTime() As Date
    Property Name() As String
    ReadOnly Property Details() As String
End Interface
