''' <summary>
''' Row correction holding one ReplaceCorrectionColumn per changed column, each pairing the column
''' with its old and new value. Combine folds a later update into this one column by column.
''' ChangesOriginalRecord stays True while any pair differs, and SaveLine rewrites a line through
''' the source's FlatFile.ReplaceValue before saving it. Columns are matched by object reference,
''' not by name.
''' </summary>
Public Class UpdateRecordCorrection
    Inherits Correction

    Private _replacements As List(Of ReplaceCorrectionColumn)

    Public Sub New(ByVal row As Integer, ByVal column As DataSources.DataColumn, ByVal newValue As String, ByVal oldValue As String)

        MyBase.New(column.DataSource, row)
        Me.CorrectionType = EnumCorrectionType.Update
        Me.Row = row
        _replacements = New List(Of ReplaceCorrectionColumn)
        _replacements.Add(New ReplaceCorrectionColumn(column, oldValue, newValue))
    End Sub

    ''' <summary>
    ''' An update whose every replacement has NewValue equal to OldValue changes nothing, so
    ''' CorrectionCollection drops it.
    ''' </summary>
    Public Overrides Function ChangesOriginalRecord() As Boolean
        With Me
            For Each columnReplacement As ReplaceCorrectionColumn In ._replacements
                If columnReplacement.ChangesOriginalRecord Then Return True
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' Returns the replacement for this exact column object, or Nothing if the column has none.
    ''' </summary>
    Default Public ReadOnly Property Replacement(ByVal column As DataSources.DataColumn) As ReplaceCorrectionColumn
        Get
            With Me
                For Each columnReplacement As ReplaceCorrectionColumn In ._replacements
                    If columnReplacement.Column Is column Then
                        Return columnReplacement
                    End If
                Next
            End With
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Replacements() As IEnumerable(Of ReplaceCorrectionColumn)
        Get
            Return _replacements
        End Get
    End Property

    ''' <summary>
    ''' True only when the row matches and a replacement exists for that same column object.
    ''' </summary>
    Public Overrides Function ContainsCell(ByVal row As Long, ByVal column As DataSources.DataColumn) As Boolean

        If Me.Row = row Then
            With Me
                For Each columnReplacement As ReplaceCorrectionColumn In ._replacements
                    If columnReplacement.Column Is column Then Return True
                Next
            End With
            Return False
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A later replacement for a column replaces the earlier one's NewValue and keeps the
    ''' earlier OldValue. Example: "1"→"2" combined with "2"→"3" leaves "1"→"3".
    ''' </summary>
    Public Overrides Sub Combine(ByVal correction As IValueCorrection)

        ' MasterCorrection always passes an Update here; any other correction type is rejected
        ' below.
        If correction.CorrectionType = EnumCorrectionType.Update Then
            Dim c2 As UpdateRecordCorrection = CType(correction, UpdateRecordCorrection)
            Dim copy As ReplaceCorrectionColumn
            For Each columnReplacement As ReplaceCorrectionColumn In c2.Replacements
                copy = Me(columnReplacement.Column)
                If copy Is Nothing Then
                    ' A column new to this correction takes the other's replacement object itself,
                    ' so both corrections then share it.
                    _replacements.Add(columnReplacement)
                Else
                    _replacements.Remove(copy)
                    ' A new object is built instead of editing copy, keeping the earlier OldValue;
                    ' the entry moves to the end of the list.
                    _replacements.Add(New ReplaceCorrectionColumn(columnReplacement.Column, copy.OldValue, columnReplacement.NewValue))
                End If

            Next

        Else
            Throw New ArgumentException("Update correction can only combine with another update correction.", "correction")
        End If
    End Sub

    ''' <summary>
    ''' The source must be a FlatFile, or CType throws InvalidCastException. Replacements apply in
    ''' list order, each on the line produced by the previous one, and the final line is saved once.
    ''' </summary>
    Public Overrides Sub SaveLine(ByVal writer As DataSources.RecordSaver, ByVal line As String, ByVal source As DataSources.DataSource)
        Dim fileSource As DataSources.FlatFile = CType(source, DataSources.FlatFile)
        With Me
            For Each columnReplacement As ReplaceCorrectionColumn In ._replacements
                line = fileSource.ReplaceValue(line, columnReplacement.Column, columnReplacement.NewValue)
            Next
        End With
        writer.SaveLine(line)
    End Sub

End Class

''' <summary>
''' Holds one column's old and new value for an update; its properties can be changed after
''' construction.
''' </summary>
Public Class ReplaceCorrectionColumn
    Private _old_value As String, _new_value As String, _column As DataSources.DataColumn

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal oldValue As String, ByVal newValue As String)
        _new_value = newValue
        _column = column
        _old_value = oldValue
    End Sub

    Public Property Column() As DataSources.DataColumn
        Get
            Return _column
        End Get
        Set(ByVal value As DataSources.DataColumn)
            _column = value
        End Set
    End Property

    Public Property NewValue() As String
        Get
            Return _new_value
        End Get
        Set(ByVal value As String)
            _new_value = value
        End Set
    End Property

    Public Property OldValue() As String
        Get
            Return _old_value
        End Get
        Set(ByVal value As String)
            _old_value = value
        End Set
    End Property

    'no need to checkj in column here cause each column is unique. if value changes, record should have one correction with that field inside
    Public Function ChangesOriginalRecord() As Boolean
        ' Uses VB string comparison, where Nothing equals an empty string, so replacing Nothing
        ' with "" counts as no change.
        With Me
            Return Me.NewValue <> Me.OldValue
        End With
    End Function

End Class
