''' <summary>
''' Copy row action built on MoveRow. It reuses the base constructors for the target path and check,
''' and reports Copy as its type. It overrides WriteToValid so that the line passed in is saved to
''' the given valid-record stream.
''' </summary>
Public Class CopyRow
    Inherits MoveRow

    Friend Sub New(ByVal xmlDefinition As System.Xml.XPath.IXPathNavigable, ByVal check As IDataRule)
        MyBase.New(xmlDefinition, check)
    End Sub


    Public Sub New(ByVal check As GeneralChecker)
        MyBase.New(check)
    End Sub

    Public Sub New(ByVal toPath As String, ByVal check As IDataRule)
        MyBase.New(toPath, check)
    End Sub


    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.Copy
    End Function

    ''' <summary>
    ''' A Nothing stream raises ArgumentException instead of being skipped, so the line is never
    ''' silently left out of the valid output.
    ''' </summary>
    Friend Overrides Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)
        If stream IsNot Nothing Then
            stream.SaveLine(line)
        Else
            Throw New ArgumentException("Stream should be set for action to be able to save the line", "stream")
        End If
    End Sub

    ''' <summary>
    ''' The clone is rebuilt from FilePath and Check alone, through the (toPath, check) constructor.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return New CopyRow(FilePath, Check)
    End Function

End Class
