' Shows a data source in an editable grid, so that the user can review its records and validation
' errors and queue changes before they are written back. PopulateDataGrid loads rows from the
' DataSource into a DataSet table and binds it to the grid. It then marks expression columns and
' error cells, and adds a hidden RecordNumber column holding each row's 1-based grid position.
' Cell edits and row deletions are collected as corrections keyed by that record number in the
' shared _corrections collection. The apply button reloads the whole source, applies the
' corrections, clears them and the stored errors, and rebuilds the grid.
Imports FlatFileLibrary.DataSources
Imports FlatFileLibrary
Imports System.Globalization
Imports System.Threading

Public Class PreviewDataForm

    ''' <summary>
    ''' Row filters used by RestrictGridView: every row, only rows with at least one DataError, or
    ''' only rows with none.
    ''' </summary>
    Private Enum GridViewType
        All
        Errors
        Valid
    End Enum

    ''' <summary>
    ''' Column index of the hidden RecordNumber column; it is set after binding and re-read whenever
    ''' a column is removed.
    ''' </summary>
    Private _RowColumn As Integer
    Private _table As DataSource
    ''' <summary>
    ''' Schema of the previewed table, used only to build the correction collection.
    ''' </summary>
    Private _schema As FlatFileSchema
    ''' <summary>
    ''' Record number of the row last right-clicked while no rows were selected; -1 means no
    ''' single-row target for the delete and undelete menu items.
    ''' </summary>
    Protected _row_deleted As Integer = -1
    ''' <summary>
    ''' Pending edits and deletions keyed by record number; emptied only after a successful apply.
    ''' </summary>
    Protected _corrections As CorrectionCollection
    ''' <summary>
    ''' Cell text captured when an edit starts; CellEndEdit uses it as the baseline and then resets
    ''' it.
    ''' </summary>
    Private _old_value As String
    ''' <summary>
    ''' Grid index of the right-clicked column header; -1 when the last header click was not a right
    ''' click.
    ''' </summary>
    Private _column_to_remove As Integer = -1
    ''' <summary>
    ''' Once set by the load-all link, it makes NumberOfRecordsToShow return -1, so later rebuilds,
    ''' such as the one after applying, also load every record.
    ''' </summary>
    Private blnShowAllRecords As Boolean

    ''' <summary>
    ''' Parameterless constructor used only by the public one, so the designer initialization always
    ''' runs first.
    ''' </summary>
    Private Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The argument must also be a Table; otherwise the DirectCast calls throw
    ''' InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal table As DataSource)
        MyClass.New()

        _table = table
        _schema = DirectCast(table, Table).Schema
        _corrections = New CorrectionCollection(_schema)
        Me.Text = "Preview data source - " & DirectCast(table, Table).AliasName

    End Sub

    ''' <summary>
    ''' Load data from source
    ''' </summary>
    ''' <param name="rows">Number of rows to load. The failv velue is to return All records in data source.</param>
    ''' <remarks></remarks>
    Private Sub LoadData(ByVal rows As Integer)
        Dim evt As AutoResetEvent = New AutoResetEvent(False)
        'check to see if needs to initiate the file before accessing data
        If _table.SourceType = SourceType.FlatFile Then
            ' Flat files must be initiated before their rows can be read; other source types load
            ' directly.
            DirectCast(_table, FlatFile).Initiate()
        End If

        ' A positive count loads at most that many rows; zero or -1 loads the whole source.
        If rows > 0 Then
            _table.Load(evt, rows)
        Else
            _table.Load(evt)
        End If
    End Sub

    ''' <summary>
    ''' Row limit for a preview: the configured maximum, or -1, meaning all rows, once the user has
    ''' asked for all records.
    ''' </summary>
    Private ReadOnly Property NumberOfRecordsToShow() As Integer
        Get
            If blnShowAllRecords = False Then
                Return My.Settings.DataPreviewMaxRows
            Else
                Return -1
            End If
        End Get
    End Property

    Private Sub frmPreviewData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateDataGrid(NumberOfRecordsToShow)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch, loading n rows, or all rows when n is not positive. Load
    ''' errors are reported but do not stop the method, so the grid still shows whatever rows the
    ''' source holds. Highlighting runs before the hidden record number column is added.
    ''' </summary>
    Public Sub PopulateDataGrid(ByVal n As Integer)
        grdDataPreview.DataBindings.Clear()
        grdDataPreview.Columns.Clear()

        Trace.WriteLine("Loading data source for preview: " & DirectCast(_table, Table).AliasName, "Info")
        ' Without source columns there is nothing to bind, so the grid is left empty apart from
        ' the error message.
        If DirectCast(_table, Table).SourceColumns.Count = 0 Then
            ShowError("Columns are not defined for this datasource. Please add columns to preview.")
            Exit Sub
        End If


        ' Load data from source
        Try
            LoadData(n)
        Catch ex As FormatTableException
            ShowError("Failed to load data for preview due to wrong data format. " & ex.Message)
        Catch ex As Exception
            ShowError("Failed to load data for preview due to following error. " & ControlChars.NewLine & ex.Message)
        End Try


        'load data to grid
        Dim ds As DataSet

        ds = New DataSet("DataPreview")
        ds.Tables.Add("SourcePreview")

        Dim c As DataColumn
        ' One text column per source column, expression columns included, in the order AllColumns
        ' returns them.
        For Each c In _table.AllColumns
            ds.Tables(0).Columns.Add(c.Name)
        Next

        Dim row As Integer
        Try
            For row = 0 To _table.RowsCount - 1
                Dim s() As String
                ' Each row arrives as a string array whose items fill the new DataTable row in
                ' column order.
                s = _table.Row(row)
                ds.Tables(0).Rows.Add(s)
            Next
        Catch ex As Exception
            ShowError(ex.Message)
        Finally
            ' The source is reset even when copying fails, so the next load starts from a clean
            ' state.
            _table.Reset()
        End Try

        With grdDataPreview
            'bind data to grid
            .DataSource = ds.Tables(0)

            .TopLeftHeaderCell.Value = "Line N"

            'check size of columns
            Dim totalcolumnsize As Integer = 0
            Dim col As DataGridViewColumn
            For Each col In .Columns
                totalcolumnsize += col.HeaderCell.Size.Width
                ' Programmatic sort mode stops header clicks from reordering rows. Other methods
                ' address grid rows by record number minus one, so that mapping holds only while
                ' rows stay in load order.
                col.SortMode = DataGridViewColumnSortMode.Programmatic
            Next
            'the sum of header size should not cover all width of grid
            'so filling the column is necessary
            If totalcolumnsize < .Width AndAlso .ColumnCount > 0 Then
                .Columns(.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If

            ' Both highlight passes match grid columns by name or order, so they must run while
            ' the grid has only the data columns.
            HighlightCalculatedFields()
            HighlightErrors()

            'add colunmn with row number
            _RowColumn = .Columns.Add("RecordNumber", "Record N")
            .Columns(_RowColumn).Visible = False
            'populate row number for each row
            For row = 0 To .RowCount - 1
                ' The visible header shows the row's line in the source, while the hidden cell
                ' keeps the grid position used as the correction key.
                .Rows(row).HeaderCell.Value = _table.RowInSource(row + 1).ToString
                .Rows(row).Cells(_RowColumn).Value = row + 1
            Next

        End With

        lblNumberOfRecordsMessage.Visible = False

        ' Worked example with a limit of 500: exactly 500 rows gives "Showing first 500 records"
        ' and shows the load-all link, while 120 rows gives "File contains 120 records". A load of
        ' all rows with n = -1 always takes the second branch.
        If n > 0 AndAlso grdDataPreview.RowCount = n Then
            lblNumberOfRecordsMessage.Text = "Showing first " & n
            If n = 1 Then
                lblNumberOfRecordsMessage.Text &= " record"
            Else
                lblNumberOfRecordsMessage.Text &= " records"
            End If

            lnkLoadAll.Visible = True
        ElseIf n < 0 OrElse grdDataPreview.RowCount < n Then
            lblNumberOfRecordsMessage.Text = "File contains " & grdDataPreview.RowCount
            If grdDataPreview.RowCount = 1 Then
                lblNumberOfRecordsMessage.Text &= " record"
            Else
                lblNumberOfRecordsMessage.Text &= " records"
            End If
        End If

        lblNumberOfRecordsMessage.Visible = True

    End Sub

    ''' <summary>
    ''' Expression columns are computed rather than read from the source, so they get a dark header
    ''' and become read-only. This keeps the user from queuing edits to them.
    ''' </summary>
    Public Sub HighlightCalculatedFields()
        With grdDataPreview
            'check if there are columns preview that are computed fields
            'and hightlight them
            Dim column As DataGridViewColumn
            Dim colSource As DataColumn
            For Each colSource In _table.AllColumns
                If colSource.ColumnType = DataColumnType.Expression Then
                    For Each column In .Columns
                        If colSource.Name = column.Name Then
                            column.HeaderCell.Style.BackColor = Color.DarkSlateGray
                            column.ReadOnly = True
                        End If
                    Next
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Colours each error cell and sets its tooltip. The error's Row is used as a 1-based grid
    ''' position, and its column's Order as the grid column index.
    ''' </summary>
    Public Sub HighlightErrors()
        Dim row As Integer
        Dim message As String
        'check errors in data and highlight
        With grdDataPreview
            If _table.Errors IsNot Nothing AndAlso _table.Errors.Count > 0 Then

                For Each err As DataError In _table.Errors
                    'row is the record number in data source, which
                    'can be diference from the row index in grid view
                    row = err.Row
                    'the grid might not be loaded to all rows in source
                    'so check if the row exists in grid view before highlight error
                    If row <= .Rows.Count AndAlso err.Column.Order < .Columns.Count Then
                        message = ""
                        .Rows(row - 1).Cells(err.Column.Order).Style.ForeColor = Color.DarkRed
                        .Rows(row - 1).Cells(err.Column.Order).Style.BackColor = Color.Coral

                        'if action top is delete, cross the header for row to be deleted
                        If err.TopAction IsNot Nothing Then
                            Select Case err.TopAction.Type
                                Case EnumActionType.Delete
                                    ' The strikeout header marks rows whose top-ranked action is a
                                    ' delete.
                                    .Rows(row - 1).HeaderCell.Style.Font = New System.Drawing.Font(.Font.Name, 8, FontStyle.Strikeout)
                                    .Rows(row - 1).HeaderCell.ToolTipText = "Record will be deleted from the valid records file."
                            End Select
                        End If

                        'loads tooltip with error message
                        For Each rule In err.Checks
                            ' Messages from all failed checks are joined with no separator into a
                            ' single tooltip.
                            message &= rule.DataRuleMessage
                        Next
                        .Rows(row - 1).Cells(err.Column.Order).ToolTipText = message
                    End If
                Next


            End If

        End With

    End Sub


    ''' <summary>
    ''' Appends to the error box rather than replacing its text, so several failures in one load
    ''' pile up until the close button clears them.
    ''' </summary>
    Private Sub ShowError(ByVal message As String)
        If Not String.IsNullOrEmpty(txtErrorMessage.Text) Then
            txtErrorMessage.Text &= ControlChars.NewLine
        End If
        txtErrorMessage.Text &= message

        txtErrorMessage.Visible = True
        btnCloseMessage.Visible = True
    End Sub

    Private Sub HideError()
        txtErrorMessage.Text = ""
        txtErrorMessage.Visible = False
        btnCloseMessage.Visible = False
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Pending corrections exist only in memory, so closing asks for confirmation and a No
        ' answer keeps the form open.
        If Not _corrections Is Nothing AndAlso _corrections.Count > 0 Then
            If MsgBox("If you leave this form your changes will be lost. Do you want to continue?", MsgBoxStyle.YesNo, "Changes are pending") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        Me.Close()

        Me.Close()
    End Sub

    ''' <summary>
    ''' A row counts as deleted when the collection holds a delete correction for that record
    ''' number.
    ''' </summary>
    Protected Function IsDeletedRow(ByVal dataSource As DataSource, ByVal rowInFile As Integer) As Boolean
        Return Not _corrections.DeleteCorrection(dataSource, rowInFile) Is Nothing
    End Function

    Private Sub grdDataPreview_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdDataPreview.CellBeginEdit
        ' Stores the text before the edit so that CellEndEdit has a baseline when no earlier
        ' correction exists for this cell.
        _old_value = grdDataPreview.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
    End Sub

    ''' <summary>
    ''' Records every finished edit as an update correction, even when the value is unchanged. The
    ''' cell is coloured blue only when the new text differs from the baseline.
    ''' </summary>
    Private Sub grdDataPreview_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDataPreview.CellEndEdit
        Dim row As Integer
        Dim column As Integer
        row = e.RowIndex
        column = e.ColumnIndex
        Dim column_name As String
        Dim new_value As String
        Dim old_value As String
        Dim row_N As Integer

        With grdDataPreview
            new_value = grdDataPreview.Rows(row).Cells(column).Value.ToString
            row_N = .Rows(row).Cells(_RowColumn).Value
            column_name = .Columns(column).HeaderText

            'get old value from correction collection and if null, get from temporary property
            old_value = _corrections.OldValue(row_N, _table.Column(column_name))
            If old_value Is Nothing Then old_value = _old_value

            _old_value = Nothing

            If new_value <> old_value Then
                .Rows(row).Cells(column).Style.BackColor = Color.LightSteelBlue
                .Rows(row).Cells(column).Style.SelectionBackColor = Color.SteelBlue
            Else
                .Rows(row).Cells(column).Style.BackColor = Color.White
                .Rows(row).Cells(column).Style.SelectionBackColor = Nothing
            End If
            _corrections.AddCorrection(New UpdateRecordCorrection(row_N, _table.Column(column_name), new_value, old_value))
        End With
        ShowCorrectionsControls()

    End Sub

    ''' <summary>
    ''' A right click decides which of Delete and Undelete to offer. A left click on a row clears
    ''' the single-row target.
    ''' </summary>
    Private Sub grdDataPreview_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdDataPreview.CellMouseClick
        If e.RowIndex < 0 Then
            'if row indez is negative then the mouse is over header, not a record row
            Exit Sub
        End If

        Dim row As Integer = grdDataPreview.Rows(e.RowIndex).Cells(_RowColumn).Value
        Dim DeleteCount As Boolean
        Dim UnDeleteCount As Boolean
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' With a selection, both items can appear at once: Delete when any selected row is not
            ' deleted, and Undelete when any is deleted.
            If grdDataPreview.SelectedRows.Count > 0 Then
                'if there is more than one row selected
                'initialize as false
                DeleteCount = False
                UnDeleteCount = False

                For Each r As DataGridViewRow In grdDataPreview.SelectedRows
                    row = r.Cells(_RowColumn).Value
                    If Not DeleteCount Then DeleteCount = IsDeletedRow(_table, row)
                    If Not UnDeleteCount Then UnDeleteCount = Not IsDeletedRow(_table, row)
                Next

                menuGridViewClickDelete.Visible = UnDeleteCount
                menuGridViewClickDelete.Text = "Delete Records"
                menuGridViewClickUnDelete.Visible = DeleteCount
            Else
                'set as a reference that row was deleted
                _row_deleted = row
                DeleteCount = IsDeletedRow(_table, row)
                menuGridViewClickDelete.Visible = Not DeleteCount
                menuGridViewClickDelete.Text = "Delete Record"
                menuGridViewClickUnDelete.Visible = DeleteCount
            End If

            menuGridViewClick.Show(MousePosition)
        Else
            'row was not deleted and will not be deleted
            _row_deleted = -1
        End If

    End Sub


    ''' <summary>
    ''' Only right clicks arm the column delete menu; any other click disarms it by resetting the
    ''' stored index to -1.
    ''' </summary>
    Private Sub grdDataPreview_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdDataPreview.ColumnHeaderMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            _column_to_remove = e.ColumnIndex
            menuColumnHeaderDelete.Text = "Delete Column " & grdDataPreview.Columns(e.ColumnIndex).Name
            menuColumnHeader.Show(MousePosition)
        Else
            _column_to_remove = -1
        End If
    End Sub

    Private Sub menuColumnHeaderDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuColumnHeaderDelete.Click
        If _column_to_remove >= 0 Then
            Dim column As DataGridViewColumn = grdDataPreview.Columns(_column_to_remove)
            If Not column Is Nothing Then
                Dim col As DataColumn = _table.Column(column.Name)
                ' Removes the column from the data source as well as from the grid, so later loads
                ' no longer include it.
                col.Remove()
            End If
            grdDataPreview.Columns.Remove(column)
            ' The hidden record number column may have moved one place to the left.
            _RowColumn = grdDataPreview.Columns("RecordNumber").Index
        End If
    End Sub

    ''' <summary>
    ''' Switches the form to all-records mode and enables the filter links, which need every row
    ''' loaded.
    ''' </summary>
    Private Sub lnkLoadAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLoadAll.LinkClicked
        blnShowAllRecords = True
        lnkLoadAll.Visible = False
        PopulateDataGrid(-1)
        EnableAllFilters()
    End Sub

    Private Sub EnableAllFilters()
        lnkShowAll.Enabled = True
        lnkShowErrors.Enabled = True
        lnkShowValid.Enabled = True
    End Sub

    ''' <summary>
    ''' Queues a delete correction for each selected row not already deleted, or for the single
    ''' right-clicked row. Rows that already have one are skipped, so no duplicate is added. Each
    ''' newly deleted row is greyed and made read-only.
    ''' </summary>
    Private Sub menuGridViewClickDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuGridViewClickDelete.Click
        Dim row As Integer

        If grdDataPreview.SelectedRows.Count > 0 Then
            'if there is more than one row selected
            For Each r As DataGridViewRow In grdDataPreview.SelectedRows
                row = r.Cells(_RowColumn).Value
                If Not IsDeletedRow(_table, row) Then
                    LockRows(_table, row, True)
                    _corrections.AddCorrection(New DeleteRecordCorrection(_table, row))
                End If
            Next
        Else
            If _row_deleted >= 0 Then
                LockRows(_table, _row_deleted, True)
                _corrections.AddCorrection(New DeleteRecordCorrection(_table, _row_deleted))
                _row_deleted = -1
            End If
        End If
        ShowCorrectionsControls()
        Refresh()
    End Sub

    ''' <summary>
    ''' Reverses deletions by removing the matching delete corrections and unlocking the rows. Rows
    ''' that have no delete correction are ignored.
    ''' </summary>
    Private Sub menuGridViewClickUnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuGridViewClickUnDelete.Click

        Dim c As IValueCorrection
        Dim row As Integer

        If grdDataPreview.SelectedRows.Count > 0 Then
            'if there is more than one row selected
            For Each r As DataGridViewRow In grdDataPreview.SelectedRows
                row = r.Cells(_RowColumn).Value
                If IsDeletedRow(_table, row) Then
                    c = _corrections.DeleteCorrection(_table, row)
                    _corrections.Remove(c)
                    LockRows(_table, row, False)
                End If
            Next
            ShowCorrectionsControls()
        ElseIf _row_deleted >= 0 Then
            c = _corrections.DeleteCorrection(_table, _row_deleted)
            If Not c Is Nothing Then
                _corrections.Remove(c)
                LockRows(_table, _row_deleted, False)
                ShowCorrectionsControls()
            End If
            _row_deleted = -1
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' The row argument is a 1-based record number, so the grid index is one less. A value of zero
    ''' or below is ignored.
    ''' </summary>
    Private Sub LockRows(ByVal source As DataSource, ByVal row As Integer, ByVal lock As Boolean)
        If row > 0 Then
            With grdDataPreview.Rows(row - 1)
                .ReadOnly = lock
                If lock Then
                    .DefaultCellStyle.BackColor = Color.LightGray
                Else
                    'when remove lock back to white
                    .DefaultCellStyle.BackColor = Color.White
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Draws a red line through the middle of each row marked deleted, starting right after the row
    ''' header. Rows with no cell at the record number index are skipped.
    ''' </summary>
    Private Sub grdDataPreview_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles grdDataPreview.RowPostPaint
        Dim row As DataGridViewRow = grdDataPreview.Rows(e.RowIndex)
        Dim w, h, x, y As Integer
        If _RowColumn < grdDataPreview.Rows(e.RowIndex).Cells.Count Then
            Dim rowNumber As Integer = grdDataPreview.Rows(e.RowIndex).Cells(_RowColumn).Value
            x = e.RowBounds.Left + grdDataPreview.RowHeadersWidth
            y = e.RowBounds.Top
            w = e.RowBounds.Left + e.RowBounds.Width
            h = e.RowBounds.Height

            If _corrections.IsDeletedRow(_table, rowNumber) Then
                Using redPen As New Pen(Brushes.Red, 1)
                    ' h / 2 is floating division, so the midpoint is rounded when it is converted
                    ' to an Integer point coordinate.
                    e.Graphics.DrawLine(redPen, New Point(x, y + h / 2), New Point(w, y + h / 2))
                End Using

                Using drawBrush As New SolidBrush(grdDataPreview.RowHeadersDefaultCellStyle.ForeColor)
                End Using
            End If
        End If
    End Sub


    ''' <summary>
    ''' A zero count is shown in grey so that it reads as no pending changes.
    ''' </summary>
    Private Sub ShowRecordsChangedMessage(ByVal records As Integer)
        lblMessage.Visible = True
        lblMessage.Text = "Number of rows with changes: " & records.ToString(CultureInfo.CurrentUICulture)
        If records = 0 Then
            lblMessage.ForeColor = Color.DarkGray
        Else
            lblMessage.ForeColor = Color.Black
        End If
    End Sub

    Private Sub ShowRecordsChangedMessage(ByVal message As String)
        lblMessage.Visible = True
        lblMessage.Text = message
        lblMessage.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' The message shows the effective count, while the apply button is enabled whenever any
    ''' correction exists, even if the effective count is zero.
    ''' </summary>
    Private Sub ShowCorrectionsControls()
        ShowRecordsChangedMessage(_corrections.EffectiveCount)
        btnApplyCorrections.Enabled = _corrections.Count > 0
    End Sub

    Private Sub btnApplyCorrections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyCorrections.Click

        Try
            'reload data before apply so we ensure all records are updated
            LoadData(-1)
            ' On failure, of the reload or of the apply, the corrections are kept and the button
            ' stays enabled, so the user can try again.
            _corrections.Apply()
        Catch ex As Exception
            ShowError("Failed to apply changes due to the following error: " & ex.Message)
            Exit Sub
        End Try

        ' Reached only after a successful apply; the button stays disabled until a new correction
        ' re-enables it.
        btnApplyCorrections.Enabled = False

        ' The count is read before the collection is cleared, so the message reports the
        ' corrections just applied.
        If _corrections.Count > 0 Then
            If _corrections.Count = 1 Then
                ShowRecordsChangedMessage("Changes were applied to " & _corrections.Count & " record.")
            Else
                ShowRecordsChangedMessage("Changes were applied to " & _corrections.Count & " records.")
            End If
        End If

        'clear corrections after apply
        _corrections.Clear()
        ' Stored errors describe the data before the changes, so they are dropped rather than left
        ' pointing at edited or removed rows.
        _table.Errors.Clear()

        ShowError("All errors from previous validation were cleared. Please run validation again if you want errors to be highlighed in this view.")

        'reload grid with all records
        PopulateDataGrid(NumberOfRecordsToShow)
        ' The rebuilt grid holds the current rows, so every filter link is made available again.
        EnableAllFilters()
    End Sub

    Private Sub grdDataPreview_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdDataPreview.CellContentClick

    End Sub

    Private Sub grdDataPreview_CellErrorTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellErrorTextNeededEventArgs) Handles grdDataPreview.CellErrorTextNeeded

    End Sub

    ''' <summary>
    ''' Each filter handler disables its own link, which marks the active filter, and enables the
    ''' other two.
    ''' </summary>
    Private Sub lnkShowValid_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkShowValid.LinkClicked
        lnkShowAll.Enabled = True
        lnkShowErrors.Enabled = True
        lnkShowValid.Enabled = False
        RestrictGridView(GridViewType.Valid)
    End Sub

    Private Sub LnkErrorsFilter_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkShowErrors.LinkClicked
        lnkShowAll.Enabled = True
        lnkShowErrors.Enabled = False
        lnkShowValid.Enabled = True
        RestrictGridView(GridViewType.Errors)
    End Sub

    Private Sub lnkShowAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkShowAll.LinkClicked
        lnkShowAll.Enabled = False
        lnkShowErrors.Enabled = True
        lnkShowValid.Enabled = True
        RestrictGridView(GridViewType.All)
    End Sub

    ''' <summary>
    ''' Hides or shows grid rows according to the filter without reloading data. A row is an error
    ''' row when any stored DataError has its record number, and every error is scanned for every
    ''' row.
    ''' </summary>
    Private Sub RestrictGridView(ByVal type As GridViewType)
        If type = GridViewType.All Then
            For Each r As DataGridViewRow In grdDataPreview.Rows
                r.Visible = True
            Next
        Else
            Dim isError As Boolean, visible As Boolean, lastShown As Integer = -1
            Dim manager As CurrencyManager = CType(BindingContext(grdDataPreview.DataSource), CurrencyManager)
            Dim row As Integer = -1
            ' A DataGridView will not hide the row holding the current cell, so the current cell
            ' is cleared first.
            grdDataPreview.CurrentCell = Nothing

            With barViewChanging
                ' The progress bar appears only for grids over 1000 rows, where the nested scan
                ' takes noticeable time.
                .Visible = (grdDataPreview.Rows.Count > 1000)
                .Minimum = 0
                .Maximum = grdDataPreview.Rows.Count
            End With

            For Each r As DataGridViewRow In grdDataPreview.Rows
                isError = False
                row = r.Cells(_RowColumn).Value
                For Each err As DataError In _table.Errors
                    If err.Row = row Then
                        isError = True
                    End If
                Next
                If isError Then
                    visible = (type = GridViewType.Errors)
                Else
                    visible = (type = GridViewType.Valid)
                End If
                ' Mono does not hide the row at the currency manager's position, so the position goes
                ' back to the last row shown, or on to the next row; a last row left there stays shown.
                If Not visible AndAlso manager.Position = r.Index Then manager.Position = If(lastShown >= 0, lastShown, r.Index + 1)
                If visible OrElse manager.Position <> r.Index Then r.Visible = visible
                If visible Then lastShown = r.Index
                barViewChanging.Value = r.Index
            Next
            barViewChanging.Visible = False
            barViewChanging.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Clears the accumulated messages, so the next ShowError starts a fresh list.
    ''' </summary>
    Private Sub btnCloseMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseMessage.Click
        HideError()
    End Sub

    Private Sub grdDataPreview_ColumnHeadersDefaultCellStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDataPreview.ColumnHeadersDefaultCellStyleChanged

    End Sub

    Private Sub menuColumnHeader_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles menuColumnHeader.Opening

    End Sub
End Class
