Imports FlatFileLibrary

''' <summary>
''' Picks the row action of a rule: Delete, Move and Copy (to a path), Replace (with a value),
''' Merge (through MergeActionForm) or DupesReport (to a path, for unique rules). The empty
''' choice removes the action.
''' </summary>
Public Class FormAction
    Private _check As IDataRule
    ''' <summary>
    ''' Stays Nothing for a new rule until OK succeeds. For an existing action it keeps that action,
    ''' so closing without OK returns it unchanged.
    ''' </summary>
    Private _action As IRowAction

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal check As IDataRule)
        Me.New()
        _check = check
        ' Selecting index 0 raises SelectedIndexChanged, which sets the target box's label and
        ' enabled state for the first choice.
        cmbAction.SelectedIndex = 0
    End Sub

    Public Sub New(ByVal action As IRowAction)
        ' Runs the new-action constructor first, so index 0 is selected. Selecting the action's
        ' type name then runs the handler again for that type.
        Me.New(action.Check)
        _action = action
        cmbAction.SelectedItem = action.Type.ToString
        txtTarget.Text = action.TargetText
    End Sub

    ''' <summary>
    ''' The action chosen when the form was closed with OK.
    ''' </summary>
    Public ReadOnly Property Action() As IRowAction
        Get
            Return _action
        End Get
    End Property

    Private Sub cmbAction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAction.SelectedIndexChanged
        Select Case cmbAction.Text
            ' Move, Copy and DupesReport take a file path, and Replace takes a value. Any other
            ' choice disables the box, and the label keeps its last text.
            Case "Move", "Copy", "DupesReport"
                lblTarget.Text = "Path"
                txtTarget.Enabled = True
            Case "Replace"
                lblTarget.Text = "Value"
                txtTarget.Enabled = True
            Case Else
                txtTarget.Enabled = False
        End Select
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        errProvider.Clear()
        ' Replace may take an empty value. Every other enabled target must hold a path, so the
        ' check skips only Replace.
        If txtTarget.Enabled AndAlso cmbAction.Text <> "Replace" AndAlso Not FormValidations.TextInField(txtTarget) Then
            errProvider.SetError(txtTarget, "Please provide the path.")
            Exit Sub
        End If
        Select Case cmbAction.Text
            Case ""
                ' The empty choice clears the action, so the caller removes the action from the
                ' rule.
                _action = Nothing
            Case "Merge", "DupesReport"
                ' Merge and DupesReport are only accepted when the rule is a UniqueChecker,
                ' because both are built from one.
                If Not TypeOf _check Is UniqueChecker Then
                    errProvider.SetError(cmbAction, "This action is for unique rules only.")
                    Exit Sub
                End If
                If cmbAction.Text = "DupesReport" Then
                    _action = New DuplicatesReport(txtTarget.Text, CType(_check, UniqueChecker))
                Else
                    Using mergeForm As New MergeActionForm(_check)
                        ' If the merge dialog is cancelled, this form stays open and _action keeps
                        ' its previous value.
                        If mergeForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
                        _action = mergeForm.Action
                    End Using
                End If
            Case Else
                ' The combo text is parsed as an EnumActionType name, so every other item must
                ' match a member of that enum. For example, Move with the target moved.csv gives
                ' the saved element Move Path="moved.csv".
                _action = RowActionCreator.Create(CType([Enum].Parse(GetType(EnumActionType), cmbAction.Text), EnumActionType), _check, txtTarget.Text)
        End Select
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
