' Carries one Boolean outcome to handlers of a schema validation event, and handlers may change
' it.
Option Strict On
Option Explicit On


Public Class SchemaValidatedEventArgs : Inherits EventArgs
    Private _result As Boolean

    Public Sub New(result As Boolean)
        _result = result
    End Sub

    Public Property Result As Boolean
        Get
            Return _result
        End Get
        Set(value As Boolean)
            _result = value
        End Set
    End Property
End Class
