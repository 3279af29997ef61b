' Signals a data source alias that is already taken. When built with a table, Message ignores the
' supplied text and names that table's current AliasName; otherwise the supplied message is
' returned.
Namespace DataSources
    <Serializable()> Public Class TableExistsException
        Inherits System.Exception

        ''' <summary>
        ''' Stays Nothing unless the table constructor is used.
        ''' </summary>
        Private _table As Table

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Sub New(ByVal message As String, ByVal table As Table)
            MyBase.New(message)
            Me._table = table
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                If Not _table Is Nothing Then
                    Return "Data source with alias " & _table.AliasName & " already exists."
                End If

                Return MyBase.Message
            End Get
        End Property
    End Class
End Namespace
