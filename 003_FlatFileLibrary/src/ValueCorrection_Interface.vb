''' <summary>
''' Correction kinds, with NotSet as the default value 0. The interface that follows defines
''' corrections that track a row and save lines through a RecordSaver. They can also combine with
''' other corrections and report which cells they cover.
''' </summary>
Public Enum EnumCorrectionType
    NotSet
    Update
    Delete
End Enum
Public Interface IValueCorrection
    Property Row() As Integer
    Sub SaveLine(ByVal writer As DataSources.RecordSaver, ByVal line As String, ByVal source As DataSources.DataSource)
    Function ChangesOriginalRecord() As Boolean
    Sub Combine(ByVal correction As IValueCorrection)
    Function ContainsCell(ByVal row As Long, ByVal column As DataSources.DataColumn) As Boolean
    Property CorrectionType() As EnumCorrectionType
    Property DataSource() As DataSources.DataSource
    Function MasterCorrection(ByVal correction As IValueCorrection) As IValueCorrection
End Interface
