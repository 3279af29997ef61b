''' <summary>
''' Turns either an action type or an action definition element into a concrete RowAction bound to
''' its check. The typed overload covers Delete, Copy, Move and Replace, passing the target text to
''' the constructors that take one. The XML overload reads the definition's first child, maps its
''' local name through RowActionTypeParser, and hands that child to the matching constructor. Merge
''' and DupesReport can be created only through the XML overload.
''' </summary>
Public Class RowActionCreator

    Public Shared Function Create(ByVal type As EnumActionType, ByVal check As IDataRule, ByVal targetText As String) As RowAction
        Select Case type
            Case EnumActionType.Dummy
                ' Dummy and unknown types return Nothing rather than throwing.
                Return Nothing
            Case EnumActionType.Delete
                Return New DeleteRow(check)
            Case EnumActionType.Copy
                Return New CopyRow(targetText, check)
            Case EnumActionType.Move
                Return New MoveRow(targetText, check)
            Case EnumActionType.Replace
                Return New ReplaceRow(targetText, check)
            Case Else
                Return Nothing
        End Select
    End Function

    Friend Shared Function Create(ByVal definition As Xml.XPath.IXPathNavigable, ByVal check As IDataRule) As RowAction
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for RowAction Create function.", "definition")
        If check Is Nothing Then Throw New ArgumentException("Check is not provided for RowAction Create function.", "check")

        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator
        ' A definition without a child node returns Nothing.
        If nav.MoveToFirstChild Then
            Dim nav2 As Xml.XPath.XPathNavigator = nav.CreateNavigator

            Try
                Select Case RowActionTypeParser.ActionType(nav2.LocalName)
                    Case EnumActionType.Copy
                        Return New CopyRow(nav2, check)
                    Case EnumActionType.Delete
                        Return New DeleteRow(check)
                    Case EnumActionType.Move
                        Return New MoveRow(nav2, check)
                    Case EnumActionType.Replace
                        Return New ReplaceRow(nav2, check)
                    Case EnumActionType.Merge
                        Return New MergeRows(nav2, check)
                    Case EnumActionType.DupesReport
                        ' DupesReport requires the check to be a UniqueChecker.
                        Return New DuplicatesReport(nav2, CType(check, UniqueChecker))
                    Case Else
                        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Action has wrong name: " & nav2.LocalName & ".", "Error")
                        Return Nothing
                End Select
            Catch exc As Exception
                ' Constructor errors are traced and rethrown unchanged, whereas an unknown name is
                ' only traced and yields Nothing.
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, exc.Message, "Error")
                Throw
            End Try
        End If
        Return Nothing
    End Function

End Class
