''' <summary>
''' Records one failed value: its column, row, value, row action and the rules that flagged it. When
''' the column's table is a flat file, the row is translated through the owning FlatFile into a
''' source row number and row text. AddCheck lets a Dummy rule discard earlier rules.
''' </summary>
Public Class DataError

    Public Sub New()
        _checks = New System.Collections.Generic.List(Of IDataRule)
    End Sub

    Public Sub AddCheck(ByVal check As IDataRule)
        ' A Dummy rule clears the rules gathered so far; rules added afterwards are appended after
        ' it.
        If check.Type = DataRuleType.Dummy Then _checks.Clear()
        _checks.Add(check)
    End Sub

    Private _column As DataColumn

    Private _value As String

    Private _row As Integer

    Private _action As RowAction

    Private _checks As Global.System.Collections.Generic.List(Of IDataRule)

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    Public ReadOnly Property RowInSource() As Integer
        Get
            ' Column must be set first; for flat files the stored row is mapped through
            ' FlatFile.RowInSource, and other sources return it unchanged.
            If Column.DataSource.SourceType = SourceType.FlatFile Then _
               Return CType(Column.DataSource, FlatFile).RowInSource(_row)
            Return _row
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' For flat files this is the text of the row at _row; otherwise it is just the row number.
        If Column.DataSource.SourceType = SourceType.FlatFile Then Return CType(Column.DataSource, FlatFile)(_row).ToString
        Return _row.ToString
    End Function

    Public Property Column() As DataColumn
        Get
            Return _column
        End Get
        Set(ByVal value As DataColumn)
            _column = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Public Property Action() As RowAction
        Get
            Return _action
        End Get
        Set(ByVal value As RowAction)
            _action = value
        End Set
    End Property

    Public ReadOnly Property Checks() As Generic.IEnumerable(Of IDataRule)
        Get
            Return _checks
        End Get
    End Property

End Class
