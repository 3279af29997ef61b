''' <summary>
''' An error that ended a run, as IExecutionErrorWriter.Write receives it.
''' </summary>
Public Class ExecutionError
End Class
