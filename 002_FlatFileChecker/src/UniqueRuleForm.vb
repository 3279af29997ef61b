' Edits a uniqueness rule for one data column, either as a check on that column alone or as a
' check over several ticked columns with one chosen index column, plus an optional merge or
' duplicates-report action. A constructor stores the rule, its parent and its column. Load then
' fills the column list, picks the matching radio button and preselects the action. The action
' button writes its result straight into the stored rule. After OK, the caller reads DataRule,
' which builds a fresh checker from the controls and moves the stored action and Where filter onto
' it.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class UniqueRuleForm
    Implements IDataRuleForm

    ''' <summary>
    ''' Rule whose settings the form shows; the action button replaces its Action at once, and
    ''' DataRule copies from it.
    ''' </summary>
    Private _rule As UniqueChecker
    Private _parent As IDataRule
    Private _column As DataColumn

    ''' <summary>
    ''' Builds a new checker on every read, so the value reflects the controls at that moment. In
    ''' multi-column mode the checked list items and the index combo text are looked up by name in
    ''' the column's data source. AllValuesProvided guarantees both are filled before OK.
    ''' </summary>
    Public ReadOnly Property DataRule() As IDataRule Implements IDataRuleForm.DataRule
        Get

            Dim checkRule As UniqueChecker

            If Me.rbSingleColumn.Checked Then

                checkRule = New UniqueChecker(_parent, Me._column)

            Else
                'check columns

                Dim checkCkmns As New List(Of DataColumn)

                For Each itm As ListViewItem In Me.lstColumns.CheckedItems
                    checkCkmns.Add(Me._column.DataSource.Column(itm.Text))
                Next

                checkRule = New MultipleUniqueChecker(_parent, checkCkmns, Me._column.DataSource.Column(Me.cmbIndexColumn.Text))

            End If

            ' Moves the action and Where filter from the edited rule and repoints their
            ' back-references, so they refer to the returned checker rather than the old one.
            If Me._rule IsNot Nothing Then
                checkRule.Action = Me._rule.Action
                If Me._rule.Action IsNot Nothing Then Me._rule.Action.Check = checkRule
                checkRule.Where = Me._rule.Where
                ' Where must be a GeneralChecker here or CType throws InvalidCastException.
                If Me._rule.Where IsNot Nothing Then CType(Me._rule.Where, GeneralChecker).Parent = checkRule
            End If

            Return checkRule

        End Get
    End Property

    ''' <summary>
    ''' Edits an existing rule; its parent and column are taken from it, and a null rule throws.
    ''' </summary>
    Sub New(ByVal rule As UniqueChecker)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If rule Is Nothing Then Throw New ArgumentNullException("rule", "Data rule must be provided.")

        Me._rule = rule
        Me._parent = rule.Parent
        Me._column = rule.Column

    End Sub

    ''' <summary>
    ''' Creates a new rule, starting as a single-column UniqueChecker with no action, so Load
    ''' selects the single-column option.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule, ByVal column As DataColumn)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._parent = parent
        Me._column = column
        Me._rule = New UniqueChecker(parent, column)

    End Sub

    ''' <summary>
    ''' Lists source columns first, then expression columns, as unchecked items named after each
    ''' column.
    ''' </summary>
    Private Sub PopulateColumns()

        'populate view with columns to be checked
        For Each col As DataColumn In Me._column.DataSource.SourceColumns
            Dim itm As New ListViewItem(col.Name)
            Me.lstColumns.Items.Add(itm)
        Next

        For Each col As DataColumn In Me._column.DataSource.Expressions
            Dim itm As New ListViewItem(col.Name)
            Me.lstColumns.Items.Add(itm)
        Next

        If Me._rule.Type = DataRuleType.MultipleColumnUnique Then

            ' Holds only because Type says the rule is multi-column.
            Dim rul As MultipleUniqueChecker = Me._rule

            'mark columns already used by the rule
            For Each coll As DataColumn In rul.UniqueColumns
                ' Ticking an item raises lstColumns_ItemChecked, which adds its name to
                ' cmbIndexColumn; that is what lets the index column be selected below.
                For Each itmm As ListViewItem In Me.lstColumns.Items
                    If coll.Name = itmm.Text Then itmm.Checked = True
                Next
            Next

            Me.cmbIndexColumn.SelectedItem = rul.IndexedColumn.Name

        End If

    End Sub

    ''' <summary>
    ''' Only the multi-column mode needs input. The first missing value is flagged on the error
    ''' provider and stops the check, so at most one error shows at a time.
    ''' </summary>
    Private Function AllValuesProvided() As Boolean

        'clear any errors
        Me.errProvider.Clear()

        If Me.rbMultiColumn.Checked Then

            If Me.lstColumns.CheckedItems.Count = 0 Then
                Me.errProvider.SetError(Me.lstColumns, "Select columns for unique data rule.")
                Return False
            End If

            If String.IsNullOrEmpty(Me.cmbIndexColumn.Text) Then
                Me.errProvider.SetError(Me.cmbIndexColumn, "Select column that will be indexed")
                Return False
            End If

        End If

        Return True

    End Function

    Private Sub frmUniqueRule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'check columns
        Me.rbSingleColumn.Text = Me._column.Name

        ' Columns are listed before the radio buttons are set, so ticked items and the index combo
        ' are ready when the panel is enabled.
        Me.PopulateColumns()

        If Me._rule.Type = DataRuleType.Unique Then
            Me.rbSingleColumn.Checked = True
        Else
            Me.rbMultiColumn.Checked = True
        End If


        If Me._rule.Action Is Nothing Then
            Me.cmbAction.SelectedText = ""
        Else

            ' Setting SelectedItem raises cmbAction_SelectedIndexChanged, which sets the details
            ' button's text and enabled state.
            Select Case Me._rule.Action.Type()
                Case EnumActionType.Merge
                    Me.cmbAction.SelectedItem = "Merge"
                Case EnumActionType.DupesReport
                    Me.cmbAction.SelectedItem = "Report"
                Case Else
                    Me.cmbAction.SelectedItem = ""
            End Select
        End If

    End Sub

    Private Sub rbSingleColumn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSingleColumn.CheckedChanged
        If Me.rbSingleColumn.Checked Then Me.pnlMultiColumns.Enabled = False
    End Sub

    Private Sub rbMultiColumn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMultiColumn.CheckedChanged
        If Me.rbMultiColumn.Checked Then Me.pnlMultiColumns.Enabled = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.AllValuesProvided Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the index combo in step with the ticked columns, so only a checked column can be
    ''' chosen as the index.
    ''' </summary>
    Private Sub lstColumns_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstColumns.ItemChecked
        If e.Item.Checked Then
            Me.cmbIndexColumn.Items.Add(e.Item.Text)
        Else
            Me.cmbIndexColumn.Items.Remove(e.Item.Text)
        End If
    End Sub

    ''' <summary>
    ''' Applies the action chosen in the combo to the stored rule; nothing happens if no item is
    ''' selected.
    ''' </summary>
    Private Sub btnActionDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActionDetails.Click

        If Me.cmbAction.SelectedIndex < 0 Then Exit Sub

        Select Case Me.cmbAction.SelectedItem.ToString
            Case ""
                'remove action
                Me._rule.Action = Nothing
                btnActionDetails.Enabled = False

                MsgBox("Action was removed for this rule.")

            Case "Merge"
                'open merge form

                Using mergeForm As New MergeActionForm(Me._rule)
                    mergeForm.ShowDialog(Me)

                    ' The rule's action is replaced only when the merge dialog returns OK;
                    ' otherwise the existing action stays.
                    If mergeForm.DialogResult = Windows.Forms.DialogResult.OK Then
                        Me._rule.Action = mergeForm.Action
                        Me._rule.Action.Check = Me._rule
                    End If
                End Using

            Case "Report"

                'get report path
                Dim path As String = ""

                'check if action already has report path
                If Me._rule.Action IsNot Nothing AndAlso Me._rule.Action.Type() = EnumActionType.DupesReport Then
                    path = Me._rule.Action.TargetText
                End If

                path = InputBox("Please provide the path for the duplicate records report", "Duplicates Report", path)

                ' An empty answer, which is also what InputBox returns on Cancel, leaves the
                ' current action untouched.
                If String.IsNullOrEmpty(path) Then Exit Sub

                ' Replaces any existing action, a merge included.
                Me._rule.Action = New DuplicatesReport(path, Me._rule)


        End Select

    End Sub

    ''' <summary>
    ''' Sets the details button's caption from the chosen action and the rule's current one.
    ''' Example: the rule has a Merge action and the user picks Report, so the caption becomes
    ''' "Replace with report..".
    ''' </summary>
    Private Sub cmbAction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAction.SelectedIndexChanged

        If Me.cmbAction.SelectedIndex < 0 Then Exit Sub

        Dim btnText As String = ""

        Select Case Me.cmbAction.SelectedItem.ToString
            Case ""
                btnText = "Remove action"

                'disable button if action was not set
                If Me._rule.Action Is Nothing Then
                    Me.btnActionDetails.Enabled = False
                End If

            Case "Report"
                'enable button
                If Me._rule.Action Is Nothing Then
                    btnText = "Create report.."
                ElseIf Me._rule.Action.Type = EnumActionType.DupesReport Then
                    btnText = "Report details.."
                Else
                    btnText = "Replace with report.."
                End If

                Me.btnActionDetails.Enabled = True

            Case "Merge"
                'enable button
                If Me._rule.Action Is Nothing Then
                    btnText = "Set up merge.."
                ElseIf Me._rule.Action.Type = EnumActionType.Merge Then
                    btnText = "Merge settings..."
                Else
                    btnText = "Replace with merge.."
                End If

                Me.btnActionDetails.Enabled = True

            ' An unknown item only raises an error, and the caption is cleared to an empty string.
            Case Else
                Me.errProvider.SetError(Me.cmbAction, Me.cmbAction.SelectedItem.ToString & " action is not implemented.")

        End Select

        Me.btnActionDetails.Text = btnText

    End Sub
End Class
