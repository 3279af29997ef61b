''' <summary>
''' Correction marking one row of a data source deleted; keeps base row-only matching.
''' </summary>
Public Class DeleteRecordCorrection

    Inherits Correction

    Public Sub New(ByVal datasource As DataSources.DataSource, ByVal row As Integer)
        MyBase.New(datasource, row)
        Me.CorrectionType = EnumCorrectionType.Delete
    End Sub

End Class
