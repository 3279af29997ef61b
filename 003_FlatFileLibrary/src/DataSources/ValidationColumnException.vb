Namespace DataSources
    ''' <summary>
    ''' A rule of the column failed to run; the inner exception tells why.
    ''' </summary>
    <Serializable()> _
    Public Class ValidationColumnException : Inherits Exception

        Dim _column As DataColumn

        Public Sub New(ByVal column As DataColumn, ByVal innerException As Exception)
            MyBase.New("Data validation of the column failed.", innerException)
            _column = column
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return "Data validation of the column " & _column.FullName & " failed: " & InnerException.Message
            End Get
        End Property
    End Class

End Namespace
