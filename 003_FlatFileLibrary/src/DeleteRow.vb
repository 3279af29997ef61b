''' <summary>
''' Row action of type Delete. WriteToExtra answers True for every line, and WriteToValid writes
''' nothing, so handled rows never reach the valid output. It has no target, so TargetText is
''' Nothing.
''' </summary>
Public Class DeleteRow
    Inherits RowAction

    Public Sub New(ByVal check As IDataRule)
        MyBase.New(check)
    End Sub

    Friend Overrides Function WriteToExtra(ByVal line As String, ByVal row As Integer) As Boolean
        Return True
    End Function

    Friend Overrides Sub WriteToValid(ByVal fileStream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)
    End Sub

    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.Delete
    End Function


    Public Overrides Function Clone() As Object
        Return New DeleteRow(Check)
    End Function

    Public Overrides ReadOnly Property TargetText() As String
        Get
            Return Nothing
        End Get
    End Property
End Class
