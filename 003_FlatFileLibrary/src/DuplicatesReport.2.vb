''' <summary>
''' Create file with all duplicated records
''' </summary>
''' <remarks>Should use file stream writer to keep appending duplicated records</remarks>
Public Class DuplicatesReport
    Inherits CopyRow

    ''' <summary>
    ''' To set <see cref="IDataRule.CheckID"/> for each reported row of duplicated records
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _check As UniqueChecker

    ''' <summary>
    ''' Creates copy action that writes duplicated records into the file set by the <paramref name="path"/>
    ''' </summary>
    ''' <param name="path">Full file path to store duplicated records</param>
    Public Sub New(ByVal path As String, ByVal check As UniqueChecker)
        ' The same UniqueChecker goes to the base as the check and is kept here to reach its
        ' MasterRecords when each duplicate row is written.
        MyBase.New(path, check)
        _check = check
    End Sub

#Region "  --- New from xml ---"

    ''' <summary>
    ''' Copy where rows should be copied from
    ''' </summary>
    ''' <param name="defininition"></param>
    ''' <param name="check"></param>
    Friend Sub New(ByVal defininition As System.Xml.XPath.IXPathNavigable, ByVal check As UniqueChecker)
        MyBase.New(defininition, check)
        _check = check
    End Sub

#End Region

    Friend Overrides Sub WriteToValid(ByVal stream As RecordSaver, ByVal line As String, Optional ByVal row As Integer = 0)
        MyBase.WriteToValid(stream, line, row)
    End Sub

    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.DupesReport
    End Function

    ''' <summary>
    ''' Output is only prepared for flat-file sources. For any other source type OutputInitiated
    ''' stays False, so every WriteToExtra call tries this again.
    ''' </summary>
    Public Overrides Sub InitiateOutput()
        If Not (Me.Column.DataSource.SourceType = SourceType.FlatFile) Then
            Exit Sub
        End If
        Dim _source As FlatFile = DirectCast(Me.Column.DataSource, FlatFile)
        ' Any earlier report at this path is removed, so each run starts a new file instead of
        ' appending to the last one.
        System.IO.File.Delete(Me.CurrentPath)
        MyBase.OutputInitiated = True
        If _source.HasHeader Then
            ' The header is re-split with the source delimiter and re-joined with commas and
            ' double quotes, so the report is comma-separated whatever the source delimiter is. A
            ' DupeID column is added to match the master row number put on every record.
            MyBase.WriteToExtra(String.Concat(DelimitedFile.JoinText(_source.SplitLine(_source.HeaderLine), ",", Chr(34)), ", DupeID"), 0)
        End If
    End Sub

    Friend Overrides Function WriteToExtra(ByVal line As String, ByVal row As Integer) As Boolean
        ' Only negative rows are rejected. Row 0 is accepted.
        If row < 0 Then
            Throw New ArgumentException("Row number should be greater then zero.", "row")
        End If
        If Not OutputInitiated Then
            Me.InitiateOutput()
        End If
        Dim fields As String() = DirectCast(Check.Column.DataSource, FlatFile).SplitLine(line)
        Dim _master_row As Integer = -1
        ' The first duplicate group that holds the row supplies the master row. A row in no group
        ' gets -1. For example, row 12 in a group whose master is row 3 is written with ",3" at
        ' the end.
        For Each records As DuplicateRecordsCollection In Me._check.MasterRecords
            If records.Contains(row) Then
                _master_row = records.MasterRow
                Exit For
            End If
        Next
        ' The row is always passed on as 0, because the report's own row position does not follow
        ' the source row numbers.
        Return MyBase.WriteToExtra(String.Concat(DelimitedFile.JoinText(fields, ",", Chr(34)), ",", _master_row.ToString), 0)
    End Function
End Class
