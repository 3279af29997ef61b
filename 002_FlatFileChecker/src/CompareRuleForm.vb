' Implements a dialog for creating or editing a rule that compares one column against another with
' a chosen operator. The constructors record either the parent rule and column or an existing
' checker. Load fills the file and column lists, then PopulateFields restores saved values. OK
' closes the dialog only when every combo passes RequiredComboBoxCheck, after which the DataRule
' property builds a new FieldsCompareChecker from the combo texts.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class CompareRuleForm
    Implements IDataRuleForm

#Region "Private fields"
    ''' <summary>
    ''' Nothing when the dialog is creating a new rule; set only by the constructor that edits an
    ''' existing checker.
    ''' </summary>
    Private _check As FieldsCompareChecker
    Private _column As DataColumn
    Private _parent As IDataRule
    ''' <summary>
    ''' When False, the first file and column are fixed to the parent's column, and their combos are
    ''' disabled.
    ''' </summary>
    Private _inWhere As Boolean
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Runs the designer setup; both public constructors chain here before storing their state.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal parent As IDataRule, ByVal column As DataColumn)
        Me.New()
        Me._parent = parent
        Me._column = column
        Me._inWhere = parent.InWhere
    End Sub

    Public Sub New(ByVal check As FieldsCompareChecker)
        Me.New()
        Me._check = check

        Me._parent = check.Parent
        Me._column = check.Column
        Me._inWhere = _check.InWhere
    End Sub
#End Region

#Region "Event handlers"

    Private Sub cmbFileAlias_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileAlias.SelectedIndexChanged
        If cmbFileAlias.SelectedItem Is Nothing Then
            Exit Sub
        End If

        ' Rebuilds the first column list for the chosen file alias, always looking it up in the
        ' schema of _column's table.
        SetColumnCombo(cmbColumn, cmbFileAlias.SelectedItem.ToString(), CType(_column.DataSource, Table).Schema)
    End Sub

    Private Sub cmbFileAlias2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileAlias2.SelectedIndexChanged
        If cmbFileAlias2.SelectedItem Is Nothing Then
            Exit Sub
        End If

        SetColumnCombo(cmbColumn2, cmbFileAlias2.SelectedItem.ToString(), CType(_column.DataSource, Table).Schema)
    End Sub

#End Region

#Region "Private functions"

#Region "Populate fields if required"
    Private Sub PopulateFields()
        ' Left disabled outside a where clause, so the user can only choose the second column.
        cmbColumn.Enabled = _inWhere
        cmbFileAlias.Enabled = _inWhere

        If _check Is Nothing Then
            If Not _inWhere Then
                ' Preselects the parent column's own file and column when no saved checker exists.
                cmbFileAlias.Text = CType(_parent.Column.DataSource, DataSources.Table).AliasName
                ' A field that is being created is not in its file's list yet.
                If Not cmbColumn.Items.Contains(_parent.Column) Then cmbColumn.Items.Add(_parent.Column)
                cmbColumn.Text = _parent.Column.Name
            End If
        Else
            ' Editing restores both sides, the operator and the null option from the existing
            ' checker.
            cmbFileAlias.Text = CType(_check.MyColumn.DataSource, Table).AliasName
            cmbColumn.Text = _check.MyColumn.Name

            cmbFileAlias2.Text = CType(_check.RefColumn.DataSource, Table).AliasName
            cmbColumn2.Text = _check.RefColumn.Name

            cmbCondition.Text = _check.OperatorString

            chkNullsEqual.Checked = _check.TwoNullsAreEqual
        End If

    End Sub
#End Region

#Region "Check that appropriate values are in form before saving"
    Private Function AllValuesProvided() As Boolean
        ' AndAlso stops at the first combo that fails RequiredComboBoxCheck, so OK does nothing
        ' until all five pass.
        If RequiredComboBoxCheck(cmbFileAlias) AndAlso _
            RequiredComboBoxCheck(cmbFileAlias2) AndAlso _
            RequiredComboBoxCheck(cmbColumn) AndAlso _
            RequiredComboBoxCheck(cmbColumn2) AndAlso _
            RequiredComboBoxCheck(cmbCondition) Then

            Return True
        End If

        Return False
    End Function
#End Region

#End Region

#Region "Form buttons"
    Private Sub frmComapareRule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both file drop-downs are built from the same data source as the edited column.
        SetFileDropDown(cmbFileAlias, cmbColumn, _column.DataSource)

        SetFileDropDown(cmbFileAlias2, cmbColumn2, _column.DataSource)

        ' the column is either based on "this column", or another different (the one from check)
        If _check Is Nothing Then
            ' Column lists must be filled before PopulateFields, which checks cmbColumn.Items and
            ' sets texts meant to match listed entries.
            SetColumnCombo(cmbColumn, CType(_parent.Column.DataSource, DataSources.Table).AliasName, CType(_column.DataSource, Table).Schema)
            SetColumnCombo(cmbColumn2, CType(_parent.Column.DataSource, DataSources.Table).AliasName, CType(_column.DataSource, Table).Schema)
        Else
            ' When editing, both lists start from MyColumn's file; picking another alias in either
            ' file combo rebuilds that list.
            SetColumnCombo(cmbColumn, CType(_check.MyColumn.DataSource, Table).AliasName, CType(_column.DataSource, Table).Schema)
            SetColumnCombo(cmbColumn2, CType(_check.MyColumn.DataSource, Table).AliasName, CType(_column.DataSource, Table).Schema)
        End If

        ' Populate fields if values are present
        PopulateFields()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If AllValuesProvided() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
#End Region

    Public ReadOnly Property DataRule() As IDataRule Implements IDataRuleForm.DataRule
        Get
            ' The two-argument If falls back to the parent column when the lookup returns Nothing,
            ' as for a field still being created.
            Dim column As DataColumn = If(CType(_column.DataSource, Table).Schema.DataSource(cmbFileAlias.Text).Column(cmbColumn.Text), _parent.Column)
            Dim column2 As DataColumn = CType(_column.DataSource, Table).Schema.DataSource(cmbFileAlias2.Text).Column(cmbColumn2.Text)

            ' Each read builds a new checker instead of changing _check, so the caller decides
            ' whether to replace the old rule.
            Return New FieldsCompareChecker(_parent, column, column2, cmbCondition.Text, chkNullsEqual.Checked)
        End Get
    End Property
End Class
