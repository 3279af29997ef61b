''' <summary>
''' Execution error writer interface
''' </summary>
Public Interface IExecutionErrorWriter


    ''' <summary>
    ''' Writes errorinformation
    ''' </summary>
    ''' <param name="value">Error information to write</param>
    Sub Write(ByVal value As ExecutionError)

    ''' <summary>
    ''' Counterpart to Write, called when no more errors are to be written.
    ''' </summary>
    Sub Close()

End Interface
