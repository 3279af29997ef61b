Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class FormLinks
  ''' <summary>
  ''' Called to enable events on grid data population
  ''' </summary>
  Private doGridEvents As Boolean = True
  ''' <summary>
  ''' Schema set
  ''' </summary>
  Private _schema As FlatFileSchema
  ''' <summary>
  ''' List of links
  ''' </summary>
  Private _links As List(Of DataLink)

  ''' <summary>
  ''' Constructor
  ''' </summary>
  ''' <param name="schema">Schema set to display the links for</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal schema As FlatFileSchema)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    If schema Is Nothing Then
      Throw New ArgumentException("Schema reference should be provided to the Links Form", "files")
    End If
    ' duplicate the set of the links into the list (to exclude changes
    ' to the original links unless OK button is clicked)
    _schema = schema
    ' The links are copied so grid edits leave the schema untouched until OK is clicked.
    _links = New List(Of DataLink)
    If _schema.Links IsNot Nothing Then
      For Each oneLink As DataLink In _schema.Links
        _links.Add(oneLink.Copy)
      Next
    End If

  End Sub

  ''' <summary>
  ''' Populates the gridLinks with the links information
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub PopulateLinksGrid()

    If _links Is Nothing Then Return
    grdLinks.Rows.Clear()

    For Each Link As DataLink In _links
      LinksGridAdd(Link)
    Next
    grdLinks.Refresh()

  End Sub

  ''' <summary>
  ''' Adds a single link into link grid
  ''' </summary>
  ''' <param name="Link"></param>
  ''' <remarks></remarks>
  Private Sub LinksGridAdd(ByVal Link As DataLink)

    ' Cell values are assigned only after their drop-down items are loaded, because a combo cell
    ' whose value is not in its Items raises DataError. File before ForeignKey and Lookup before
    ' PrimaryKey, since each key list depends on the file chosen in the cell to its left.
    Dim RowIndex As Integer = grdLinks.Rows.Add
    Dim tRow As DataGridViewRow = grdLinks.Rows(RowIndex)
    With tRow
      SetFileDropDowns("File") ' clear name tags and load drop downs
      .Cells(0).Value = Link.FileName
      setColumnDropDowns(GridColumns.ForeignKey, RowIndex, Link.FileName)
      .Cells(1).Value = Link.ForeignKey.Name
      SetFileDropDowns("Lookup")
      .Cells(2).Value = Link.LookupName
      setColumnDropDowns(GridColumns.PrimaryKey, RowIndex, Link.LookupName)
      .Cells(3).Value = Link.PrimaryKey.Name
      .Cells(4).Value = Link.Enforce
      .Cells(5).Value = Link.CaseSensitive
    End With

  End Sub

  ''' <summary>
  ''' Populates linked fields into the grid
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub frmLinks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    On Error GoTo ErrHand
    If _schema Is Nothing Then
      Me.Close()
      Exit Sub
    End If
    btnUpdate.Enabled = False
    On Error GoTo ErrHand
    ' Grid events are off while rows are filled, because LinksGridAdd already loads each row's key
    ' drop-downs.
    doGridEvents = False
    PopulateLinksGrid()
    SetFileCombo(cmbFile)
    SetFileCombo(cmbLookUp)
    ComboChanged()
    doGridEvents = True
    ArrangeControls()
    Exit Sub
' Any load error is dropped silently and the form shows whatever was filled so far.
ErrHand:
  End Sub

  ''' <summary>
  ''' Sets names into the file column drop downs
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SetFileDropDowns(ByVal ColumnName As String)

    On Error GoTo ErrHand
    SetFileDropDowns(Me.grdLinks.Columns(ColumnName).Index)
    Exit Sub
ErrHand:
    MsgBox(Err.Description)

  End Sub

  Private Sub SetFileDropDowns(ByVal columnIndex As Integer)

    Dim Cmb As DataGridViewComboBoxColumn
    Dim source As DataSource
    On Error GoTo ErrHand
    Cmb = Me.grdLinks.Columns(columnIndex)
    Cmb.Items.Clear()
    For Each source In _schema.DataSources
      ' Only sources with at least one source column are offered.
      If source.SourceColumns.Count > 0 Then
        Cmb.Items.Add(source)
      End If
    Next
    Exit Sub
ErrHand:
    MsgBox(Err.Description)

  End Sub

  ''' <summary>
  ''' Populates the column drop downs
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub setColumnDropDowns(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal fileAlias As String)

    Dim Cmb As DataGridViewComboBoxCell
    Dim column As DataColumn
    On Error GoTo ErrHand
    Cmb = Me.grdLinks.Rows(rowIndex).Cells(columnIndex)
    Cmb.Items.Clear()
    ' With no schema or an empty one the cell keeps an empty list.
    If _schema Is Nothing OrElse _schema.Count = 0 Then Exit Sub
    For Each column In _schema.DataSource(fileAlias).AllColumns
      Cmb.Items.Add(column.Name)
    Next
    Me.grdLinks.Refresh()
    Exit Sub
ErrHand:

  End Sub

  ''' <summary>
  ''' sets source columns into column combo box based on provided Datasource
  ''' </summary>
  ''' <param name="Cmb">Combobox to work with</param>
  ''' <param name="source">datasource</param>
  ''' <remarks></remarks>
  Private Sub SetColumnCombo(ByVal Cmb As ComboBox, ByVal source As DataSource)

    Dim Column As DataColumn
    Dim Index As Integer
    On Error GoTo ErrHand
    Cmb.Items.Clear()
    For Each Column In _schema.DataSource(source.AliasName).AllColumns
      Index = Cmb.Items.Add(Column)
    Next
    Me.grdLinks.Refresh()
    Exit Sub
ErrHand:

  End Sub

  ''' <summary>
  ''' sets file name values into the combo box
  ''' </summary>
  ''' <param name="Cmb"></param>
  ''' <remarks></remarks>
  Private Sub SetFileCombo(ByVal Cmb As ComboBox)

    Dim source As DataSource
    On Error GoTo ErrHand
    Cmb.Items.Clear()
    For Each source In _schema.DataSources
      ' The same filter as the grid's file column, so both lists offer the same sources.
      If source.SourceColumns.Count > 0 Then
        Cmb.Items.Add(source)
      End If
    Next
    Exit Sub
ErrHand:
    MsgBox(Err.Description)

  End Sub

  Private Sub grdLinks_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLinks.CellValueChanged
    On Error GoTo ErrHand
    If Not Me.doGridEvents Then Exit Sub
    ' The header row reports index -1.
    If e.RowIndex = -1 Then Exit Sub
    If e.ColumnIndex = GridColumns.File Or e.ColumnIndex = GridColumns.Lookup Then
      ' ColumnIndex + 1 relies on ForeignKey sitting right after File and PrimaryKey right after
      ' Lookup, as in the designer column order and GridColumns.
      setColumnDropDowns(e.ColumnIndex + 1, e.RowIndex, CStr(grdLinks.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
    End If
    grdLinks.Refresh()
    Exit Sub

ErrHand:

  End Sub

  Private Sub grdLinks_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdLinks.DataError
    ' empty event to allow adding a line by data error

  End Sub

  ''' <summary>
  ''' Loads the foreign key sources and the lookup sources
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub cmbFile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFile.SelectedIndexChanged
    ' This also fires when btnAdd clears the selection; the column list is then left unchanged.
    If cmbFile.SelectedItem Is Nothing Then Exit Sub
    SetColumnCombo(cmbFK, DirectCast(cmbFile.SelectedItem, DataSource))
    ComboChanged()

  End Sub

  Private Sub ColumnCombo_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbPK.DrawItem, cmbFK.DrawItem
    ' Draw the background of the item. 
    ' this is needed to draw the text to the light grey when not enabled
    If e.Index < 0 Then Exit Sub
    ' Items are always DataColumn objects, because SetColumnCombo adds the columns themselves, not
    ' their names.
    Dim column As DataColumn = DirectCast(CType(sender, ComboBox).Items(e.Index), DataColumn)
    e.DrawBackground()

    Dim drawBrush As Brush = Brushes.Black
    
    ' Determine the start of the text
    Dim textLeft As Integer = e.Bounds.Location.X
    Dim textTop As Integer = e.Bounds.Location.Y

    ' Key columns get image 9 in a square as tall as the item, and the text is shifted right by
    ' that height.
    If column.ColumnType = DataColumnType.External Then
      Dim DrawRect As New Rectangle(e.Bounds.Location, New Size(e.Bounds.Height, e.Bounds.Height))
      drawBrush = Brushes.DarkSlateBlue
      imgListRules.Draw(e.Graphics, DrawRect.X, DrawRect.Y, DrawRect.Width, DrawRect.Height, 9)
      textLeft = textLeft + e.Bounds.Height
    End If
    ' Draw the text
    e.Graphics.DrawString(column.ToString, _
        e.Font, drawBrush, _
        New Rectangle(New Point(textLeft, textTop), e.Bounds.Size), _
        StringFormat.GenericDefault)

    ' Draw the focus rectangle.
    e.DrawFocusRectangle()

  End Sub

  Private Sub cmbFK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFK.SelectedIndexChanged
    ComboChanged()

  End Sub

  ''' <summary>
  ''' Loads the foreign key sources and the lookup sources
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub cmbLookUp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLookUp.SelectedIndexChanged
    If cmbLookUp.SelectedItem Is Nothing Then Exit Sub
    SetColumnCombo(cmbPK, DirectCast(cmbLookUp.SelectedItem, DataSource))
    ComboChanged()

  End Sub

  Private Sub cmbPK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPK.SelectedIndexChanged
    ComboChanged()

  End Sub

  ''' <summary>
  ''' Adds a new link into link list and grid
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
    On Error GoTo ErrHand
    If Not AllDataProvided() Then Exit Sub
    ' DataSource() and Column() are looked up by the ToString of the selected items, so that text
    ' must be the alias or column name.
    Dim mLink As New DataLink(_schema.DataSource(cmbFile.SelectedItem.ToString()).Column(cmbFK.SelectedItem.ToString()), _
                              _schema.DataSource(cmbLookUp.SelectedItem.ToString()).Column(cmbPK.SelectedItem.ToString()), _
                              _schema, _
                              chkEnforce.Checked, _
                              ckbCaseSensitive.Checked)
    If _links Is Nothing Then
      _links = New List(Of DataLink)
    End If
    If _schema.Links Is Nothing Then
      MsgBox("Links list is null in the file set")
    End If
    _links.Add(mLink)
    LinksGridAdd(mLink)
    btnAdd.Enabled = False
    ' Clearing the selections leaves the entry row empty. Add stays disabled until all four are
    ' chosen again.
    cmbFile.SelectedItem = Nothing
    cmbLookUp.SelectedItem = Nothing
    cmbPK.SelectedItem = Nothing
    cmbFK.SelectedItem = Nothing
    Changed()
    Exit Sub
ErrHand:
    MsgBox(Err.Description)

  End Sub

  ''' <summary>
  ''' Checks that all the link data is provided
  ''' </summary>
  ''' <remarks></remarks>
  Private Function AllDataProvided() As Boolean

    ' empty combobox
    If Not RequiredComboBoxCheck(Me.cmbFile) Then Return False
    If Not RequiredComboBoxCheck(Me.cmbFK) Then Return False
    If Not RequiredComboBoxCheck(Me.cmbLookUp) Then Return False
    If Not RequiredComboBoxCheck(Me.cmbPK) Then Return False
    ' The comparison ignores case, so a lookup file whose name differs from the data file only in
    ' case is still refused.
    If cmbFile.Text.ToUpper = cmbLookUp.Text.ToUpper Then
      errProvider.SetError(cmbLookUp, "Lookup file should be different from the data file.")
      Return False
    End If
    errProvider.Clear()
    Return True

  End Function

  ''' <summary>
  ''' Deletes the line and disables the delete button
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

    ' If we have selected rowcount of one then remove the row from the file and the control
    If grdLinks.SelectedRows.Count <> 1 Then Return
    Dim RowIndex As Integer = grdLinks.SelectedRows(0).Index
    ' Grid rows and _links are parallel lists with the same index, so the row's cell values are
    ' compared with the link at that index before anything is removed.
    If _links.Count <= RowIndex Then Return
    If grdLinks.SelectedRows(0).Cells(GridColumns.File).Value.ToString() = _links(RowIndex).FileName AndAlso _
       grdLinks.SelectedRows(0).Cells(GridColumns.ForeignKey).Value.ToString() = _links(RowIndex).ForeignKey.Name AndAlso _
       grdLinks.SelectedRows(0).Cells(GridColumns.Lookup).Value.ToString() = _links(RowIndex).LookupName AndAlso _
       grdLinks.SelectedRows(0).Cells(GridColumns.PrimaryKey).Value.ToString() = _links(RowIndex).PrimaryKey.Name Then
      ' now we are sure that we deleting the link user have selected and not the link that user already made to delete
      ' if user deleted a link after selecting it we have to be sure that we are deleting the right link.

      _links.RemoveAt(RowIndex)
      grdLinks.Rows.RemoveAt(RowIndex)
      Changed()

    Else
      Return
    End If

  End Sub

  Private Sub Changed()
    ' OK starts disabled and is enabled only after a link is added or deleted.
    btnSave.Enabled = True

  End Sub

  ''' <summary>
  ''' Loads all the data from the selected link
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
    MsgBox("not implemented")

  End Sub

  ''' <summary>
  ''' Called whenever a link column data has been changed
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ComboChanged()

    Dim opEnabled As Boolean = False
    ' Add and Update are enabled by the same completeness check.
    opEnabled = AllDataProvided()
    btnAdd.Enabled = opEnabled
    btnUpdate.Enabled = opEnabled

  End Sub

  ''' <summary>
  ''' Called when the number of grid links changed
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub grdLinks_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdLinks.RowsAdded
    RowNumberChanged()
  End Sub

  ''' <summary>
  ''' Saves the links into the schema
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
    On Error GoTo ErrHand
    Dim Link As DataLink
    Dim NewLink As DataLink
    Dim RemoveList As New List(Of DataLink)
    ' The links are gathered into a separate list first so RemoveLink never changes the collection
    ' being enumerated.
    For Each Link In _schema.Links
      RemoveList.Add(Link)
    Next
    For Each Link In RemoveList
      _schema.RemoveLink(Link)
    Next
    _schema.Links.Clear()
    If _links IsNot Nothing Then
      For Each NewLink In _links
        _schema.AddLink(NewLink)
      Next
    End If
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
    Exit Sub
' On any error a message is shown and the dialog stays open.
ErrHand:
    MsgBox(Err.Description)

  End Sub

  ''' <summary>
  ''' Closes the window with out saving anything
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()

  End Sub

  ''' <summary>
  ''' Reacts to the link row removal
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub grdLinks_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdLinks.RowsRemoved
    RowNumberChanged()
  End Sub

  ''' <summary>
  ''' Changes the form parameters based on number of Links
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub RowNumberChanged()

    Dim FirstRowHeight As Integer
    Dim OtherRowsHeight As Integer
    Dim FromTopHeight As Integer
    Dim minZh As New Size
    ' An empty MaximumSize means no limit, so the old cap is dropped before Height is raised.
    Me.MaximumSize = minZh ' I use it to resize it items heigher
    OtherRowsHeight = 22
    FirstRowHeight = 23
    ' With 3 rows the panel top is 3 * 22 + 40 = 106, the form height is 180 + 66 = 246, and the
    ' grid height is 23 + 66 = 89.
    FromTopHeight = (grdLinks.RowCount * OtherRowsHeight) + 40
    Me.Height = 180 + (grdLinks.RowCount * OtherRowsHeight)
    ' Minimum and maximum height are both the computed height, so only the width can change, by up
    ' to 500.
    Me.MaximumSize = New Size(Me.Width + 500, Me.Height) ' I make it length wise 500 longer by default
    Me.MinimumSize = New Size(200, Me.Height)
    pnlBellowControls.Top = FromTopHeight
    grdLinks.Height = FirstRowHeight + (grdLinks.RowCount * OtherRowsHeight)
    ' Delete stays disabled while the grid has no rows.
    btnDelete.Enabled = grdLinks.Rows.Count > 0
  End Sub

  ''' <summary>
  ''' Arranges the control sizes
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub frmLinks_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    ArrangeControls()

  End Sub

  ''' <summary>
  ''' Arranges the drop downs width and grid width
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ArrangeControls()

    grdLinks.Width = Me.Width - 25
    cmbFile.Width = grdLinks.Columns(GridColumns.File).Width - 2
    cmbFK.Width = grdLinks.Columns(GridColumns.ForeignKey).Width - 2
    cmbFK.Left = cmbFile.Right + 3
    cmbLookUp.Width = grdLinks.Columns(GridColumns.Lookup).Width - 2
    cmbLookUp.Left = cmbFK.Right + 2
    cmbPK.Width = grdLinks.Columns(GridColumns.PrimaryKey).Width - 2
    cmbPK.Left = cmbLookUp.Right + 2
    ' The check box is 15 wide, so subtracting 7 centres it under the Enforce column. With an
    ' Enforce width of 100 it sits 43 past cmbPK.
    chkEnforce.Left = cmbPK.Right + CInt(grdLinks.Columns(GridColumns.Enforce).Width / 2) - 7
    ' The step from the Enforce centre to the CaseSensitive centre is half of each column's width.
    ckbCaseSensitive.Left = chkEnforce.Right + CInt(grdLinks.Columns(GridColumns.CaseSensitive).Width / 2 + grdLinks.Columns(GridColumns.Enforce).Width / 2) - 15
    pnlBellowControls.Width = Me.Width - 25

  End Sub

  ''' <summary>
  ''' Empty paint handler of the lower panel
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub pnlBellowControls_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlBellowControls.Paint

  End Sub

  Private Sub grdLinks_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLinks.CellContentClick

  End Sub

  ''' <summary>
  ''' Values are used as grid column indexes, so the order must match the column order added in the
  ''' designer.
  ''' </summary>
  Private Enum GridColumns
    File
    ForeignKey
    Lookup
    PrimaryKey
    Enforce
    CaseSensitive
  End Enum

End Class
