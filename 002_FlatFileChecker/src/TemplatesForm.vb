Imports FlatFileLibrary

''' <summary>
''' The schema's query template files: add one by name and path, remove one. Changes go straight
''' to the schema's collection.
''' </summary>
Public Class TemplatesForm
    ''' <summary>
    ''' The schema's collection. The Add and Remove calls below change it in place, with nothing to
    ''' commit when the form closes.
    ''' </summary>
    Private _templates As TemplateCollection

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal templates As TemplateCollection)
        Me.New()
        _templates = templates
    End Sub

    ''' <summary>
    ''' Refills the list with the Template objects themselves, which the selection and remove
    ''' handlers cast back.
    ''' </summary>
    Private Sub PopulateList()
        lstTemplates.Items.Clear()
        For Each template As Template In _templates
            lstTemplates.Items.Add(template)
        Next
    End Sub

    Private Sub TemplatesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateList()
    End Sub

    Private Sub lstTemplates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTemplates.SelectedIndexChanged
        Dim template As Template = TryCast(lstTemplates.SelectedItem, Template)
        If template Is Nothing Then Exit Sub
        txtName.Text = template.Name
        ' The form has no change button. Editing the fields of a selected template and pressing
        ' Add therefore runs into the duplicate-name check below.
        txtPath.Text = template.Path
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        errProvider.Clear()
        If Not FormValidations.TextInField(txtName) Then
            errProvider.SetError(txtName, "Please provide the template name.")
        ElseIf Not FormValidations.TextInField(txtPath) Then
            errProvider.SetError(txtPath, "Please provide the template file.")
        ElseIf _templates.Exists(txtName.Text) Then
            errProvider.SetError(txtName, "Template with this name already exists.")
        Else
            _templates.Add(New Template(txtName.Text, txtPath.Text))
            ' Unlike the connections form, nothing is selected after the add, so the text boxes
            ' keep the typed values.
            PopulateList()
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim template As Template = TryCast(lstTemplates.SelectedItem, Template)
        If template Is Nothing Then Exit Sub
        ' The selected template is removed with no check of its use and no confirmation.
        _templates.Remove(template)
        PopulateList()
    End Sub

    ''' <summary>
    ''' The form is shown modeless, where the button's DialogResult does not close it.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
