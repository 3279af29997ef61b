''' <summary>
''' Exposes one data column's source alias, that alias without directory and extension, and the
''' column name and index as parameterless functions, each read at call time.
''' </summary>
Public Class EvaluateActionExpression
    Private _col As FlatFileLibrary.DataSources.DataColumn
    Public Sub New(ByVal col As DataSources.DataColumn)
        _col = col
    End Sub

    Public Function FileAlias() As String
        Return _col.DataSource.AliasName
    End Function

    Public Function FileName() As String
        Return System.IO.Path.GetFileNameWithoutExtension(_col.DataSource.AliasName)
    End Function

    Public Function ColumnName() As String
        Return _col.Name
    End Function

    Public Function ColumnIndex() As Integer
        Return _col.Index
    End Function
End Class
