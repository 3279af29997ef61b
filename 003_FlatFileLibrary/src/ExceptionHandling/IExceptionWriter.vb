' Contract for sinks that write exceptions and are then closed.
Namespace ExceptionHandling
Public Interface IExceptionWriter
    Sub Write(ByVal value As Exception)
    Sub Close()
End Interface
End Namespace
