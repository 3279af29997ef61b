' A dialog that edits one column's settings (name, comment, format, blank and optional flags,
' position fields and check rules) and copies them into a DataColumn when OK passes validation.
' One constructor makes a placeholder column for a data source and picks its fields by file type.
' The other loads an existing column, picks fields by column type and gives the rules tree a clone
' of its checks. CloseForm validates through AllValuesProvided, then copies the controls into
' _col. Cancel closes without copying, though the optional checkbox writes to the column as soon
' as it changes.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class ColumnForm
  ''' <summary>
  ''' Placeholder name given to new columns; CloseForm refuses OK while txtName still holds it.
  ''' </summary>
  Private Const NewColumnName As String = "<Column Name>"
  Private _col As DataColumn
  ''' <summary>
  ''' Data source of a column created by this form; stays Nothing when an existing column is edited.
  ''' </summary>
  Private _new_col_file As DataSource
  ''' <summary>
  ''' The column is created at once under the placeholder name, so the rules tree has a column to
  ''' attach to, and its checks start as an empty AndChecksCollection bound to that column.
  ''' </summary>
  Public Sub New(ByVal file As DataSource)
    InitializeComponent()
    _new_col_file = file
    _col = DataColumnCreator.Create(_new_col_file, NewColumnName)
    Me.RulesTreeControl.Column = _col
    Me.RulesTreeControl.Checks = New AndChecksCollection(_col)
    SetControlsForFile(FlatFileTypeIdentifier.IdentifyType(_new_col_file))

  End Sub

  ''' <summary>
  ''' A fixed source shows start and length, prefilled from the column; any other type shows the
  ''' index instead. The expression fields are hidden in every case.
  ''' </summary>
  Public Sub SetControlsForFile(ByVal type As EnumFileType)
    If type = EnumFileType.Fixed Then
      ' The cast expects a fixed source to have produced a FixedPositionFileColumn; any other
      ' column type throws InvalidCastException here.
      Dim ffcol As FixedPositionFileColumn = DirectCast(_col, FixedPositionFileColumn)
      txtStartAt.Text = ffcol.StartAt.ToString(System.Globalization.CultureInfo.InvariantCulture)
      txtFieldLength.Text = ffcol.Length.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End If
    txtStartAt.Visible = type = EnumFileType.Fixed
    lblStartAt.Visible = type = EnumFileType.Fixed
    txtFieldLength.Visible = type = EnumFileType.Fixed
    lblFieldLength.Visible = type = EnumFileType.Fixed


    lblIndex.Visible = type <> EnumFileType.Fixed
    txtIndex.Visible = type <> EnumFileType.Fixed

    txtExpression.Visible = False
    lblExpression.Visible = False
  End Sub

  ''' <summary>
  ''' Delimited columns get the index field and the optional checkbox, fixed-length columns get
  ''' start and length, and expression columns get only the expression box. None hides every
  ''' position field and leaves the optional checkbox as it was.
  ''' </summary>
  Public Sub SetControlsForColumn(ByVal col As DataColumn)
    lblExpression.Visible = False
    txtExpression.Visible = False
    Select Case col.ColumnType
      Case DataColumnType.File
        Dim fcol As FileColumn = DirectCast(col, FileColumn)
        Select Case fcol.FileColumnType
          Case FileColumnType.Delimited
            SetControlsForFile(EnumFileType.Delimited)
            chkOptional.Visible = True
          Case FileColumnType.FixLength
            SetControlsForFile(EnumFileType.Fixed)
            chkOptional.Visible = False
        End Select
      Case DataColumnType.Expression
        txtStartAt.Visible = False
        lblStartAt.Visible = False
        txtFieldLength.Visible = False
        lblFieldLength.Visible = False
        lblIndex.Visible = False
        txtIndex.Visible = False
        txtExpression.Visible = True
        lblExpression.Visible = True
        ' This reads _col rather than col, so a caller must assign _col before calling this
        ' method, as the editing constructor does.
        txtExpression.Text = DirectCast(_col, ExpressionColumn).Expression
        chkOptional.Visible = False
      Case DataColumnType.None
        lblStartAt.Visible = False
        txtStartAt.Visible = False
        lblFieldLength.Visible = False
        txtFieldLength.Visible = False
        lblIndex.Visible = False
        txtIndex.Visible = False
    End Select
  End Sub

  ''' <summary>
  ''' Fills every control from an existing column, so its current settings show before editing.
  ''' </summary>
  Public Sub New(ByVal col As DataColumn)
    InitializeComponent()
    _col = col
    SetControlsForColumn(col)
    txtName.Text = _col.Name
    txtComment.Text = _col.Comment
    txtDateFormat.Text = _col.Format
    chkAllowNullValues.Checked = _col.AllowBlankValues
    chkOptional.Checked = _col.OptionalColumn

    Me.RulesTreeControl.Column = col
    If _col.Checks IsNot Nothing Then
      ' The rules tree edits a clone, and the column's Checks are replaced only when CloseForm
      ' assigns them back on OK.
      Me.RulesTreeControl.Checks = DirectCast(_col.Checks.Clone, AndChecksCollection)
    End If
    If TypeOf _col Is FileColumn Then
      ' The Index setter ignores negative values, so a stored index of -1 leaves txtIndex empty.
      Me.Index = DirectCast(_col, FileColumn).IndexInSchema
    End If
  End Sub

  Public ReadOnly Property Column() As DataColumn
    Get
      Return _col
    End Get
  End Property

  Private Sub frmColumnDetails_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    ' Shrinks the form so it ends 30 pixels below the OK button.
    Me.Height = btnOK.Bottom + 30
  End Sub

  ''' <summary>
  ''' Stops at the first bad field and marks it with the error provider. Like "*.*" matches any name
  ''' containing a dot, so "a.b" is rejected.
  ''' </summary>
  Private Function AllValuesProvided() As Boolean
    If Not CustomGeneralFunctions.RequiredTextBoxCheck(txtName) OrElse txtName.Text Like "*.*" Then
      errProvider.SetError(txtName, "Value should be provided for the name of the field and it must not contain dots.")
      Return False
    End If
    Select Case _col.ColumnType
      Case DataColumnType.Expression
        If Not CustomGeneralFunctions.RequiredTextBoxCheck(txtExpression) Then
          errProvider.SetError(txtExpression, "Please provide expression.")
          Return False
        End If
      Case DataColumnType.File
        Dim tmpInt As Integer
        Dim fcol As FileColumn = DirectCast(_col, FileColumn)
        Select Case fcol.FileColumnType
          Case FileColumnType.Delimited
            ' The delimited index is optional: it is parsed only when not blank, so an empty box
            ' passes and Index later yields -1.
            If CustomGeneralFunctions.RequiredTextBoxCheck(txtIndex) Then
              If Not Integer.TryParse(txtIndex.Text, tmpInt) Then
                errProvider.SetError(txtIndex, "Please provide a number for fields index in the file.")
                Return False
              End If
            End If
          Case FileColumnType.FixLength
            ' Fixed-length columns need both boxes to parse as integers: "12" passes, while "12a"
            ' or an empty box fails.
            If Not Integer.TryParse(txtStartAt.Text, tmpInt) Then
              errProvider.SetError(txtStartAt, "Please provide a nubmer as starting position of the filed.")
              Return False
            End If

            If Not Integer.TryParse(txtFieldLength.Text, tmpInt) Then
              errProvider.SetError(txtFieldLength, "Please provide a number as field length.")
              Return False
            End If
        End Select
    End Select

    Return True
  End Function

  Private Sub Changed()
    btnOK.Enabled = True
  End Sub

  Private Sub spltColumnDetails_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles spltColumnDetails.Resize
    ' The rules tree fills the right panel less 60 pixels, and the comment box is stretched to end
    ' level with the tree's bottom.
    Me.RulesTreeControl.Height = spltColumnDetails.Panel2.Height - 60
    txtComment.Height = Me.RulesTreeControl.Bottom - txtComment.Top
    ' Once the left panel has been narrower than 300 pixels, its minimum size is locked at 300.
    If spltColumnDetails.Panel1.Width < 300 Then
      spltColumnDetails.Panel1MinSize = 300
    End If
  End Sub

  Private Sub spltColumnDetails_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles spltColumnDetails.SplitterMoved
    Me.RulesTreeControl.Width = spltColumnDetails.Panel2.Width - 30
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
    CloseForm(DialogResult.Cancel)
  End Sub

  ''' <summary>
  ''' Enter on the focused OK button goes through the same validation as a click.
  ''' </summary>
  Private Sub btnOK_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnOK.KeyDown
    If e.KeyCode = Keys.Enter Then
      CloseForm(DialogResult.OK)
    End If
  End Sub

  Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
    CloseForm(DialogResult.OK)
  End Sub

  ''' <summary>
  ''' On OK the order is: placeholder check, validation, then the name, then the other fields. A
  ''' rejected or duplicate name therefore returns before anything else is copied and leaves the
  ''' form open.
  ''' </summary>
  Private Sub CloseForm(ByVal result As DialogResult)
    If result = DialogResult.OK Then
      If txtName.Text = NewColumnName Then
        errProvider.SetError(txtName, "Please provide the name of the field.")
        Return
      End If
      If AllValuesProvided() Then
        ' Creates a column only when none exists, rejecting a name the source already has.
        If _col Is Nothing Then
          If _new_col_file IsNot Nothing Then
            If _new_col_file.ColumnExists(txtName.Text) Then
              errProvider.SetError(txtName, "Column with this name already exists.")
              Return
            End If
            _col = DataColumnCreator.Create(_new_col_file, txtName.Text)
          Else
            errProvider.SetError(txtName, "File is not set for the column.")
            Return
          End If
        Else
          Try
            ' Setting a name that another column of the source uses throws ColumnExistsException,
            ' which is shown as an error on the name box.
            _col.Name = txtName.Text
          Catch ex As ColumnExistsException
            errProvider.SetError(txtName, "Column with this name already exists.")
            Return
          End Try
        End If

        _col.AllowBlankValues = chkAllowNullValues.Checked
        _col.Format = txtDateFormat.Text
        _col.Comment = txtComment.Text
        _col.Checks = Me.RulesTreeControl.Checks
        ' Only columns with at least one check are passed to AddColumnToLoad on their data source.
        If _col.Checks.Count > 0 Then
          _col.DataSource.AddColumnToLoad(_col)
        End If
        Select Case _col.ColumnType
          Case DataColumnType.File
            Dim fcol As FileColumn = DirectCast(_col, FileColumn)
            ' Writes -1 when the index box is empty or not a number.
            fcol.IndexInSchema = Me.Index
            Select Case fcol.FileColumnType
              Case FileColumnType.FixLength
                Dim fpcol As FixedPositionFileColumn = DirectCast(_col, FixedPositionFileColumn)
                ' AllValuesProvided has already checked both boxes as integers before CInt runs
                ' here.
                fpcol.Length = CInt(txtFieldLength.Text)
                fpcol.StartAt = CInt(txtStartAt.Text)
              Case Else
                'do nothing
            End Select
          Case DataColumnType.Expression
            Dim expr As ExpressionColumn = DirectCast(_col, ExpressionColumn)
            expr.Expression = txtExpression.Text
        End Select
        Me.DialogResult = result
        Me.Close()
      End If 'If Me.AllValuesProvided()
    ElseIf result = DialogResult.Cancel Then
        Me.DialogResult = result
        Me.Close()
    End If 'if result = DialogResult.OK
  End Sub

  ''' <summary>
  ''' Gives the parsed index or -1: "7" gives 7, while "" or "x" gives -1.
  ''' </summary>
  Private Property Index() As Integer
    Get
      If (Not String.IsNullOrEmpty(txtIndex.Text)) Then
        Dim n As Integer
        If Integer.TryParse(txtIndex.Text, n) Then Return n
        Return -1
      End If
      Return -1
    End Get
    Set(ByVal Value As Integer)
      If (Value >= 0) Then
        txtIndex.Text = Value.ToString()
      End If
    End Set
  End Property

  Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged
    ' Clears the background highlight once the user edits the name.
    txtName.BackColor = Color.White 'remove any highlighting caused by error
  End Sub

  Private Sub txtComment_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles txtComment.DragDrop
    ' A dropped tree node's text replaces the comment rather than being appended to it.
    If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
      'If we want to use a property of a type, not available in the current namespace, 
      'we need to use its complete name, including namespace
      Dim treenode As System.Windows.Forms.TreeNode = DirectCast(e.Data.GetData("System.Windows.Forms.TreeNode"), System.Windows.Forms.TreeNode)
      txtComment.Text = treenode.Text
    End If
  End Sub

    Private Sub txtComment_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtComment.DragEnter

        ' Only dragged tree nodes are accepted, as a move; everything else shows no drop effect.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move

        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub txtComment_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtComment.DragOver
        ' Repeats the DragEnter test while the drag moves, so the cursor keeps the same effect.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txtComment_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles txtComment.Resize
        ' Rebuilds the comment box's rounded outline after each resize.
        GuiMethods.RoundControl(txtComment)
    End Sub

    Private Sub chkOptional_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOptional.CheckedChanged
        ' Writes straight to the column, so this change stays even when the dialog is cancelled.
        _col.OptionalColumn = chkOptional.Checked
    End Sub
End Class
