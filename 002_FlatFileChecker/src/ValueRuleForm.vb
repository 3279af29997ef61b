' Dialog that builds or edits a value-comparison data rule for one column: an operator and a
' value, an optional Length function, and, inside a where clause or when comparing against another
' column, a file alias and a column. The add constructor takes parent, column and type; the edit
' constructor reads them from an existing checker. On load the dropdowns are filled,
' PopulateFields copies any existing checker into the controls and ArrangeEditPanel lays them out;
' for a new rule ShowEditPanelToAdd resets the inputs instead. OK validates the inputs, and the
' caller then reads DataRule to get a new checker built from the control values.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class ValueRuleForm
    Implements IDataRuleForm

    ''' <summary>
    ''' These visibility flags decide which of the file, column and function controls show.
    ''' PopulateFields or ShowEditPanelToAdd sets them, and ArrangeEditPanel, RuleAllValuesProvided
    ''' and DataRule read them.
    ''' </summary>
    Private _edit_column_visible As Boolean
    Private _edit_file_visible As Boolean
    Private _edit_function_visible As Boolean

    ''' <summary>
    ''' This is the checker being edited. It is Nothing when adding, which is what the Load handler
    ''' tests to choose ShowEditPanelToAdd.
    ''' </summary>
    Private ReadOnly _check As ValueCompareChecker
    Private ReadOnly _column As DataColumn
    Private ReadOnly _parent As IDataRule
    Private ReadOnly _current_type As ValueCheckerType
    ''' <summary>
    ''' Drag state: drag with x and y, the last screen mouse position, moves the form; presize with
    ''' px widens the panel.
    ''' </summary>
    Private drag As Boolean
    Private x As Integer
    Private y As Integer
    Private px As Integer
    Private presize As Boolean

    ''' <summary>
    ''' The public constructors chain here so the designer controls exist before any field is
    ''' assigned.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal parent As IDataRule, ByVal column As DataColumn, ByVal type As ValueCheckerType)
        Me.New()
        _parent = parent
        _column = column
        _current_type = type
    End Sub

    ''' <summary>
    ''' DirectCast throws if the rule passed in is not a ValueCompareChecker.
    ''' </summary>
    Public Sub New(ByVal check As IDataRule)
        Me.New()
        _check = DirectCast(check, ValueCompareChecker)
        _current_type = _check.FunctionType
        _parent = check.Parent
        _column = check.Column
    End Sub

    ''' <summary>
    ''' Refills the column list for the chosen alias, resolved through the schema of the rule's own
    ''' table. It is skipped while the selection is cleared.
    ''' </summary>
    Private Sub cmbFileAlias_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFileAlias.SelectedIndexChanged
        If cmbFileAlias.SelectedItem Is Nothing Then Return
        CustomGeneralFunctions.SetColumnCombo(cmbColumn, cmbFileAlias.SelectedItem.ToString,
                                              DirectCast(_column.DataSource, Table).Schema)
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first missing input, marking only that control. File and
    ''' column are checked only while they are visible. An empty value passes only with = or !=, the
    ''' operators PopulateFields shows for IS NULL and IS NOT NULL.
    ''' </summary>
    Private Function RuleAllValuesProvided() As Boolean
        If (_edit_file_visible = True) AndAlso (FormValidations.TextInField(cmbFileAlias) = False) Then
            errProvider.SetError(cmbFileAlias, "Select the file.")
            Return False
        End If
        If (_edit_column_visible = True) AndAlso (FormValidations.TextInField(cmbColumn) = False) Then
            errProvider.SetError(cmbColumn, "Select the field.")
            Return False
        End If
        If cmbCondition.SelectedItem Is Nothing Then
            errProvider.SetError(cmbCondition, "Select the operator for the data rule.")
            Return False
        End If
        If String.IsNullOrEmpty(txtValue.Text) AndAlso cmbCondition.Text <> "=" AndAlso cmbCondition.Text <> "!=" Then
            errProvider.SetError(txtValue, "Values must be provided for this operator.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Places the visible controls left to right with 3-pixel gaps. Function visibility is
    ''' recomputed from the rule type here, overriding any earlier value. Example: a Value rule with
    ''' file and column hidden puts the operator at left 10 and the value box at the operator's
    ''' right plus 3.
    ''' </summary>
    Public Sub ArrangeEditPanel()
        cmbFileAlias.Visible = _edit_file_visible
        cmbColumn.Visible = _edit_column_visible
        _edit_function_visible = (_current_type = ValueCheckerType.Length)

        Dim FirstControl As Integer
        If _edit_function_visible Then
            FirstControl = txtFunction.Right + 3
        Else
            FirstControl = 10
        End If
        txtFunction.Visible = _edit_function_visible
        cmbFileAlias.Left = FirstControl
        If _edit_file_visible Then
            cmbColumn.Left = cmbFileAlias.Right + 3
        Else
            cmbColumn.Left = FirstControl
        End If
        If _edit_column_visible Then
            cmbCondition.Left = cmbColumn.Right + 3
        Else
            cmbCondition.Left = FirstControl
        End If
        txtValue.Left = cmbCondition.Right + 3
        txtValue.Width = 100
        ' Changing the panel width fires pnlValueCheck_Resize, which sets the form width. It also
        ' recomputes the value box width as panel width minus its left minus 35, which gives back
        ' the 100 set above.
        pnlValueCheck.Width = txtValue.Right + 35
    End Sub

    ''' <summary>
    ''' Inside a where clause the file and column pickers show, with the alias preset to the rule's
    ''' own table. Otherwise the rule applies to its own column only.
    ''' </summary>
    Public Sub ShowEditPanelToAdd()
        cmbCondition.Text = Nothing
        txtValue.Text = Nothing

        If (_parent.InWhere = True) Then
            cmbFileAlias.Text = DirectCast(_column.DataSource, Table).AliasName
            _edit_file_visible = True
            _edit_column_visible = True
        Else
            _edit_file_visible = False
            _edit_column_visible = False
        End If

        Select Case _current_type
            Case ValueCheckerType.Value
                _edit_function_visible = False
                txtFunction.Text = Nothing
            Case ValueCheckerType.Length
                _edit_function_visible = True
                txtFunction.Text = "Length"
        End Select

        ArrangeEditPanel()
        pnlValueCheck.Visible = True
    End Sub

    ''' <summary>
    ''' Does nothing when adding. DataRuleType.None returns before anything is copied, leaving all
    ''' flags False.
    ''' </summary>
    Public Sub PopulateFields()
        If _check Is Nothing Then Exit Sub
        Select Case _check.Type
            Case DataRuleType.None
                Exit Sub
            Case DataRuleType.Length
                txtFunction.Text = "Length"
                _edit_function_visible = True
            Case DataRuleType.Compare
                _edit_function_visible = False
        End Select
        ' The dropdown offers = and != rather than the null tests, so IS NULL and IS NOT NULL are
        ' mapped back to those.
        Dim temp As String = DirectCast(_check, CompareChecker).OperatorString
        If temp = "IS NULL" Then
            cmbCondition.Text = "="
        ElseIf temp = "IS NOT NULL" Then
            cmbCondition.Text = "!="
        Else
            cmbCondition.Text = temp
        End If
        txtValue.Text = DirectCast(_check, CompareChecker).Value
        ' Populate columns and table
        If TypeOf (_check) Is ValueCompareChecker Then
            Dim temp_check As ValueCompareChecker = DirectCast(_check, ValueCompareChecker)
            ' This is a reference comparison. A MyColumn object other than the rule's column means
            ' the rule compares two columns, so the column picker is shown.
            If _column IsNot temp_check.MyColumn Then
                _edit_column_visible = True
                ' For another table the alias becomes that column's table, and the column list is
                ' filled for it through the rule table's schema. For the same table the list uses
                ' the rule's own alias and the file picker stays hidden.
                If temp_check.InSameTable = False Then
                    _edit_file_visible = True
                    cmbFileAlias.Text = DirectCast(temp_check.MyColumn.DataSource, Table).AliasName
                    CustomGeneralFunctions.SetColumnCombo(cmbColumn, cmbFileAlias.Text,
                                                          DirectCast(_column.DataSource, Table).Schema)
                    cmbColumn.Text = DirectCast(temp_check.MyColumn, TableColumn).Name
                Else
                    _edit_file_visible = False
                    CustomGeneralFunctions.SetColumnCombo(cmbColumn, DirectCast(_column.DataSource, Table).AliasName,
                                                          DirectCast(_column.DataSource, Table).Schema)
                    cmbColumn.Text = DirectCast(temp_check.MyColumn, TableColumn).Name
                End If
                cmbColumn.Text = DirectCast(temp_check.MyColumn, TableColumn).Name
            Else
                _edit_column_visible = False
                _edit_file_visible = False
            End If
        Else
            _edit_column_visible = False
            _edit_file_visible = False
        End If
    End Sub

    ''' <summary>
    ''' While dragging with the left button, the form moves by the mouse delta since the last event,
    ''' then the position is stored so the next move is relative. Example: x is 100 and the mouse is
    ''' at 110, so the form moves 10 pixels right.
    ''' </summary>
    Private Sub pnlValueCheck_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlValueCheck.MouseMove
        If drag Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Me.Location = New Point((Me.Left + MousePosition.X - x), (Me.Top + MousePosition.Y - y))
                x = MousePosition.X
                y = MousePosition.Y
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            If ((Me.Width - e.X) < 10) Then
                Me.Cursor = Cursors.SizeWE
            End If
        End If
    End Sub

    Private Sub btnResize_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnResize.MouseEnter
        Cursor = Cursors.SizeWE
    End Sub

    Private Sub btnResize_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnResize.MouseLeave
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Changes the panel width by the horizontal mouse delta, and the panel's resize handler then
    ''' makes the form match.
    ''' </summary>
    Private Sub btnResize_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnResize.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If presize Then
                pnlValueCheck.Width += (MousePosition.X - px)
                px = MousePosition.X
            End If
        End If
    End Sub

    Private Sub pnlValueCheck_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlValueCheck.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            drag = True
            x = MousePosition.X
            y = MousePosition.Y
        End If
    End Sub

    Private Sub pnlValueCheck_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pnlValueCheck.MouseEnter
        Cursor = Cursors.SizeAll
    End Sub

    Private Sub pnlValueCheck_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles pnlValueCheck.MouseLeave
        Cursor = Cursors.Arrow
    End Sub

    Private Sub pnlValueCheck_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlValueCheck.MouseUp
        drag = False
    End Sub

    Private Sub btnResize_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnResize.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            presize = True
            px = MousePosition.X
        End If
    End Sub

    Private Sub btnResize_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnResize.MouseUp
        presize = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Old error marks are cleared before validating, so only the current missing input is
        ' flagged. The dialog stays open when validation fails.
        errProvider.Clear()
        If RuleAllValuesProvided() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The order matters. The dropdowns are filled first so PopulateFields can set the alias and
    ''' column text. PopulateFields sets the flags that ArrangeEditPanel reads. A new rule then gets
    ''' ShowEditPanelToAdd, which resets the inputs and arranges the panel again.
    ''' </summary>
    Private Sub frmValueRule_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CustomGeneralFunctions.SetFileDropDown(cmbFileAlias, cmbColumn, _column.DataSource)
        PopulateFields()
        ArrangeEditPanel()

        If _check Is Nothing Then
            ShowEditPanelToAdd()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the form as wide as the panel and stretches the value box to the remaining width,
    ''' leaving 35 pixels on the right.
    ''' </summary>
    Private Sub pnlValueCheck_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles pnlValueCheck.Resize
        Me.Width = pnlValueCheck.Width
        txtValue.Width = pnlValueCheck.Width - txtValue.Left - 35
    End Sub

    ''' <summary>
    ''' Each read builds a new ValueCompareChecker from the current control text; _check is never
    ''' changed. With the column picker hidden the rule's own column is used. Otherwise the column
    ''' is looked up by name in the rule's table, or in the schema's data source for the chosen
    ''' alias when that alias differs from the rule table's alias.
    ''' </summary>
    Public ReadOnly Property DataRule As IDataRule Implements IDataRuleForm.DataRule
        Get
            Dim ColumnName As String = cmbColumn.Text
            Dim TempColumn As DataColumn
            Dim DS As DataSource
            Dim tempFile As String
            If _edit_column_visible = False Then
                TempColumn = _column
            Else
                If _edit_file_visible = False Then
                    DS = _column.DataSource
                ElseIf DirectCast(_column.DataSource, Table).AliasName <> cmbFileAlias.Text Then
                    tempFile = cmbFileAlias.Text
                    DS = DirectCast(_column.DataSource, Table).Schema.DataSource(tempFile)
                Else
                    DS = _column.DataSource
                End If
                TempColumn = DS.Column(ColumnName)
            End If

            Return New ValueCompareChecker(TempColumn, _column, _parent, _current_type, cmbCondition.Text,
                                           txtValue.Text, True)

        End Get
    End Property
End Class
