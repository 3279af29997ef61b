Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

''' <summary>
''' Adds or edits a VB expression rule: the expression, the condition and value it is compared
''' with, and the type and format of the comparison.
''' </summary>
Public Class ExpressionRuleForm
    Implements IDataRuleForm

    ''' <summary>
    ''' The parent and the column are handed unchanged to each VBExpressionChecker that DataRule
    ''' builds.
    ''' </summary>
    Private _parent As IDataRule
    Private _column As DataColumn

    Private Sub New()
        InitializeComponent()
        ' Starting on the first items means DataRule never reads an empty condition or type for a
        ' new rule.
        cmbCondition.SelectedIndex = 0
        cmbType.SelectedIndex = 0
    End Sub

    Public Sub New(ByVal parent As IDataRule, ByVal column As DataColumn)
        Me.New()
        _parent = parent
        _column = column
    End Sub

    ''' <summary>
    ''' The edit constructor fills the controls from an existing checker. A parameter type other
    ''' than Numeric or DateType leaves cmbType on the first item, which the private constructor
    ''' selected.
    ''' </summary>
    Public Sub New(ByVal check As VBExpressionChecker)
        Me.New(check.Parent, check.Column)
        txtExpression.Text = check.Expression
        cmbCondition.SelectedItem = check.OperatorString
        txtValue.Text = check.Value
        txtFormat.Text = check.Format
        Select Case check.ParametersType
            Case EnumBenchmarkType.Numeric : cmbType.SelectedItem = "Number"
            Case EnumBenchmarkType.DateType : cmbType.SelectedItem = "DateTime"
        End Select
    End Sub

    Public ReadOnly Property DataRule() As IDataRule Implements IDataRuleForm.DataRule
        Get
            ' Each read of DataRule builds a new checker from the current controls, so an edited
            ' rule comes back as a new object. The operator type is derived from both the
            ' condition text and the value text.
            Dim rule As New VBExpressionChecker(txtExpression.Text, ConditionTypeParser.GetOperatorType(cmbCondition.Text, txtValue.Text), txtValue.Text, _parent, _column)
            rule.OperatorString = cmbCondition.Text
            rule.Format = txtFormat.Text
            Select Case cmbType.Text
                Case "Number" : rule.ParametersType = EnumBenchmarkType.Numeric
                Case "DateTime" : rule.ParametersType = EnumBenchmarkType.DateType
                ' Any type text other than Number or DateTime becomes StringType.
                Case Else : rule.ParametersType = EnumBenchmarkType.StringType
            End Select
            Return rule
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        errProvider.Clear()
        ' Only the expression is required; an empty value or format is accepted and passed on as
        ' it stands.
        If Not FormValidations.TextInField(txtExpression) Then
            errProvider.SetError(txtExpression, "Please provide the expression.")
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
