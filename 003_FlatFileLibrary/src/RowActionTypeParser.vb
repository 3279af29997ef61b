''' <summary>
''' Maps action element names to EnumActionType values and back, covering Copy, Delete, Move,
''' Replace, Merge and DupesReport. RowActionCreator and RowAction use it for reading and writing
''' action XML.
''' </summary>
Public Class RowActionTypeParser

    Public Shared Function ActionType(ByVal actionName As String) As EnumActionType
        Select Case actionName
            Case "Copy" : Return EnumActionType.Copy
            Case "Delete" : Return EnumActionType.Delete
            Case "Move" : Return EnumActionType.Move
            Case "Replace" : Return EnumActionType.Replace
            Case "Merge" : Return EnumActionType.Merge
            Case "DupesReport" : Return EnumActionType.DupesReport
            Case Else
                ' An unknown name is traced and mapped to Dummy, which RowActionCreator turns into
                ' Nothing.
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Action has wrong name: " & actionName & ".", "Error")
                Return EnumActionType.Dummy
        End Select
    End Function

    Public Shared Function ActionName(ByVal type As EnumActionType) As String
        Select Case type
            Case EnumActionType.Copy : Return "Copy"
            Case EnumActionType.Delete : Return "Delete"
            Case EnumActionType.Move : Return "Move"
            Case EnumActionType.Replace : Return "Replace"
            Case EnumActionType.Merge : Return "Merge"
            Case EnumActionType.DupesReport : Return "DupesReport"
            ' Dummy and any other unlisted type have no name.
            Case Else : Return Nothing
        End Select
    End Function

End Class
