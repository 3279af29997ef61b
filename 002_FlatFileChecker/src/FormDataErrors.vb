Imports Microsoft.VisualBasic.PowerPacks
Imports FlatFileLibrary

''' <summary>
''' Holds the errors currently shown, in grid row order; it is rebuilt on every PopulateErrorTable
''' call, so hidden cell 4 matches an index into it.
''' </summary>
Public Class FormDataErrors
    Private DataErrors As List(Of DataSources.DataError)
    Private _schema As FlatFileLibrary.FlatFileSchema
    ''' <summary>
    ''' Record number targeted by the context menu; -1 means no row is targeted, and both menu
    ''' handlers do nothing then.
    ''' </summary>
    Protected _row_deleted As Integer = -1
    Protected _deleted_from As DataSources.DataSource
    Protected _corrections As CorrectionCollection

    ''' <summary>
    ''' The schema must be set before PopulateFileFilter, which reads its data sources.
    ''' </summary>
    Public Sub New(ByVal schema As FlatFileLibrary.FlatFileSchema)
        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._schema = schema
        ' Init correction collection
        _corrections = New CorrectionCollection(schema)
        ' Populate the filter
        PopulateFileFilter()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Pending corrections exist only in memory until Apply, so closing discards them.
        If Me._corrections IsNot Nothing AndAlso Me._corrections.Count > 0 Then
            If MsgBox("If you leave this form your changes will be lost. Do you want to continue?", MsgBoxStyle.YesNo, "Changes are pending") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    'the FileName parameter is an option used to filter the result for a particular file
    'the ColumnName parameter is an option used to filter the result for a particular column
    Private Sub PopulateErrorTable(Optional ByVal FileName As String = Nothing, Optional ByVal ColumnName As String = Nothing)
        ' Grid cell layout used throughout this form: 0 file alias, 1 column name, 2 line in
        ' source, 3 editable value, 4 error id, 5 action, 6 value as loaded, 7 record number.
        Dim i As Integer
        Dim rowIndex As Integer

        DataErrors = New List(Of DataSources.DataError)
        Me.grdErrors.Rows.Clear()
        lstErrorMessage.Clear()

        'populate grid from DataError collection
        i = 0
        'loop for each source
        For Each curFile As DataSources.DataSource In Me._schema.DataSources
            'if we are filtering, check name
            If String.IsNullOrEmpty(FileName) = False AndAlso curFile.AliasName <> FileName Then
                Continue For
            End If
            If curFile.Errors Is Nothing Then
                Continue For
            End If
            'loop for each error in the file
            For Each myerror As DataSources.DataError In curFile.Errors
                'if we are filtering, check name
                If ColumnName <> Nothing AndAlso myerror.Column.Name <> ColumnName Then
                    Continue For
                End If
                rowIndex = Me.grdErrors.Rows.Add
                With Me.grdErrors.Rows(rowIndex)
                    'populate the cells
                    .Cells(0).Value = curFile.AliasName
                    .Cells(1).Value = myerror.Column.Name
                    .Cells(2).Value = myerror.RowInSource
                    .Cells(3).Value = myerror.Value
                    .Cells(4).Value = i
                    .Cells(7).Value = myerror.Row
                    'save action
                    If myerror.TopAction IsNot Nothing Then
                        .Cells(5).Value = myerror.TopAction.ToString()
                    End If
                    ' Kept hidden so CellEndEdit can tell whether the user changed the value.
                    .Cells(6).Value = myerror.Value
                    'save for linking
                    DataErrors.Add(myerror)
                End With
                'increase error identification number
                i += 1
            Next
        Next

        ' Records already marked for deletion stay locked after the grid is rebuilt.
        For Each correction As IValueCorrection In Me._corrections
            If correction.CorrectionType = EnumCorrectionType.Delete Then LockRows(correction.DataSource, correction.Row, True)
        Next

        Me.grdErrors.Refresh()
    End Sub

    Private Sub ShowMessage(ByVal msg As String)
        'The TextBox is used to display a message at the bottom.
        txtMessage.Text = msg
        ShowMessage(True)
    End Sub

    Private Sub ShowMessage(ByVal value As Boolean)
        'Enables or disables the message.
        btnHideMessage.Visible = value
        txtMessage.Visible = value
    End Sub

    Private Sub frmDataErrors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'populate the table grid using the current data errors in the flatfiles collection
        'don't filter options
        PopulateErrorTable()
    End Sub

    Private Sub cmbFileAlias_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFileAlias.SelectedIndexChanged
        'update filtered info on the grid
        Me.grdErrors.Rows.Clear()
        ' The empty first item gives an empty alias, which shows all files and hides the column
        ' filter.
        PopulateErrorTable(cmbFileAlias.Text)
        PopulateColumnFilter(cmbFileAlias.Text)
    End Sub

    Private Sub cmbColumnFilter_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbColumnFilter.SelectedIndexChanged
        'update filtered info on the grid
        PopulateErrorTable(cmbFileAlias.Text, cmbColumnFilter.Text)
    End Sub

    Private Sub PopulateFileFilter()
        'populates the filter combobox with lookup file alias
        Me.cmbFileAlias.Items.Clear()
        ' The empty entry lets the user clear the file filter.
        Me.cmbFileAlias.Items.Add("")
        For Each f As DataSources.DataSource In Me._schema.DataSources
            ' Do not add lookup files as possible filters, they are not considered error contributors
            If f.IsLookup Then
                Continue For
            End If
            ' Files with no errors are left out so every listed filter yields rows.
            If f.Errors Is Nothing OrElse f.Errors.Count <= 0 Then
                Continue For
            End If
            Me.cmbFileAlias.Items.Add(f.AliasName)
        Next
    End Sub

    Private Sub PopulateColumnFilter(Optional ByVal FileName As String = Nothing)
        'populates the filter combobox with columns that have errors
        Me.cmbColumnFilter.Items.Clear()
        ' An empty name is treated like Nothing here, so the column panel stays hidden for "all
        ' files".
        If FileName <> Nothing Then
            Me.pnlColumnFilter.Visible = True
            For Each f As DataSources.DataSource In Me._schema.DataSources
                If f.AliasName = FileName Then
                    Me.cmbColumnFilter.Items.Add("")
                    For Each c As DataSources.DataColumn In f.SourceColumns
                        'verify that an error is associated with the column
                        For Each error1 As DataSources.DataError In f.Errors
                            ' Compares by reference, so the error must point to this same column
                            ' object; Exit For adds each column at most once.
                            If error1.Column Is c Then
                                Me.cmbColumnFilter.Items.Add(c.Name)
                                Exit For
                            End If
                        Next
                    Next
                End If
            Next
        Else
            Me.pnlColumnFilter.Visible = False
        End If
    End Sub

    Private Sub grdErrors_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdErrors.CellClick
        If e.RowIndex < 0 Then Exit Sub

        Dim curRuleExpression As FlatFileLibrary.IDataRule
        Dim curError As FlatFileLibrary.DataSources.DataError = Nothing
        Dim ErrorCell As FlatFileLibrary.DataSources.DataError
        Dim ErrorRecord As Integer = CInt(grdErrors.Rows(e.RowIndex).Cells(7).Value)

        'which error is it
        For Each ErrorCell In DataErrors
            ' The error is found by file alias and column name, both case-insensitive, plus record
            ' number, not by the hidden id in cell 4. With no match the rule list keeps its
            ' previous content.
            If ErrorCell.Column.DataSource.AliasName.ToUpper = grdErrors.Rows(e.RowIndex).Cells(0).Value.ToString.ToUpper AndAlso _
               ErrorCell.Row = ErrorRecord AndAlso _
               ErrorCell.Column.Name.ToUpper = grdErrors.Rows(e.RowIndex).Cells(1).Value.ToString.ToUpper Then
                curError = ErrorCell
                Exit For
            End If
        Next
        If curError Is Nothing Then Exit Sub

        'populate the Rule Expression list with characteristics
        Dim currentItem As ListViewItem
        lstErrorMessage.Items.Clear()
        ' Columns are rebuilt and the view switched to Details, replacing the List view set in the
        ' designer.
        lstErrorMessage.Columns.Clear()
        lstErrorMessage.Columns.Add("Rule Type", 100, HorizontalAlignment.Right)
        lstErrorMessage.Columns.Add("Data Rule Condition", 500, HorizontalAlignment.Left)
        lstErrorMessage.View = View.Details
        For Each curRuleExpression In curError.Checks
            currentItem = New ListViewItem(FlatFileLibrary.GeneralChecker.GetCheckType(curRuleExpression.Type))
            ' Newlines are replaced so each rule message fits on one list line.
            currentItem.SubItems.Add(Replace(curRuleExpression.ErrorMessage, vbNewLine, " "))
            lstErrorMessage.Items.Add(currentItem)
        Next
        'moves the scroll bar
        SetSpliter()
    End Sub

#Region " Manage the Grid Resize "
    Private Sub frmDataErrors_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'resize controls
        Me.spltFormContainer.Width = Me.Width - 40
        Me.lstErrorMessage.Width = Me.spltFormContainer.Width - 10
        Me.grdErrors.Width = Me.spltFormContainer.Width
        ' The heights come from the splitter: Mono measures the panels 0 while it lays the form out.
        Me.grdErrors.Height = Me.spltFormContainer.SplitterDistance - 60
        Me.spltFormContainer.Height = Me.Height - 100
        SetSpliter()
    End Sub

    Private Sub SetSpliter()
        'Moves the Scroll bar when the form is resize and when the Rule Expression is populated with characteristics.
        Me.spltFormContainer.SplitterDistance = Me.spltFormContainer.Height - (Me.lstErrorMessage.Height + 40)
        ' The minimum height grows with the lower panel so the grid area cannot be squeezed away.
        Me.MinimumSize = New System.Drawing.Size(100, Me.spltFormContainer.Panel2.Height + 200)
    End Sub

    Private Sub spltFormContainer_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles spltFormContainer.SplitterMoving
        Me.grdErrors.Height = Me.spltFormContainer.Panel1.Height - 60
    End Sub

    Private Sub spltFormContainer_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles spltFormContainer.SplitterMoved
        'sets the constraint on grid width for auto size columns
        Me.grdErrors.Height = Me.spltFormContainer.SplitterDistance - 60
        ' The rule list follows the lower panel, leaving 30 pixels for the label above it.
        Me.lstErrorMessage.Height = Me.spltFormContainer.Height - Me.spltFormContainer.SplitterDistance - Me.spltFormContainer.SplitterWidth - 30
    End Sub
#End Region

#Region " Manage Grid Row Header "
    Private Sub grdErrors_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles grdErrors.RowPostPaint
        If Me._corrections Is Nothing Then
            Exit Sub
        End If

        Dim row As DataGridViewRow = Me.grdErrors.Rows(e.RowIndex)
        Dim rowIndex As Integer = CInt(row.Cells(7).Value)
        Dim ds As DataSources.DataSource = Me._schema.DataSource(CStr(row.Cells(0).Value))
        Dim ctl As Control

        'Get the left edge of the row
        Dim leftEdge As Integer = e.RowBounds.Left + Me.grdErrors.RowHeadersWidth + 5
        'Get the top of the row
        Dim rowTop As Integer = e.RowBounds.Top
        'Get the right edge of the row
        Dim rightEdge As Integer = e.RowBounds.Left + e.RowBounds.Width - 5

        For Each ctl In Me.grdErrors.Controls
            ' A visible vertical scroll bar overlaps the rows, so the line is shortened by its
            ' width.
            If TypeOf ctl Is VScrollBar AndAlso ctl.Visible Then
                'This control is the automatically added vertical scroll bar
                'Subtract it's width, making rightEdge more accurate
                rightEdge -= SystemInformation.VerticalScrollBarWidth
            End If
        Next

        'Get the height of the row (to calculate the center)
        Dim rowHeight As Integer = e.RowBounds.Height

        ' Rows whose record is marked for deletion get a red line through their vertical middle.
        If Me._corrections.IsDeletedRow(ds, rowIndex) Then
            'Draw a horizontal line across the row
            Using redPen As New Pen(Brushes.Red, 1)
                e.Graphics.DrawLine(redPen, New Point(leftEdge, rowTop + CInt(rowHeight / 2)), _
                    New Point(rightEdge, rowTop + CInt(rowHeight / 2)))
            End Using
            Using rowerror As New SolidBrush(Me.grdErrors.RowHeadersDefaultCellStyle.ForeColor)
            End Using
        End If
    End Sub

    'to give a number to row on the left (in the rowhead area)
    Private Sub grdErrors_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdErrors.RowsAdded
        grdErrors.Rows(e.RowIndex).HeaderCell.Value = (e.RowIndex + 1).ToString
    End Sub

    'update the row header numbers
    Private Sub grdErrors_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdErrors.Sorted
        Dim row As DataGridViewRow
        For Each row In grdErrors.Rows
            ' Header numbers follow rows when sorted, so they are rewritten to stay 1-based in
            ' display order.
            row.HeaderCell.Value = (row.Index + 1).ToString
        Next
    End Sub
#End Region

#Region " Manage Grid Cell Editing "

    Private Sub ShowCorrectionsControls()
        ' The message shows the effective count, while the button shows whenever any correction is
        ' held.
        Me.ShowMessage("Number of rows with changes: " & _corrections.EffectiveCount().ToString(System.Globalization.CultureInfo.CurrentUICulture))
        Me.btnApplyCorrections.Visible = (Me._corrections.Count > 0)
    End Sub

    Private Sub grdErrors_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdErrors.CellEndEdit
        Dim rowIndex As Integer = e.RowIndex
        Dim value As String = CStr(Me.grdErrors.Rows(rowIndex).Cells(3).Value)
        Dim originalvalue As String = CStr(Me.grdErrors.Rows(rowIndex).Cells(6).Value)
        Dim ErrorRecord As Integer = CInt(Me.grdErrors.Rows(rowIndex).Cells(7).Value)
        Dim FileName As String = CStr(Me.grdErrors.Rows(rowIndex).Cells(0).Value)
        Dim ColumnName As String = CStr(Me.grdErrors.Rows(rowIndex).Cells(1).Value)
        Dim ds As DataSources.DataSource = Me._schema.DataSource(FileName)
        Dim defaultGridColor As Color

        ' Only the Value column is editable among the visible columns, so the edited value is
        ' compared with the value in hidden cell 6.
        If value <> originalvalue Then
            'change in value
            Me.grdErrors.Rows(rowIndex).Cells(3).Style.BackColor = Color.LightSteelBlue
            Me.grdErrors.Rows(rowIndex).Cells(3).Style.SelectionBackColor = Color.SteelBlue
        Else
            'value without change
            Me.grdErrors.Rows(rowIndex).Cells(3).Style.BackColor = Color.White
            ' An unassigned Color is Color.Empty, so the cell falls back to the inherited
            ' selection colour.
            Me.grdErrors.Rows(rowIndex).Cells(3).Style.SelectionBackColor = defaultGridColor
        End If

        ' Update value in corrections
        _corrections.AddCorrection(New UpdateRecordCorrection(ErrorRecord, ds.Column(ColumnName), value, originalvalue))
        ShowCorrectionsControls()
    End Sub

    Private Sub btnApplyCorrections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyCorrections.Click
        'Updates the data values in the file in disk only in the cells that were changed.
        'deletes the entire file record
        Try
            ' On failure the corrections are kept, so the user can try again.
            _corrections.Apply()
        Catch ex As Exception
            ShowMessage("Failed to apply changes due to the following error: " & ex.Message)
            Exit Sub
        End Try

        Me.btnApplyCorrections.Visible = False
        ' Reloads with the current filters so the grid reflects the applied changes.
        PopulateErrorTable(Me.cmbFileAlias.Text, Me.cmbColumnFilter.Text)
        'Displays the number of rows in bottom label.
        ShowMessage("Changes were applied to " & _corrections.EffectiveCount() & " values.")
        ' Clear corrections
        Me._corrections.Clear()
    End Sub

    Private Sub btnHideMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideMessage.Click
        ShowMessage(False)
    End Sub

    Private Sub LockRows(ByVal source As DataSources.DataSource, ByVal rowInFile As Integer, ByVal lock As Boolean)
        ' One record can have errors in several columns, so every grid row of the same file and
        ' record number is locked together.
        For Each row As DataGridViewRow In Me.grdErrors.Rows
            If CInt(row.Cells(7).Value) = rowInFile AndAlso source.SameAliasWith(Me._schema.DataSource(row.Cells(0).Value.ToString)) Then
                ' A cell's own style still wins over the row style, so an edited value keeps its
                ' blue marking while locked.
                row.ReadOnly = lock
                If lock Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    ' A row default colour overrides the column styles set in the designer, so the
                    ' designer colours of the File, Column, Line and Action cells are restored one
                    ' by one.
                    row.DefaultCellStyle.BackColor = Color.White
                    row.Cells(0).Style.BackColor = Color.WhiteSmoke
                    row.Cells(1).Style.BackColor = Color.WhiteSmoke
                    row.Cells(2).Style.BackColor = Color.WhiteSmoke
                    row.Cells(5).Style.BackColor = Color.LemonChiffon
                End If
            End If
        Next
    End Sub

    Private Sub menuGridViewClickDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuGridViewClickDelete.Click
        'Marks the record as deleted.
        If Me._row_deleted >= 0 Then
            'valid row index
            LockRows(Me._deleted_from, Me._row_deleted, True)
            Me._corrections.AddCorrection(New DeleteRecordCorrection(Me._deleted_from, Me._row_deleted))
            ShowCorrectionsControls()
            ' Cleared so a repeated menu click cannot add the same deletion again.
            Me._row_deleted = -1
        End If
        Me.Refresh()
    End Sub


    Private Sub menuGridViewClickUnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuGridViewClickUnDelete.Click
        'Reverses the deletion of the record.
        If Me._row_deleted >= 0 Then
            ' valid row index
            Dim c As IValueCorrection = Me._corrections.DeleteCorrection(Me._deleted_from, Me._row_deleted)
            If c IsNot Nothing Then
                Me._corrections.Remove(c)
                LockRows(Me._deleted_from, Me._row_deleted, False)
                ShowCorrectionsControls()
            End If
            Me._row_deleted = -1
        End If
        Me.Refresh()
    End Sub

    Private Sub grdErrors_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdErrors.CellMouseClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim row As Integer = CInt(Me.grdErrors.Rows(e.RowIndex).Cells(7).Value)
        Dim ds As DataSources.DataSource = Me._schema.DataSource(CStr(Me.grdErrors.Rows(e.RowIndex).Cells(0).Value))
        ' Determine which row was clicked. If the user is clicking with the right mouse button BEFORE clicking the left mouse button, we don't want to miss it
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The target is stored here because the menu handlers run later, outside this event.
            Me._row_deleted = row
            Me._deleted_from = ds
            Dim isDeleted As Boolean = Me._corrections.IsDeletedRow(ds, row)
            ' Only the item that applies to the current state of the record is shown.
            Me.menuGridViewClickDelete.Visible = Not isDeleted
            Me.menuGridViewClickUnDelete.Visible = isDeleted
            'Displays options
            menuGridViewClick.Show(System.Windows.Forms.Control.MousePosition)
        Else
            ' A left click clears the target so a later menu click cannot act on a stale row.
            Me._row_deleted = -1
        End If
    End Sub
#End Region

    Private Sub txtMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged

    End Sub
End Class
