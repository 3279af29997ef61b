' Two event-argument types, one for a validated column and one for a validated source. Each
' carries a single Boolean result that is set at construction and can be changed later through its
' Result property.
Namespace DataSources

    Public Class ColumnValidatedEventArgs
        Inherits EventArgs

        Private _result As Boolean

        Public Sub New(ByVal result As Boolean)
            _result = result
        End Sub

        Public Property Result() As Boolean
            Get
                Return _result
            End Get
            Set(ByVal value As Boolean)
                _result = value
            End Set
        End Property

    End Class

    Public Class SourceValidatedEventArgs
        Inherits EventArgs

        Private _result As Boolean

        Public Sub New(ByVal result As Boolean)
            _result = result
        End Sub

        Public Property Result() As Boolean
            Get
                Return _result
            End Get
            Set(ByVal value As Boolean)
                _result = value
            End Set
        End Property

    End Class

End Namespace
