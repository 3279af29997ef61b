''' <summary>
''' Contract for objects carrying a readable and writable comment.
''' </summary>
Public Interface ICommentable
    Property Comment() As String
End Interface
