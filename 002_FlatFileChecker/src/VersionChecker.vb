''' <summary>
''' Downloads version.txt from the ProjectWebsite setting and returns its first line, or Nothing if
''' the file is empty; a WebException returns the WebErrorMessage setting instead, other exceptions
''' propagate, and the Finally block closes whichever streams were opened.
''' </summary>
Public MustInherit Class VersionChecker
    Public Shared Function LatestVerstion() As String
        Dim sURL As String
        Dim rVersion As String
        sURL = My.Settings.ProjectWebsite & "version.txt"
        Dim wClient As New Net.WebClient
        Dim rstream As IO.Stream = Nothing
        Dim Reader As IO.StreamReader = Nothing
        rVersion = ""
        Try
            rstream = wClient.OpenRead(sURL)
            Reader = New IO.StreamReader(rstream)
            rVersion = Reader.ReadLine
        Catch exwc As Net.WebException
            rVersion = My.Settings.WebErrorMessage
        Finally
            If Not rstream Is Nothing Then rstream.Close()
            If Not Reader Is Nothing Then Reader.Close()
        End Try
        Return rVersion
    End Function

End Class
