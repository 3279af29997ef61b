''' <summary>
''' Base row correction tied to one data source and row number, giving IValueCorrection default
''' behaviour that subclasses override. SaveLine and Combine do nothing, ChangesOriginalRecord is
''' True, and ContainsCell matches on the row alone whatever the column. MasterCorrection picks
''' which of two corrections for the same row wins: a non-Update on this side wins outright, while
''' an Update yields to a Delete or merges itself into the other correction.
''' </summary>
Public Class Correction
    Implements IValueCorrection

    Private _row As Integer, _CorrectionType As EnumCorrectionType, _DataSource As DataSources.DataSource

    Protected Sub New(ByVal dataSource As DataSources.DataSource, ByVal row As Integer)
        Me.DataSource = dataSource
        _row = row
    End Sub

    Public Property Row() As Integer Implements IValueCorrection.Row
        Get
            Return _row
        End Get

        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    Public Overridable Sub SaveLine(ByVal writer As DataSources.RecordSaver, ByVal line As String, ByVal source As DataSources.DataSource) Implements IValueCorrection.SaveLine
    End Sub

    ''' <summary>
    ''' Defaults to True so a plain row correction such as a delete is always kept by
    ''' CorrectionCollection; UpdateRecordCorrection overrides it.
    ''' </summary>
    Public Overridable Function ChangesOriginalRecord() As Boolean Implements IValueCorrection.ChangesOriginalRecord
        Return True
    End Function

    Public Overridable Sub Combine(ByVal correction As IValueCorrection) Implements IValueCorrection.Combine
    End Sub

    Public Overridable Function ContainsCell(ByVal row As Long, ByVal column As DataSources.DataColumn) As Boolean Implements IValueCorrection.ContainsCell
        Return Me.Row = row
    End Function

    ''' <summary>
    ''' Called on the newer correction with the stored one as argument. Example: a new Update on row
    ''' 5 against a stored Delete returns the Delete. Against a stored Update, it combines into the
    ''' stored object and returns it, mutated.
    ''' </summary>
    Public Function MasterCorrection(ByVal correction As IValueCorrection) As IValueCorrection Implements IValueCorrection.MasterCorrection
        If Me.CorrectionType = EnumCorrectionType.Update Then
            If correction.CorrectionType = EnumCorrectionType.Delete Then
                Return correction
            Else
                correction.Combine(Me)
                Return correction
            End If
        Else
            Return Me
        End If
    End Function


    Public Property CorrectionType() As EnumCorrectionType Implements IValueCorrection.CorrectionType
        Get
            Return _CorrectionType
        End Get

        Set(ByVal value As EnumCorrectionType)
            _CorrectionType = value
        End Set
    End Property

    Public Property DataSource() As DataSources.DataSource Implements IValueCorrection.DataSource
        Get
            Return _DataSource
        End Get
        Set(ByVal value As DataSources.DataSource)
            _DataSource = value
        End Set
    End Property


End Class
