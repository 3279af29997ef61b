''' <summary>
''' One row of a lookup query: the key that is stored and the text that is shown.
''' </summary>
Public Class DataSourceRow

    Private _key As String
    Private _text As String

    Public Sub New(ByVal key As String, ByVal text As String)
        _key = key
        _text = text
    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _text
    End Function

End Class
