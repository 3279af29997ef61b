Imports FlatFileLibrary.DataSources

''' <summary>
''' Action run for rows of its check; Reset clears its state.
''' </summary>
Public Interface IRowAction
    Sub Initiate()
    Property Check() As IDataRule
    Function Type() As EnumActionType
    ReadOnly Property TargetText() As String
    Sub Reset()
End Interface
