' Lets the user set how records from a flat-file data source are written to a database table
' through an OLE DB connection, either creating a new database record saver or editing a given
' one. On Load the form fills the connection list, the File Field choices from the source's
' columns and the sorted OleDbType names, and then copies any given saver into the controls.
' Picking a connection reads that database's table list, and picking a table fills the Database
' Field choices with its column names. OK closes the dialog only after AllValuesProvided passes.
' The caller then reads RecordSaver, which builds the saver from the controls and grid rows.
' Delete removes the given saver from the schema and closes with Abort.
Imports System.Data.OleDb
Imports FlatFileLibrary

Public Class DbRecordSaverForm

    ''' <summary>
    ''' Source whose columns fill the File Field choices; RecordSaver looks each mapping's source
    ''' column up in it by name.
    ''' </summary>
    Private _file As DataSources.DataSource
    ''' <summary>
    ''' Schema of the source: it supplies the connections, the record saver list used for the alias
    ''' check, and the list that Delete removes from.
    ''' </summary>
    Private _schema As FlatFileSchema

    ''' <summary>
    ''' Nothing while creating a new saver; set by the second constructor or the property setter for
    ''' editing.
    ''' </summary>
    Private _record_saver As DataSources.RecordSaver

    ''' <summary>
    ''' Column indexes of grdMappings. Several handlers use the literal 2 for the DbField column
    ''' instead, so moving grid columns means changing both.
    ''' </summary>
    Private Enum grdFields
        Selected = 0
        SourceField = 1
        DbField = 2
        DbFieldType = 3
        DbFieldSize = 4
    End Enum

    Public Sub New(ByVal file As DataSources.DataSource)
        MyBase.New()

        InitializeComponent()

        _file = file
        ' DirectCast throws InvalidCastException unless the source is a DataSources.Table, so only
        ' table sources can open this form.
        _schema = DirectCast(file, DataSources.Table).Schema

    End Sub

    Public Sub New(ByVal file As DataSources.DataSource, ByVal RecordSaver As DataSources.RecordSaver)
        Me.New(file)

        ' A saver given here puts the dialog in edit mode: Delete is shown, the alias uniqueness
        ' check runs only when the alias changes, and the RecordSaver getter updates this object in place.
        _record_saver = RecordSaver

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub frmRecordSaver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.errProvider.SetIconAlignment(Me.cmbConnection, ErrorIconAlignment.MiddleLeft)

        If _record_saver IsNot Nothing Then
            Me.btnDelete.Visible = True
        End If

        ' Connections are listed before PopulateControls, which selects the saver's connection by
        ' matching an item in this list.
        Me.PopulateConnections()

        For Each col As DataSources.DataColumn In _file.AllColumns
            Me.colFileField.Items.Add(col.Name)
        Next

        ' Sorted only for display. The grid stores the type as its enum name, and the RecordSaver
        ' getter turns it back with Enum.Parse.
        Dim types() As String = [Enum].GetNames(GetType(OleDbType))
        Array.Sort(types)
        For Each typeName As String In types
            Me.colFieldType.Items.Add(typeName)
        Next

        ' Runs last because the combo columns and cmbConnection need their item lists before the
        ' saver's values are assigned to them.
        Me.PopulateControls()

    End Sub

    Public Sub PopulateConnections()

        Me.cmbConnection.Items.Clear()
        For Each conn As Connection In Me._schema.Connections
            Me.cmbConnection.Items.Add(conn)
        Next

        ' With exactly one connection it is preselected, which fires
        ' cmbConnection_SelectedIndexChanged and loads the table list. With zero, or with two or
        ' more, the user must pick one.
        If Me.cmbConnection.Items.Count = 1 Then
            Me.cmbConnection.SelectedIndex = 0
        End If

    End Sub

    Friend Property RecordSaver() As DataSources.RecordSaver
        Get

            Dim recSaver As DataSources.DatabaseRecordSaver
            ' A new saver gets the connection as the combo's text, while the edit branch below
            ' assigns the selected Connection object itself.
            If _record_saver Is Nothing Then
                recSaver = DirectCast(New DataSources.DatabaseRecordSaver(Me.txtAlias.Text, Me.cmbConnection.Text, Me.cmbTableName.Text, Me._schema), DataSources.DatabaseRecordSaver)
            Else
                _record_saver.AliasName = Me.txtAlias.Text

                If _record_saver.RecordSaverType = DataSources.RecordSaverType.Database Then
                    recSaver = DirectCast(_record_saver, DataSources.DatabaseRecordSaver)

                    recSaver.TableName = Me.cmbTableName.Text
                    recSaver.Connection = DirectCast(Me.cmbConnection.SelectedItem, Connection)

                Else
                    ' Only database savers can be edited here; PopulateControls rejects other
                    ' types the same way on Load.
                    Throw New NotImplementedException("")
                End If
            End If

            ' Built fresh from the grid on every read, so rows the user removed disappear from the
            ' saver when Mapping is replaced below.
            Dim mapping As FieldMappingCollection = New FieldMappingCollection(Me._schema, recSaver)
            For Each row As DataGridViewRow In Me.grdMappings.Rows

                If Not row.IsNewRow Then

                    ' The source, field and type cells are read without null checks, so this
                    ' getter depends on AllValuesProvided having passed first.
                    Dim srcCol As DataSources.DataColumn = Me._file.Column(row.Cells(grdFields.SourceField).Value.ToString)
                    Dim dbField As String = row.Cells(grdFields.DbField).Value.ToString
                    Dim dbFieldType As OleDbType = CType([Enum].Parse(GetType(OleDbType), row.Cells(grdFields.DbFieldType).Value.ToString), OleDbType)
                    ' -1 means no size given. For example, a size cell of "50" uses the
                    ' four-argument FieldMapping with 50, and an empty cell uses the
                    ' three-argument one.
                    Dim dbFieldSize As Integer = -1

                    If row.Cells(grdFields.DbFieldSize).Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(row.Cells(grdFields.DbFieldSize).Value.ToString) Then

                        If Integer.TryParse(row.Cells(grdFields.DbFieldSize).Value.ToString, dbFieldSize) Then
                            mapping.Add(New FieldMapping(srcCol, dbField, dbFieldType, dbFieldSize))
                        Else
                            Me.errProvider.SetError(Me.grdMappings, "Size should be a number.")
                        End If

                    Else
                        mapping.Add(New FieldMapping(srcCol, dbField, dbFieldType))
                    End If

                End If

            Next

            ' Replaces the whole mapping on the saver. In edit mode this changes the object the
            ' caller passed in.
            recSaver.Mapping = mapping

            Return recSaver

        End Get
        Set(ByVal value As DataSources.RecordSaver)
            _record_saver = value
        End Set
    End Property

    Private Sub PopulateControls()

        If _record_saver IsNot Nothing Then

            If _record_saver.RecordSaverType = DataSources.RecordSaverType.Database Then
                Me.txtAlias.Text = _record_saver.AliasName
                Dim dbRecSaver As DataSources.DatabaseRecordSaver = DirectCast(_record_saver, DataSources.DatabaseRecordSaver)

                ' When the connection is in the list, a change of selection fires
                ' cmbConnection_SelectedIndexChanged, which fills cmbTableName from the database.
                ' The IndexOf check below then sees that table list.
                Me.cmbConnection.SelectedItem = dbRecSaver.Connection
                If Me.cmbTableName.Items.IndexOf(dbRecSaver.TableName) >= 0 Then
                    Me.cmbTableName.DropDownStyle = ComboBoxStyle.DropDownList
                Else
                    ' If the stored table isn't listed, for example because the database couldn't
                    ' be reached, the editable style still lets Text hold the stored name.
                    ' DropDownList would only accept listed items.
                    Me.cmbTableName.DropDownStyle = ComboBoxStyle.DropDown
                End If
                Me.cmbTableName.Text = dbRecSaver.TableName

                For Each fieldMap As FieldMapping In dbRecSaver.Mapping

                    Dim row As Integer = Me.grdMappings.Rows.Add
                    Dim grdRow As DataGridViewRow = Me.grdMappings.Rows(row)

                    grdRow.Cells(DbRecordSaverForm.grdFields.SourceField).Value = fieldMap.SourceColumnName
                    grdRow.Cells(DbRecordSaverForm.grdFields.DbField).Value = fieldMap.DbColumnName
                    ' The type is stored by its enum name so it matches the sorted name items
                    ' added to colFieldType on Load.
                    grdRow.Cells(DbRecordSaverForm.grdFields.DbFieldType).Value = [Enum].GetName(GetType(OleDbType), fieldMap.FieldType)
                    grdRow.Cells(DbRecordSaverForm.grdFields.DbFieldSize).Value = fieldMap.FieldSize

                Next
            Else
                Throw New NotImplementedException("RecordSaver type must be DatabaseRecordSaver.")
            End If

        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' On failure the dialog stays open, and the failing control shows its error icon.
        If Me.AllValuesProvided Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Function AllValuesProvided() As Boolean

        ' The checks run in this order and stop at the first failure, setting the error on that
        ' control. A duplicate alias is rejected for a new saver, or when an existing saver's alias changes other than in case.
        If FormValidations.TextInField(Me.txtAlias) Then

            If Me._record_saver Is Nothing OrElse UCase(Me.txtAlias.Text) <> UCase(Me._record_saver.AliasName) Then
                If Me._schema.RecordSavers.Exists(Me.txtAlias.Text) Then
                    Me.errProvider.SetError(Me.txtAlias, "Record saver with this name already exists in the schema")
                    Return False
                End If
            End If

            ' A connection must be picked from the list; SelectedIndex is -1 when nothing is
            ' selected.
            If Me.cmbConnection.SelectedIndex >= 0 Then

                If FormValidations.TextInField(Me.cmbTableName) Then

                    ' Each non-new row must have the cells that the RecordSaver getter reads
                    ' without null checks. An empty grid reaches Return True here, and only the OK
                    ' button state set by the row handlers guards that case.
                    For Each row As DataGridViewRow In Me.grdMappings.Rows
                        If row.IsNewRow Then
                            'skip this row, since it is used to add new records by the user.
                        Else
                            If row.Cells(grdFields.SourceField).Value Is Nothing Then
                                Me.errProvider.SetError(Me.grdMappings, "Please provide File Field in all mapping pairs.")
                                Return False
                            End If

                            If row.Cells(grdFields.DbField).Value Is Nothing Then
                                Me.errProvider.SetError(Me.grdMappings, "Please provide Database Field in all mapping pairs.")
                                Return False
                            End If

                            If row.Cells(grdFields.DbFieldType).Value Is Nothing Then
                                Me.errProvider.SetError(Me.grdMappings, "Please select field Type in all mapping pairs.")
                                Return False
                            End If

                            Dim tryInt As Integer
                            ' An empty size is allowed and means no size. Text such as "abc" fails
                            ' TryParse and is rejected.
                            If row.Cells(grdFields.DbFieldSize).Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(row.Cells(grdFields.DbFieldSize).Value.ToString) Then
                                If Not Integer.TryParse(row.Cells(grdFields.DbFieldSize).Value.ToString, tryInt) Then
                                    Me.errProvider.SetError(Me.grdMappings, "Size should be a number.")
                                    Return False
                                End If

                            End If

                        End If


                    Next

                    Return True
                Else
                    Me.errProvider.SetError(Me.cmbTableName, "Please provide table name.")
                End If
            Else
                Me.errProvider.SetError(Me.cmbConnection, "Select connection for this mapping.")
            End If
        Else
            Me.errProvider.SetError(Me.txtAlias, "Please provide alias name for this mapping.")
        End If

        Return False
    End Function

    Private Sub cmbConnection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbConnection.SelectedIndexChanged
        If Me.cmbConnection.SelectedItem IsNot Nothing Then

            ' The Connection object's own OleDbConnection is opened and then closed again in
            ' Finally, so it is left closed after the list is read.
            Dim conn As OleDbConnection = DirectCast(Me.cmbConnection.SelectedItem, Connection).InnerConnection
            ' Cleared before opening, so a connection that fails leaves an empty table list rather
            ' than the previous database's tables.
            Me.cmbTableName.Items.Clear()
            Try

                conn.Open()
                ' Four Nothing restrictions mean no filter on catalog, schema, table name or type.
                ' The loop below keeps only rows whose TABLE_TYPE is "TABLE", so views and system
                ' tables are left out.
                Dim tableSchema As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})
                For rowIdx As Integer = 0 To tableSchema.Rows.Count - 1
                    If tableSchema.Rows(rowIdx)("TABLE_TYPE").ToString = "TABLE" Then
                        Me.cmbTableName.Items.Add(tableSchema.Rows(rowIdx)("TABLE_NAME").ToString)
                    End If
                Next

                Me.cmbTableName.DropDownStyle = ComboBoxStyle.DropDownList

            Catch oleEx As OleDbException
                ' Only an OLE DB failure makes the table combo editable so a name can be typed.
                ' Other errors just set the message and keep the current style.
                Me.cmbTableName.DropDownStyle = ComboBoxStyle.DropDown
                Me.errProvider.SetError(Me.cmbConnection, "OleDB Error: " & oleEx.Message)

            Catch ex As Exception
                Me.errProvider.SetError(Me.cmbConnection, "Error: " & ex.Message)

            Finally
                conn.Close()
            End Try

        End If
    End Sub

    Private Sub grdMappings_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles grdMappings.CellPainting

        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub

    End Sub

    Private Sub grdMappings_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMappings.CellValueChanged

        ' If the changed value was in Database Field column and it is not in the List - add it.
        'NOTE: If cell value is changed from outside of this procedure, CellValidating event will not be fired.
        If Not e.RowIndex < 0 Then

            If e.ColumnIndex = 2 Then
                Dim currentCell As DataGridViewComboBoxCell = DirectCast(Me.grdMappings.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewComboBoxCell)
                Dim combo As DataGridViewComboBoxColumn = DirectCast(Me.grdMappings.Columns(2), DataGridViewComboBoxColumn)
                ' Compares the column index with the combo column's DisplayIndex, so the value is
                ' added only while that column is shown in its own position.
                If e.ColumnIndex = combo.DisplayIndex AndAlso Not combo.Items.Contains(currentCell.Value) Then
                    Dim ind As Integer = combo.Items.Add(currentCell.Value)
                End If
            End If

        End If


    End Sub

    Private Sub btnDeleteSelectedItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteSelectedItems.Click

        'Here we will collect the list of rows to be deleted, because grid does not support remove operation during the for each loop.
        Dim rowsToRemove As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In Me.grdMappings.Rows
            Dim cell As DataGridViewCheckBoxCell = DirectCast(row.Cells(0), DataGridViewCheckBoxCell)
            ' A check box never touched has Nothing as its value and is skipped. Only the string
            ' "True" marks a row for removal.
            If cell.Value IsNot Nothing AndAlso cell.Value.ToString = Boolean.TrueString Then
                rowsToRemove.Add(row)
            End If
        Next

        For Each row As DataGridViewRow In rowsToRemove
            Me.grdMappings.Rows.Remove(row)
        Next

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Me._record_saver IsNot Nothing Then
            ' The removal happens on the schema's collection right away, before the caller sees
            ' the Abort result.
            Me._schema.RecordSavers.Remove(Me._record_saver)
        End If

        ' A modal dialog closed with None answers Cancel, so the deletion is told by Abort.
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()

    End Sub

    Private Sub cmbTableName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTableName.SelectedIndexChanged

        If Me.cmbConnection.SelectedItem IsNot Nothing AndAlso Me.cmbTableName.SelectedItem IsNot Nothing Then

            Dim tablename As String = Me.cmbTableName.Text

            Dim conn As OleDbConnection = DirectCast(Me.cmbConnection.SelectedItem, Connection).InnerConnection

            Try

                conn.Open()
                ' The table name is the third restriction, which is TABLE_NAME for the Columns
                ' schema, so only that table's columns come back.
                Dim tableSchema As DataTable = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tablename, Nothing})

                ' Cleared only after Open succeeds. If the connection fails, the earlier column
                ' list stays and the error is ignored.
                Me.colDatabaseField.Items.Clear()

                For rowIdx As Integer = 0 To tableSchema.Rows.Count - 1
                    Me.colDatabaseField.Items.Add(tableSchema.Rows(rowIdx)("COLUMN_NAME").ToString)
                Next

            Catch ex As Exception
                'Do nothing.

            Finally
                conn.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Action for constraint error in grd.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdMappings_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdMappings.DataError

        'Note: E.Exception should be checked to be ConstrainException, otherwise IS operator will generate error when testing structures.
        If TypeOf e.Exception Is ConstraintException Then

            Dim dGV As DataGridView = DirectCast(sender, DataGridView)

            ' For a ConstraintException the cell shows its own rejected value as error text, and
            ' the exception is not rethrown. Other data errors keep the grid's default handling.
            dGV.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = dGV.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString

            e.ThrowException = False

        End If

    End Sub

    Private Sub btnConnections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnections.Click

        ' Remembered because PopulateConnections clears the combo. It is restored only if the same
        ' Connection object is still in the schema's list after the edit dialog closes.
        Dim selectedConnection As Connection = Nothing
        If Me.cmbConnection.SelectedItem IsNot Nothing Then
            selectedConnection = DirectCast(Me.cmbConnection.SelectedItem, Connection)
        End If

        Using ConnectionEditDlg As New ConnectionsForm(Me._schema.Connections)
            ConnectionEditDlg.ShowDialog(Me)
        End Using

        Me.PopulateConnections()

        'Restore selected item if not cancelled.
        If selectedConnection IsNot Nothing AndAlso Me.cmbConnection.Items.Contains(selectedConnection) Then
            Me.cmbConnection.SelectedItem = selectedConnection
        End If

    End Sub

    Private Sub grdMappings_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMappings.CellContentClick

    End Sub

    ''' <summary>
    ''' Mono raises no RowsAdded for a row the user adds. It raises UserAddedRow as the user steps
    ''' into the new row, and again once the typed row is committed and counted.
    ''' </summary>
    Private Sub grdMappings_RowsAdded(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMappings.RowsAdded, grdMappings.UserAddedRow
        ' As soon as one real mapping row exists, OK is enabled and every error icon on the form
        ' is cleared.
        If Me.grdMappingsHasRows Then
            Me.btnOK.Enabled = True
            Me.errProvider.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Test if there are any rows in Field Matching grid.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function grdMappingsHasRows() As Boolean
        ' The grid's trailing new-row placeholder doesn't count. For example, Count 1 whose only
        ' row IsNewRow gives False, and Count 2 gives True.
        If Me.grdMappings.Rows.Count = 0 OrElse (Me.grdMappings.Rows.Count = 1 And Me.grdMappings.Rows(0).IsNewRow) Then Return False
        Return True
    End Function

    Private Sub grdMappings_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdMappings.RowsRemoved

        ' Removing the last real mapping row disables OK and shows why on the grid.
        If Not Me.grdMappingsHasRows Then
            Me.btnOK.Enabled = False
            Me.errProvider.SetError(Me.grdMappings, "At least one pair of fields must be mapped.")
        End If

    End Sub

    Private Sub grdMappings_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdMappings.EditingControlShowing

        Dim colCombo As DataGridViewComboBoxColumn = DirectCast(Me.grdMappings.Columns(2), DataGridViewComboBoxColumn)

        ' Makes the Database Field editor typable, so a column name missing from the list can be
        ' entered. CellValidating then adds that name to the items.
        If Me.grdMappings.CurrentCellAddress.X = colCombo.DisplayIndex Then
            Dim combo As ComboBox = DirectCast(e.Control, ComboBox)
            If (combo IsNot Nothing) Then
                combo.DropDownStyle = ComboBoxStyle.DropDown
            End If
        End If
    End Sub

    Private Sub grdMappings_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdMappings.CellValidating

        ' Runs before the typed value is committed. Adding the text to the column's items first
        ' lets the combo cell accept it instead of raising DataError.
        If Me.grdMappings.CurrentCell.ColumnIndex = 2 Then

            Dim currentCell As DataGridViewComboBoxCell = DirectCast(Me.grdMappings.CurrentCell, DataGridViewComboBoxCell)
            Dim combo As DataGridViewComboBoxColumn = DirectCast(Me.grdMappings.Columns(2), DataGridViewComboBoxColumn)

            If e.ColumnIndex = combo.DisplayIndex AndAlso Not combo.Items.Contains(e.FormattedValue) Then
                Dim ind As Integer = combo.Items.Add(e.FormattedValue)
                currentCell.Value = e.FormattedValue
            End If

        End If

    End Sub

End Class
