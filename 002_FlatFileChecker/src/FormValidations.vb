''' <summary>
''' Checks of the values typed into a form's fields.
''' </summary>
Module FormValidations

    ''' <summary>
    ''' True when the text box or combo box holds text other than spaces.
    ''' </summary>
    Friend Function TextInField(ByVal field As Control) As Boolean
        Return Not String.IsNullOrEmpty(Trim(field.Text))
    End Function

    ''' <summary>
    ''' True when the text box has a value; otherwise it gets the focus.
    ''' </summary>
    Friend Function ValueInTextField(ByVal field As TextBox) As Boolean
        Return CustomGeneralFunctions.RequiredTextBoxCheck(field)
    End Function

End Module
