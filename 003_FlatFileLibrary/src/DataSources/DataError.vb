' Records one value that failed validation: its column, row and value, the rules that flagged it
' and the row actions those rules carry. TopAction picks the action that sorts first, and
' RowInSource maps the row to its position in a flat file.
Imports FlatFileLibrary.DataSources

Namespace DataSources
Public Class DataError

#Region "Properties"

    Public Property Column() As DataColumn
        Get
            Return Me._column
        End Get
        Set(ByVal value As DataColumn)
            Me._column = value
        End Set
    End Property

    Public Property Value() As String
        Get
            ' A value that was never set reads as an empty string.
            If Me._value Is Nothing Then Return ""
            Return _value
        End Get
        Set(ByVal val As String)
            _value = val
        End Set
    End Property

    Public ReadOnly Property TopAction() As IRowAction
        Get
            If Me._actions.Count > 0 Then
                ' Sorts the stored list in place with the actions' own ordering and returns the
                ' item that ordering puts first.
                Me._actions.Sort()
                Return Me._actions.Item(0)
            End If
            Return Nothing
        End Get
    End Property

#End Region

#Region "Privates"

    Private _column As DataColumn

    Private _value As String

    Private _row As Integer

    Private _actions As List(Of IRowAction)

    Private _checks As List(Of IDataRule)

#End Region

#Region "Methods"

    Public Sub New()

        _checks = New List(Of IDataRule)

        _actions = New List(Of IRowAction)

    End Sub

    Public Sub AddCheck(ByVal check As FlatFileLibrary.IDataRule)

        ' A Dummy rule clears the rules recorded so far, but the actions already collected are
        ' kept.
        If check.Type = FlatFileLibrary.DataRuleType.Dummy Then

            Me._checks.Clear()

        End If

        _checks.Add(check)

        If Not check.Action Is Nothing Then

            _actions.Add(check.Action)

        End If

    End Sub

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal val As Integer)
            _row = val
        End Set
    End Property

    Public ReadOnly Property RowInSource() As Integer
        Get
            ' For flat files the row is mapped through the data source; other sources return the
            ' row as stored.
            If Me.Column.DataSource.SourceType = SourceType.FlatFile Then
                Return Me.Column.DataSource.RowInSource(Me._row)
            Else
                Return Me._row
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.Value
    End Function

    Public ReadOnly Property Checks() As IEnumerable(Of FlatFileLibrary.IDataRule)
        Get
            Return Me._checks
        End Get
    End Property


#End Region

End Class
End Namespace
