''' <summary>
''' Maps an AttributeControlTypes value to a new control of the matching class, named after the
''' attribute; any other value throws NotImplementedException instead of returning Nothing.
''' </summary>
Public Module AttributeControlCreator
    Public Function Create(ByVal type As AttributeControlTypes, ByVal attribute As String) As IAttributeControl
        Select Case type
            Case AttributeControlTypes.ComboBox
                Return New AttributeComboBox(attribute)
            Case AttributeControlTypes.TextBox
                Return New AttributeTextBox(attribute)
            Case AttributeControlTypes.DateTimePicker
                Return New AttributeDateTimePicker(attribute)
            Case Else
                Throw New NotImplementedException
        End Select
    End Function
End Module
