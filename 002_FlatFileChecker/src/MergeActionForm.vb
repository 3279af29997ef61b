' Provides a dialog for configuring how a rule merges rows. On load, the combo boxes are filled
' with the data source's columns, and the fields are pre-filled from the first processor of any
' existing merge action. OK closes the dialog only when a destination and a source column are
' chosen. The caller then reads Action, which builds a new MergeRows holding one MergeProcessor
' from the current selections.
Imports System.Windows.Forms
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class MergeActionForm
    Private _rule As IDataRule
    Private _merge_action As MergeRows
    Private _file As DataSource

    Private Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps an existing action only when it is a merge; otherwise every field starts blank.
    ''' </summary>
    Public Sub New(ByVal rule As IDataRule)
        Me.New()
        _rule = rule
        _file = rule.Column.DataSource

        If rule.Action IsNot Nothing AndAlso rule.Action.Type = EnumActionType.Merge Then
            _merge_action = DirectCast(rule.Action, MergeRows)
        End If

    End Sub

    ''' <summary>
    ''' Requires the rule's data source to be a Table, because the cast fails otherwise. A blank
    ''' first entry stands for "no column" in CreateColumnOrText.
    ''' </summary>
    Private Sub PopulateComboWithColumns(ByVal combo As ComboBox, ByVal allowEmpty As Boolean)
        Dim col As DataColumn

        If allowEmpty Then combo.Items.Add("")

        For Each col In DirectCast(_file, Table).SourceColumns
            combo.Items.Add(col)
        Next

    End Sub

    ''' <summary>
    ''' Requires the rule to be a UniqueChecker, so these combos list only its unique columns.
    ''' </summary>
    Private Sub PopulateComboWithUniqueColumns(ByVal combo As ComboBox, ByVal allowEmpty As Boolean)
        Dim col As DataColumn

        If allowEmpty Then combo.Items.Add("")

        For Each col In DirectCast(_rule, UniqueChecker).UniqueColumns
            combo.Items.Add(col)
        Next

    End Sub

    Private Sub lblDestinationColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDestinationColumn.Click

    End Sub

    ''' <summary>
    ''' Checks the destination first and stops at the first missing value, so the source error shows
    ''' only once a destination is chosen.
    ''' </summary>
    Private Function AllValuesProvided() As Boolean

        If String.IsNullOrEmpty(cmbDestinationColumn.Text) Then

            errorProvider.SetError(Me.cmbDestinationColumn, "Destination column must be selected.")
            Return False
        Else
            If String.IsNullOrEmpty(cmbSourceColumn.Text) Then
                errorProvider.SetError(Me.cmbSourceColumn, "Source column must be selected.")
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Index 0 is the blank entry and -1 means typed text, so only a higher index is a real column.
    ''' For example, typing "-" gives index -1 and the text "-".
    ''' </summary>
    Public Shared Function CreateColumnOrText(ByVal comboBox As ComboBox, action As MergeRows, name As String) As ColumnOrText
        If comboBox.SelectedIndex > 0 Then
            Return New ColumnOrText(DirectCast(comboBox.SelectedItem, DataSources.DataColumn), action, name)
        Else
            Return New ColumnOrText(comboBox.Text, action, name)
        End If
    End Function

    Public ReadOnly Property Action() As IRowAction

        Get
            ' Builds a fresh action on every read and leaves the rule's existing action unchanged.
            Dim result As New MergeRows(_rule)
            Dim dest_column As DataSources.DataColumn
            Dim start_with, end_with As ColumnOrText
            Dim processor As MergeProcessor
            Dim source_col As DataSources.DataColumn

            ' These combos have no blank entry, so a selected item is always a column.
            dest_column = DirectCast(cmbDestinationColumn.SelectedItem, DataSources.DataColumn)
            source_col = DirectCast(cmbSourceColumn.SelectedItem, DataSources.DataColumn)
            start_with = CreateColumnOrText(cmbStartWith, result, "StartWith")
            end_with = CreateColumnOrText(cmbEndWith, result, "EndWith")

            processor = New MergeProcessor(dest_column, source_col, start_with, end_with, txtJoinWith.Text, result)
            result.AddProcessor(processor)

            Return result
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' When validation fails, the dialog stays open with the error markers shown.
        If AllValuesProvided() Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub frmMergeAction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The combos must be filled before the saved column objects can be selected in them below.
        PopulateComboWithColumns(cmbDestinationColumn, False)

        PopulateComboWithUniqueColumns(cmbEndWith, True)
        PopulateComboWithUniqueColumns(cmbStartWith, True)

        PopulateComboWithColumns(cmbSourceColumn, False)

        If _merge_action IsNot Nothing Then
            ' get information from current processor, if exists
            Dim processor As MergeProcessor

            ' Just one processor is supported for now.
            For Each processor In _merge_action.MergeProcessors
                ' A saved column takes priority; otherwise the saved literal text is shown.
                If processor.StartWith.Column IsNot Nothing Then
                    cmbStartWith.SelectedItem = processor.StartWith.Column
                Else
                    cmbStartWith.Text = processor.StartWith.Text
                End If

                If processor.EndWith.Column IsNot Nothing Then
                    cmbEndWith.SelectedItem = processor.EndWith.Column
                Else
                    cmbEndWith.Text = processor.EndWith.Text
                End If

                cmbDestinationColumn.SelectedItem = processor.Column
                cmbSourceColumn.SelectedItem = processor.SourceColumn
                txtJoinWith.Text = processor.JoinWith

                ' Returns after the first processor, so only that processor's settings are
                ' restored.
                Return
            Next
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
