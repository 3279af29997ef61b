' Writes a duplicates report for a UniqueChecker by extending row-copy output with a column that
' names each row's master row. InitiateOutput recreates the file and writes the header, and
' WriteToExtra rewrites each row as comma-separated quoted text and appends the master row index
' found in the checker's MasterRecords.
Imports System.Xml.XPath
Public Class DuplicatesReport : Inherits CopyRow

    Public Sub New(ByVal path As String, ByVal check As UniqueChecker)
        MyBase.New(path, check)
        _check = check
    End Sub

    Friend Sub New(ByVal defininition As IXPathNavigable, ByVal check As UniqueChecker)
        MyBase.New(defininition, check)
        _check = check
    End Sub

    Friend Overloads Overrides Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)
        MyBase.WriteToValid(stream, line, row)
    End Sub
    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.DupesReport
    End Function
    Public Overrides Sub InitiateOutput()
        If Column.DataSource.SourceType = DataSources.SourceType.FlatFile Then
            Dim file As DataSources.FlatFile = CType(Column.DataSource, DataSources.FlatFile)
            ' Only flat-file sources are set up here. Any earlier report at CurrentPath is removed
            ' so output starts empty.
            System.IO.File.Delete(CurrentPath)
            OutputInitiated = True
            If file.HasHeader Then
                ' The header goes straight to the base writer, so it gets the DupeID heading
                ' instead of a master row lookup.
                MyBase.WriteToExtra(DataSources.DelimitedFile.JoinText(file.SplitLine(file.HeaderLine), ",", """") & ", DupeID", 0)
            End If
        End If
    End Sub
    Friend Overrides Function WriteToExtra(ByVal line As String, ByVal row As Integer) As Boolean
        If row < 0 Then Throw New ArgumentException("Row number should be greater then zero.", "row")
        If Not OutputInitiated Then InitiateOutput()
        Dim oldArr() As String = CType(Me.Check.Column.DataSource, DataSources.FlatFile).SplitLine(line)
        Dim newText As String
        ' Stays -1 when the row belongs to no duplicate group. A row in a group whose MasterRow is
        ' 3 gets ",3" appended.
        Dim masterRowIndex As Integer = -1
        For Each records As DuplicateRecordsCollection In _check.MasterRecords
            If records.Contains(row) Then
                masterRowIndex = records.MasterRow
                Exit For
            End If
        Next
        newText = DataSources.DelimitedFile.JoinText(oldArr, ",", """") & "," & masterRowIndex.ToString
        Return MyBase.WriteToExtra(newText, row)
    End Function
    ''' <summary>
    ''' The same checker passed to the base, kept with its UniqueChecker type so WriteToExtra can
    ''' read MasterRecords.
    ''' </summary>
    Private _check As UniqueChecker

End Class
