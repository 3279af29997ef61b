Imports System.IO
Imports System.Threading

Public Interface IDataSource

    ''' <summary>
    ''' Load the file
    ''' </summary>
    ''' <remarks>Run connect before calling load</remarks>
    Function Load(ByVal wait As AutoResetEvent) As Boolean

    ''' <summary>
    ''' The line arrives already split into field values.
    ''' </summary>
    Function AddLine(ByVal line() As String) As Boolean

    ''' <summary>
    ''' Signals the structure to run checks
    ''' </summary>
    Function RunChecks(ByVal wait As AutoResetEvent) As Boolean

    ''' <summary>
    ''' Returns the field values of the given line.
    ''' </summary>
    Function Row(ByVal lineNumber As Integer) As String()
    ''' <summary>
    ''' Columns can be reached by position or by name.
    ''' </summary>
    Default ReadOnly Property Column(ByVal index As Integer) As IDataColumn
    Default ReadOnly Property Column(ByVal name As String) As IDataColumn
End Interface
