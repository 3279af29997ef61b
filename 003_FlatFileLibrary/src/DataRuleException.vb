''' <summary>
''' Exception for data rule failures, whose three constructors pass straight through to Exception.
''' </summary>
Public Class DataRuleException
    Inherits Exception

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub


End Class
