Imports FlatFileLibrary.DataSources

''' <summary>
''' Action run for rows of its check; Reset clears its state.
''' </summary>
Public Interface IRowAction
    Sub Initiate()
    Property Check() As IDataRule
    ''' <summary>
    ''' Column the action is bound to: the check's column unless another is set.
    ''' </summary>
    Property Column() As DataColumn
    Function Type() As EnumActionType
    ReadOnly Property TargetText() As String
    Sub Reset()
End Interface
