''' <summary>
''' Event data holding one Boolean result, given at construction and writable afterwards.
''' </summary>
Public Class RuleExecutedEventArgs
    Inherits System.EventArgs

    Private _result As Boolean

    Public Sub New(ByVal result As Boolean)
        Me._result = result
    End Sub

    Public Property Result() As Boolean
        Get
            Return _result
        End Get
        Set(ByVal Value As Boolean)
            _result = Value
        End Set
    End Property
End Class
