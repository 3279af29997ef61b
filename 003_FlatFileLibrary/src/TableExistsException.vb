''' <summary>
''' Raised when a data source alias is already taken. If the exception is built with the conflicting
''' table, Message reports that table's current AliasName and ignores the passed text. Otherwise the
''' given message is returned.
''' </summary>
Public Class TableExistsException
    Inherits Exception
    Private _table As Table

    Public Sub New(ByVal message As String)
        MyBase.New(message)

    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)

    End Sub

    Public Sub New(ByVal message As String, ByVal table As Table)
        MyBase.New(message)
        _table = table

    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            If _table IsNot Nothing Then
                Return "Data source with alias " & _table.AliasName & " already exists."
            Else
                Return MyBase.Message
            End If

        End Get
    End Property

End Class
