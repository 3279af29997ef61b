Option Strict Off
Option Explicit On

Module CustomGeneralFunctions

    ''' <summary>
    ''' Checks if a control has data or not.  If not it gets focus and the routine returns false
    ''' </summary>
    Friend Function RequiredTextBoxCheck(ByVal txtField As TextBox) As Boolean

        ' Text of only spaces counts as filled.
        If Not String.IsNullOrEmpty(txtField.Text) Then
            Return True
        Else
            txtField.Focus()
            Return False
        End If

    End Function


    ''' <summary>
    ''' Checks if a control has data or not.  If not it gets focus and the routine returns false
    ''' </summary>
    Friend Function RequiredComboBoxCheck(ByVal cmbField As ComboBox) As Boolean

        If cmbField.Text <> "" Then
            Return True
        Else
            cmbField.Focus()
            Return False
        End If

    End Function


    ''' <summary>
    ''' Sets the Column comboBox with the columns of a Source in the schema
    ''' </summary>
    Friend Sub SetColumnCombo(ByVal cmbControl As ComboBox, ByVal aliasName As String, ByVal schema As FlatFileLibrary.FlatFileSchema)
        On Error GoTo ErrHandler
        Dim item As FlatFileLibrary.DataSources.DataColumn
        Dim selectedSource As FlatFileLibrary.DataSources.DataSource


        ' An empty alias returns before the clear, so the current column list stays.
        If String.IsNullOrEmpty(aliasName) Then Exit Sub

        ' Cleared before the lookup, so an unknown alias leaves the list empty.
        cmbControl.Items.Clear()

        selectedSource = schema.DataSource(aliasName)

        If (selectedSource Is Nothing) Then

            'NO SOURCE was found with the default or given aliasName
            MsgBox("Source with name " & aliasName & " does not exist in the schema.")
            Exit Sub

        End If

        For Each item In selectedSource.AllColumns
            cmbControl.Items.Add(item)
        Next

        Exit Sub

' Any error shows its message and may leave the list partly filled.
ErrHandler:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Loads Source (File) aliases in the MainView File comboBox
    ''' </summary>
    Friend Sub SetFileDropDown(ByVal cmbFile As ComboBox, ByVal cmbColumn As ComboBox,
                               ByVal file As FlatFileLibrary.DataSources.DataSource)
        Dim link As FlatFileLibrary.DataSources.DataLink
        Dim lookupAlias As String

        cmbFile.Items.Clear()

        'BEWARE: This adds the default source alias.
        cmbFile.Items.Add(file.AliasName)

        'Only need to do a lookup in initial view.
        'Add lookup alias after default alias
        If Not file.Links Is Nothing Then
            For Each link In file.Links
                lookupAlias = link.Lookup.AliasName
                cmbFile.Items.Add(lookupAlias)
            Next
        Else
            ' Index 0 is always the default alias added above. The column list is filled only when
            ' the source has no links; otherwise nothing is selected and cmbColumn is left as it
            ' was.
            cmbFile.SelectedIndex = 0
            SetColumnCombo(cmbColumn, cmbFile.SelectedItem.ToString, file.Schema)
        End If

    End Sub

End Module
