' A Windows Forms dialog that defines a query check for one flat-file column. The user picks a
' connection from the schema, gives a from clause, chooses an exists, not-exists or row-count
' check, and builds a list of where-field conditions. One public constructor edits an existing
' QueryChecker and takes the schema, parent and column from it; the other starts a new check from
' values passed in. On OK the form validates its inputs and sets Query to a freshly built checker
' that holds every field in the list. When editing an existing query, each field add, update or
' delete is applied to that query at once as well as to the list.
Imports FlatFileLibrary
Public Class CustomQueryForm
    Private _schema As FlatFileSchema
    Private _parent As IDataRule
    Private _column As DataSources.DataColumn
    ''' <summary>
    ''' Both public constructors chain here, so designer setup and the control mapping always run
    ''' before any field is assigned.
    ''' </summary>
    Private Sub New()
        ' This constructor is private - it cannot be accessed from outside.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Define custom names for visual controls and description used by base class.
        Me.rbMyNotExists = rbNotExists
        Me.rbMyRowCount = rbRowCount
        Me.rbMyExists = rbExists
        Me.txtMyCardinality = txtCardinality
        Me.cmbMyOperator = cmbOperator
    End Sub
    Public Sub New(ByVal query As QueryChecker)
        Me.New()

        Me.Query = query
        _column = Query.Column
        ' The schema is reached through the column's data source, so the cast throws
        ' InvalidCastException if that source is not a DataSources.Table.
        _schema = CType(Query.Column.DataSource, DataSources.Table).Schema
        _parent = Query.Parent

        SetQueryTypeControls()
    End Sub

    Public Sub New(ByVal schema As FlatFileSchema, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        Me.New()

        _schema = schema
        _parent = parent
        _column = column

        ' The combo box has not yet been filled by this class, so this only selects something if
        ' it already holds exactly one item; Load calls it again after filling the list.
        SetDefaultValues()
    End Sub


    ''' <summary>
    ''' Auto-selects the connection only when exactly one exists; with none or several the user must
    ''' choose.
    ''' </summary>
    Public Sub SetDefaultValues()
        If cmbConnection.Items.Count = 1 Then cmbConnection.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Always refills the connections first, so the existing query's connection name has items to
    ''' match against. The stored fields are only added to the list box here, not added to Query
    ''' again, because they already belong to it.
    ''' </summary>
    Public Sub PopulateValues()
        Me.PopulateConnections()

        If Me.Query Is Nothing Then
            Me.SetDefaultValues()
        Else
            Me.cmbConnection.Text = Me.Query.Connection.Name
            Me.txtFrom.Text = Me.Query.TableName

            For Each field As FieldCondition In Me.Query.Fields
                Me.AddFieldToList(field)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Clearing the items also drops the current selection, so callers that need to keep a
    ''' selection must save and restore it (see btnConnections_Click).
    ''' </summary>
    Public Sub PopulateConnections()
        Me.cmbConnection.Items.Clear()

        For Each conn As Connection In _schema.Connections

            Me.cmbConnection.Items.Add(conn)
        Next
    End Sub
    Private Sub AddFieldToList(ByVal field As FieldCondition)
        Me.lstWhere.Items.Add(field)

    End Sub
    Private Sub frmQuery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.errProvider.SetIconAlignment(cmbConnection, ErrorIconAlignment.MiddleLeft)
        Me.errProvider.SetIconAlignment(cmbType, ErrorIconAlignment.MiddleLeft)
        Me.errProvider.SetIconAlignment(cmbFieldOperator, ErrorIconAlignment.MiddleLeft)

        Me.PopulateValues()

        'Populate possible types.
        Me.cmbType.Items.Clear()
        ' The type names are sorted alphabetically for display; CreateNewField turns the chosen
        ' text back into an OleDbType with Enum.Parse, and EditFieldCondition selects by
        ' Enum.GetName, so entries must stay exact enum names.
        Dim types As String() = GetType(System.Data.OleDb.OleDbType).GetEnumNames

        Array.Sort(types)
        For Each item As String In types
            Me.cmbType.Items.Add(item)
        Next
    End Sub

 
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the controls in order and stops at the first failure, setting an error message on
    ''' that control. Only the row-count check needs an operator and a whole-number cardinality.
    ''' </summary>
    Private Function AllValuesProvided() As Boolean
        Dim number As Integer = 0
        If CustomGeneralFunctions.RequiredComboBoxCheck(Me.cmbConnection) Then

            If CustomGeneralFunctions.RequiredTextBoxCheck(Me.txtFrom) Then

                If Me.rbRowCount.Checked Then
                    If CustomGeneralFunctions.RequiredComboBoxCheck(Me.cmbOperator) Then

                        If CustomGeneralFunctions.RequiredTextBoxCheck(Me.txtCardinality) Then
                            ' For example "5" passes, while "5.0" or "abc" fails TryParse and gets
                            ' the numeric error.
                            If Integer.TryParse(Me.txtCardinality.Text, number) Then
                                Return True
                            Else
                                Me.errProvider.SetError(Me.txtCardinality, "Value should be numeric.")
                            End If
                        Else
                            Me.errProvider.SetError(Me.txtCardinality, "Value should be provided.")
                        End If


                    Else
                        Me.errProvider.SetError(Me.cmbOperator, "Select operator value.")
                    End If

                ElseIf Me.rbExists.Checked OrElse Me.rbNotExists.Checked Then
                    Return True

                Else
                    Me.errProvider.SetError(Me.rbExists, "Select the type of the cardinality check.")
                End If
            Else
                Me.errProvider.SetError(Me.txtFrom, "Provide from clause.")
            End If
        Else
            Me.errProvider.SetError(Me.cmbConnection, "Select connection from the list.")

        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds a new checker instead of changing the existing one, then copies the list's fields
    ''' into it. The list always mirrors the field edits, so the new query ends up with the same
    ''' set.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If AllValuesProvided() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK

            If Me.rbExists.Checked OrElse Me.rbNotExists.Checked Then
                ' The rbExists flag picks the mode: True for an exists check, False for
                ' not-exists.
                Query = New ExistsQueryChecker(DirectCast(Me.cmbConnection.SelectedItem, Connection), Me.txtFrom.Text, Me.rbExists.Checked, _parent, _column)
            ElseIf Me.rbRowCount.Checked Then
                ' CInt cannot fail here because AllValuesProvided already ran TryParse. Parent and
                ' column are set afterwards because this constructor does not take them.
                Query = New CardinalityQueryChecker(DirectCast(Me.cmbConnection.SelectedItem, Connection), Me.txtFrom.Text, CInt(Me.txtCardinality.Text), ConditionTypeParser.GetOperatorType(Me.cmbOperator.Text, Me.txtCardinality.Text))
                Query.Parent = _parent : Query.Column = _column
            Else
                Me.rbExists.Focus()
                Exit Sub
            End If

            For Each field As Object In Me.lstWhere.Items
                Query.AddField(CType(field, FieldCondition))
            Next
            Me.Close()
        End If
    End Sub


    Private Sub rbMap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMap.CheckedChanged
        If rbMap.Checked Then
            ShowValueField(False)
        End If
    End Sub


    ''' <summary>
    ''' Mapping conditions need no value or operator, so these controls are shown only for value
    ''' conditions.
    ''' </summary>
    Public Sub ShowValueField(ByVal show As Boolean)
        Me.txtValue.Visible = show
        Me.lblValue.Visible = show
        Me.cmbFieldOperator.Visible = show
        Me.lblFieldOperator.Visible = show
    End Sub
    Private Sub rbValue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbValue.CheckedChanged
        If rbValue.Checked Then
            ShowValueField(True)
        End If
    End Sub

    ''' <summary>
    ''' Name and type are always required, and an operator only for value conditions. The value text
    ''' itself is never required.
    ''' </summary>
    Private Function FieldValuesProvided() As Boolean
        If CustomGeneralFunctions.RequiredTextBoxCheck(Me.txtFieldName) AndAlso
            CustomGeneralFunctions.RequiredComboBoxCheck(Me.cmbType) Then

            If Me.rbValue.Checked Then
                If CustomGeneralFunctions.RequiredComboBoxCheck(Me.cmbFieldOperator) Then
                    Return True
                End If
            Else
                Return True
            End If
        End If

        Return False
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If Me.FieldValuesProvided Then

            Dim newField As FieldCondition = CreateNewField()

            ' For a new check Query is Nothing until OK, so the field lives only in the list box
            ' until btnOK_Click copies it in.
            If Query IsNot Nothing Then
                Query.AddField(newField)
            End If

            AddFieldToList(newField)
            ' Clearing txtValue fires its TextChanged handler, which calls DataEntered(True), so
            ' DataEntered(False) must come after this call.
            ClearFieldDetails()
            DataEntered(False)
        End If
    End Sub


    ''' <summary>
    ''' Disabling Update means it can only be used after EditFieldCondition has loaded a list item.
    ''' </summary>
    Private Sub ClearFieldDetails()
        Me.cmbType.Text = Nothing
        Me.txtFieldName.Text = Nothing
        Me.txtValue.Text = Nothing
        Me.cmbFieldOperator.Text = Nothing
        Me.btnUpdate.Enabled = False
    End Sub


    Private Sub lstWhere_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstWhere.MouseDoubleClick
        Me.EditFieldCondition()
    End Sub

    ''' <summary>
    ''' Loads the selected condition into the editor controls and enables Update. It does nothing
    ''' when no list item is selected.
    ''' </summary>
    Public Sub EditFieldCondition()
        Dim fld As FieldCondition = CType(Me.lstWhere.SelectedItem, FlatFileLibrary.FieldCondition)
        If fld Is Nothing Then Exit Sub
        Me.btnUpdate.Enabled = True

        Me.txtFieldName.Text = fld.Name
        Me.cmbType.SelectedItem = [Enum].GetName(GetType(System.Data.OleDb.OleDbType), fld.FieldType)

        If fld.FieldConditionType = FieldConditionType.Value Then
            Me.rbValue.Checked = True
            Dim value As ValueFieldCondition = DirectCast(fld, ValueFieldCondition)
            ' This overload turns the stored operator back into its display text for the combo
            ' box.
            Me.cmbFieldOperator.Text = ConditionTypeParser.GetOperatorType(value.Condition)
            Me.txtValue.Text = value.Value

        ElseIf fld.FieldConditionType = FieldConditionType.Mapping Then
            Me.rbMap.Checked = True
        End If
    End Sub

    Private Function CreateNewField() As FieldCondition
        Dim fld As FieldCondition
        Dim fldName As String = Me.txtFieldName.Text
        Dim val As String = Me.txtValue.Text
        Dim type As OleDb.OleDbType = System.Enum.Parse(GetType(System.Data.OleDb.OleDbType), Me.cmbType.Text)

        If Me.rbValue.Checked Then
            Dim op As EnumOperator = ConditionTypeParser.GetOperatorType(Me.cmbFieldOperator.Text, val)
            fld = New ValueFieldCondition(fldName, val, op, type)
        Else
            ' Mapped conditions are always equality checks tied to this form's column, and any
            ' value text is ignored.
            fld = New MappedFieldCondition(_column, fldName, EnumOperator.IsEqual, type)
        End If

        Return fld
    End Function

    ''' <summary>
    ''' Needs a selected list item, because both the query replacement and the list update look it
    ''' up through the current selection.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If Not Me.FieldValuesProvided Then Exit Sub

        Dim newField As FieldCondition = CreateNewField()

        If Query IsNot Nothing Then
            Query.ReplaceField(CType(Me.lstWhere.SelectedItem, FieldCondition), newField)
        End If

        ' Assigning through the index puts the new object in place of the old one at the same
        ' position, and Refresh redraws its text.
        Me.lstWhere.Items.Item(Me.lstWhere.SelectedIndex) = newField
        Me.lstWhere.Refresh()
        Me.ClearFieldDetails()

        Me.DataEntered(False)
    End Sub


    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles DeleteToolStripMenuItem.Click
        If Me.lstWhere.SelectedItem IsNot Nothing Then
            Dim fld As FieldCondition = DirectCast(Me.lstWhere.SelectedItem, FieldCondition)

            If Query IsNot Nothing Then
                Query.RemoveField(fld)
            End If

            Me.lstWhere.Items.Remove(Me.lstWhere.SelectedItem)
        End If

        ' The editor is cleared even when nothing was selected for deletion.
        Me.ClearFieldDetails()
    End Sub


    Private Sub lstWhere_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lstWhere.MouseDown
        ' Only a right-click opens the delete/edit context menu, shown at the cursor inside the
        ' list.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Me.menuDeleteCondition.Show(Me.lstWhere, e.Location)
        End If
    End Sub


    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles EditToolStripMenuItem.Click
        Me.EditFieldCondition()
    End Sub


    Private Sub txtFieldName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldName.TextChanged
        ' Only non-empty text counts as new entry, so clearing the name does not lock the dialog
        ' buttons.
        If Me.txtFieldName.Text.Length > 0 Then Me.DataEntered(True)
    End Sub
    ''' <summary>
    ''' With True, OK and Cancel are disabled and Cancel Changes is enabled, so the dialog cannot be
    ''' closed while a field is half entered; False reverses this.
    ''' </summary>
    Private Sub DataEntered(ByVal flag As Boolean)
        Me.btnCancelChanges.Enabled = flag
        Me.btnOK.Enabled = Not flag
        Me.btnCancel.Enabled = Not flag
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        Me.DataEntered(True)
    End Sub


    Private Sub btnCancelChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelChanges.Click
        Me.ClearFieldDetails()
        Me.DataEntered(False)
    End Sub


    Private Sub txtFrom_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.Resize
        GuiMethods.RoundControl(txtFrom)
    End Sub

    ''' <summary>
    ''' The selection is saved first because PopulateConnections clears it. It is restored only if
    ''' the same object is still in the schema's list after the connections dialog.
    ''' </summary>
    Private Sub btnConnections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnections.Click
        Dim selectedConn As Connection = Nothing
        If cmbConnection.SelectedItem IsNot Nothing Then selectedConn = DirectCast(cmbConnection.SelectedItem, Connection)

        Using frmConn As New ConnectionsForm(_schema.Connections)
            frmConn.ShowDialog(Me)
        End Using
        Me.PopulateConnections()

        If selectedConn IsNot Nothing AndAlso cmbConnection.Items.Contains(selectedConn) Then
            cmbConnection.SelectedItem = selectedConn
        End If

        ' For a new check, a lone remaining connection is selected automatically.
        If Query Is Nothing Then SetDefaultValues()
    End Sub


    Private Sub cmbConnection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cmbConnection.SelectedIndexChanged
        ' Clear removes the error icons from every control, not only the connection box.
        Me.errProvider.Clear()
    End Sub


    Private Sub txtFrom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFrom.TextChanged

    End Sub
End Class
