''' <summary>
''' Carries the outcome of a rule evaluation to Evaluated event handlers: Result holds the boolean
''' outcome and Errors an integer count. Both are set by the constructor and can be changed
''' afterwards.
''' </summary>
Public Class EvaluatedEventArgs
    Inherits EventArgs
    Public Sub New(ByVal result As Boolean, ByVal errors As Integer)
        _result = result
        _errors = errors
    End Sub

    Public Property Result() As Boolean
        Get
            Return _result
        End Get
        Set(ByVal value As Boolean)
            _result = value
        End Set
    End Property
    Private _result As Boolean

    Public Property Errors() As Integer
        Get
            Return _errors
        End Get
        Set(ByVal value As Integer)
            _errors = value
        End Set
    End Property
    Private _errors As Integer
End Class
