' Exposes one flat file's alias name, its name and column lookup by name as public functions, each
' reading straight through to the wrapped file.
Imports FlatFileLibrary.DataSources

Public Class EvaluateFlatFileExpression
    Private _file As FlatFile

    Public Sub New(ByVal file As FlatFile)
        _file = file
    End Sub

    Public Function FileAlias() As String
        Return _file.AliasName
    End Function

    Public Function FileName() As String
        Return _file.Name
    End Function

    Public Function [Column](ByVal name As String) As DataColumn
        Return _file.Column(name)
    End Function

End Class
