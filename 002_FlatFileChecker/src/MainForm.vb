' Provides the main window for editing a flat-file schema and running its checks. The window shows
' the schema's data sources and their columns in a tree, with the rules of the selected column in
' a side control. The form holds one schema object in `_schema`, and almost every handler reads or
' replaces it. Events that the schema raises while checks run are marshalled onto the UI thread,
' where they drive the progress bar and the status labels. The Enabled state of the Save button
' doubles as the unsaved-changes flag that closing, opening and creating a schema consult. A file
' watcher on the saved schema file offers a reload when the file changes on disk, and a
' settings-backed recent-files list feeds the Recent Items menu.
Imports System.Timers
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports FlatFileLibrary
Imports System.Xml

Imports FlatFileLibrary.DataSources
Imports FlatFileChecker.GuiMethods

Public Class MainForm
    Private _current_check_index As Integer
    ''' <summary>
    ''' The source last opened for editing in ShowDataSourceForm. PopulateControls expands the tree
    ''' node of the source that equals this one, so the edited source stays open after the tree is
    ''' rebuilt.
    ''' </summary>
    Private selected_source As DataSource

    ''' <summary>
    ''' Presents current schema
    ''' </summary>
    Private WithEvents _schema As FlatFileSchema
    ''' <summary>
    ''' Path of the schema file. It is set when a file is opened and after Save As, and
    ''' btnOpenInBrowser uses it to decide whether there is a saved file to show.
    ''' </summary>
    Private _schema_file_path As String

    ' Will be signaled when the user wants to stop the work without waiting for it to be finished.
    Private do_checks As AutoResetEvent
    '''<summary>Represents the types of nodes</summary>
    Private Enum nodeType
        None
        Source
        Column
    End Enum
    ''' <summary>
    ''' XML node of the column taken by Copy Field. Paste Field builds new columns from it, and the
    ''' file menus show Paste only while it is set. It stays set after pasting, so one copy can be
    ''' pasted many times.
    ''' </summary>
    Private _column_copy As XmlNode
    ''' <summary>
    ''' XML node of the source being duplicated by Copy Source File. It is refilled on each copy and
    ''' only used inside that handler.
    ''' </summary>
    Private _source_copy As XmlNode
    ''' <summary>determines wether the object is double clicked</summary>
    ''' <remarks>It is designed to prevent node to be collapsed/explanding
    ''' when double click occurs</remarks>
    Private double_clicked As Boolean

#Region " Constructor & Public Methods "
    ''' <summary>
    ''' The list panel starts disabled. SchemaIsOpen(True), called once a schema exists, turns it
    ''' on.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        pnlLists.Enabled = False

    End Sub

    ''' <summary>
    ''' Edits the selected column in a modal ColumnForm. The handler is shared by the context menu
    ''' and the main menu, and it does nothing when the selection is not a column node.
    ''' </summary>
    Private Sub mColumnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mColumnEdit.Click, menuItemEditField.Click
        Dim node As DataColumnNode = TryCast(treeSourceDefinitions.SelectedNode, DataColumnNode)
        If node Is Nothing Then Return
        Dim column As DataColumn = node.Column

        Dim form As New ColumnForm(column)
        form.ShowDialog()
        If form.DialogResult <> Windows.Forms.DialogResult.OK Then Return
        ' The tree is rebuilt so changed column details show. PopulateControls turns the Save menu
        ' item off, so SchemaChanged must come after it to mark the schema as modified.
        PopulateControls()
        SchemaChanged(True)

    End Sub

    Private Sub mFileAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFileAdd.Click, menuItemAddSourceFile.Click
        AddDataSource(SourceType.FlatFile)
    End Sub

    ''' <summary>
    ''' Deletes the selected source after a Yes/No confirmation. Both the schema and the tree must
    ''' agree, so the tree node is removed only when the schema accepts the removal.
    ''' </summary>
    Private Sub mFileDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFileDelete.Click, menuItemDeleteSourceFile.Click
        Dim n As DataSourceNode = TryCast(treeSourceDefinitions.SelectedNode, DataSourceNode)
        If n Is Nothing Then
            ShowErrorMessage("Please select file that you want to delete.")
            Return
        End If
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete source: " & n.Source.AliasName _
                                                     , "Confirmation", MessageBoxButtons.YesNo _
                                                     , MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly _
                                                     , False)
        If result <> Windows.Forms.DialogResult.Yes Then Return
        ' Remove returns False when another source is linked to this one. In that case the tree
        ' and the saved state are left untouched and only a message is shown.
        If _schema.Remove(n.Source) Then
            treeSourceDefinitions.Nodes.Remove(n)
            PopulateControls()
            SchemaChanged(True)
        Else
            MsgBox("Can not delete file: [" & n.Source.AliasName & "] as it is linked to the other file")
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected column from its source, then removes its tree node. Unlike a source
    ''' delete there is no confirmation and no link check here.
    ''' </summary>
    Private Sub mColumnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mColumnDelete.Click, menuItemDeleteField.Click
        Dim node As DataColumnNode = TryCast(treeSourceDefinitions.SelectedNode, DataColumnNode)
        If node IsNot Nothing Then
            node.Column.Remove()
            node.Remove()
            treeSourceDefinitions.Refresh()
            SchemaChanged(True)
        Else
            ShowErrorMessage("Please select field that you want to delete.")
        End If
    End Sub


    ''' <summary>
    ''' Classifies a tree node by its runtime type. A Nothing node falls through to None, because
    ''' TypeOf on Nothing is False, so callers can pass SelectedNode when nothing is selected.
    ''' </summary>
    Private Function GetNodeType(ByVal node As TreeNode) As nodeType
        If TypeOf node Is DataSourceNode Then Return nodeType.Source
        If TypeOf node Is DataColumnNode Then Return nodeType.Column

        Return nodeType.None
    End Function

    ''' <summary>
    ''' Together with BeforeExpand, swallows the one expand or collapse that follows a node
    ''' double-click, whose handler sets double_clicked. Only that next toggle is cancelled, because
    ''' the flag is cleared here.
    ''' </summary>
    Private Sub treeSourceDefinitions_BeforeCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treeSourceDefinitions.BeforeCollapse
        If Not double_clicked Then Return
        e.Cancel = True
        double_clicked = False
    End Sub

    ''' <summary>
    ''' Same one-shot cancel as BeforeCollapse, for the expand direction.
    ''' </summary>
    Private Sub treeSourceDefinitions_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treeSourceDefinitions.BeforeExpand
        If Not double_clicked Then Return
        e.Cancel = True
        double_clicked = False

    End Sub

    ''' <summary>
    ''' Makes any mouse button select the clicked node first. The menu commands all act on
    ''' SelectedNode, so a right-click menu then targets the node under the cursor.
    ''' </summary>
    Private Sub treeSourceDefinitions_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles treeSourceDefinitions.NodeMouseClick
        treeSourceDefinitions.SelectedNode = e.Node
        Select Case GetNodeType(e.Node)
            Case nodeType.Column
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Dim node As DataColumnNode = TryCast(e.Node, DataColumnNode)
                    If node Is Nothing Then Exit Select

                    Dim column As DataColumn = node.Column
                    ' A left click on a column hands it to the rules tree, which then shows and
                    ' edits that column's rules.
                    RulesTreeControl.Column = column

                ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                    Dim n As DataColumnNode = CType(e.Node, DataColumnNode)
                    If e.Button = Windows.Forms.MouseButtons.Right AndAlso n IsNot Nothing Then
                        Dim ValueExists As Boolean = Not (n Is Nothing)
                        mColumnDelete.Visible = ValueExists
                        mColumnEdit.Visible = ValueExists
                        mColumnCopy.Visible = ValueExists

                        ' In the column context menu Add is hidden, leaving only actions on the
                        ' clicked column. Adding fields is offered from the source menu instead.
                        mColumnAdd.Visible = False
                        menColumns.Show(treeSourceDefinitions, e.Location)
                    End If
                End If
            Case nodeType.Source
                Dim n As DataSourceNode = CType(e.Node, DataSourceNode)
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    Dim ValueExists As Boolean = True

                    ' On a source node every item of the file menu is shown, because all of them
                    ' apply to the clicked source.
                    mFileDelete.Visible = ValueExists
                    mFileEdit.Visible = ValueExists
                    mFilePreview.Visible = ValueExists
                    mFileCopy.Visible = ValueExists
                    mFilesSeparator1.Visible = ValueExists
                    mFilesAddField.Visible = ValueExists
                    ' Paste Field is offered only after a column has been copied into
                    ' _column_copy.
                    mFilePasteField.Visible = _column_copy IsNot Nothing
                    menFiles.Show(treeSourceDefinitions, e.Location)

                End If
            ' Clicks on nodes that are neither sources nor columns open no menu.
            Case nodeType.None 'We might want to provide common options
        End Select

    End Sub

    ''' <summary>
    ''' Handles clicks on empty tree space. Clicks on a node return at once and are left to
    ''' NodeMouseClick. A right-click on empty space while a source is selected shows the file menu
    ''' with the per-source items hidden, leaving paste and add entries.
    ''' </summary>
    Private Sub treeSourceDefinitions_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeSourceDefinitions.MouseDown
        ' Any runtime error in this handler jumps to L0 and is shown in the error panel rather
        ' than escaping the event.
        On Error GoTo L0
        If treeSourceDefinitions.GetNodeAt(e.Location) IsNot Nothing Then Return
        Select Case GetNodeType(treeSourceDefinitions.SelectedNode)
            Case nodeType.None : Return
            Case nodeType.Column : Return
            Case nodeType.Source
                Dim n As DataSourceNode = CType(treeSourceDefinitions.SelectedNode, DataSourceNode)
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    Dim ValueExists As Boolean = False
                    mFileDelete.Visible = ValueExists
                    mFileEdit.Visible = ValueExists
                    mFilePreview.Visible = ValueExists
                    mFileCopy.Visible = ValueExists
                    mFilePasteField.Visible = _column_copy IsNot Nothing
                    ' The separator is shown only when Paste Field is, since the items it divides
                    ' depend on a copied column.
                    mFilesSeparator1.Visible = _column_copy IsNot Nothing
                    menFiles.Show(treeSourceDefinitions, e.Location)

                End If
                Return
        End Select
        Exit Sub

L0:
        ShowErrorMessage(Err.Description)
    End Sub

    ''' <summary>
    ''' Opens the editor for the double-clicked node. It first sets double_clicked so that the
    ''' expand or collapse the double-click also triggers gets cancelled in BeforeExpand or
    ''' BeforeCollapse.
    ''' </summary>
    Private Sub treeSourceDefinitions_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles treeSourceDefinitions.NodeMouseDoubleClick
        double_clicked = True
        Select Case GetNodeType(e.Node)
            Case nodeType.Source
                Dim source As DataSource = CType(e.Node, DataSourceNode).Source
                ShowDataSourceForm(source, False)
            Case nodeType.Column
                Dim node As DataColumnNode = TryCast(e.Node, DataColumnNode)
                If node Is Nothing Then Exit Sub

                Dim column As DataColumn = node.Column
                Dim form As New ColumnForm(column)
                form.ShowDialog()
                If form.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
                ' As in mColumnEdit_Click, the tree is rebuilt before the schema is marked as
                ' changed, because PopulateControls resets the Save menu item.
                PopulateControls()
                SchemaChanged(True)

            Case nodeType.None : Return

        End Select
    End Sub

    ''' <summary>
    ''' Menu route to the same source editor that a double-click on a source node opens.
    ''' </summary>
    Private Sub mFileEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mFileEdit.Click, menuItemEditSourceFile.Click
        Dim sheet As DataSourceNode = TryCast(treeSourceDefinitions.SelectedNode, DataSourceNode)
        If sheet Is Nothing Then Return

        Dim source As DataSource = sheet.Source
        ShowDataSourceForm(source, False)
    End Sub

    ''' <summary>
    ''' Opens the editor that matches the source's type. Flat files get FileForm, and GetColumns
    ''' pre-ticks its column-name option; database sources get OleDbSourceForm. Other types only
    ''' show a message.
    ''' </summary>
    Private Sub ShowDataSourceForm(ByVal source As DataSource, ByVal GetColumns As Boolean)
        ' Recorded before the dialog so that PopulateControls re-expands this source's node after
        ' the rebuild below.
        selected_source = source
        Dim result As Windows.Forms.DialogResult
        Select Case DataSourceTypeIdentifier.IdentifyType(source)

            Case SourceType.FlatFile
                Dim form As New FileForm(CType(source, FlatFile))
                form.chkGetColumnNames.Checked = GetColumns
                result = form.ShowDialog(Me)
                If result = Windows.Forms.DialogResult.OK Then source = form.Datasource

            Case SourceType.Database
                Dim form As New OleDbSourceForm(CType(source, OleDbDataSource))
                result = form.ShowDialog(Me)
                If result = Windows.Forms.DialogResult.OK Then source = form.Datasource
            Case Else
                ShowErrorMessage("Only File and OleDb Data Sources were implemented in this version.")
                Exit Sub

        End Select

        ' These run whether or not the dialog returned OK, so closing the editor with Cancel also
        ' rebuilds the tree and enables Save.
        PopulateControls()
        SchemaChanged(True)
    End Sub


    Private Sub _dataset_RuleEvaluated(ByVal sender As Object, ByVal e As FlatFileLibrary.EvaluatedEventArgs) Handles _schema.RuleEvaluated
        ' Schema events can arrive on the checking thread. When they do, the handler re-invokes
        ' itself synchronously on the UI thread with the same arguments and leaves; the UI work
        ' below only runs on the UI thread. Every _schema handler in this form follows this
        ' pattern.
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(Of EvaluatedEventArgs)(AddressOf _dataset_RuleEvaluated), New Object() {sender, e}) : Exit Sub
        ' One step per evaluated rule. btnRunChecks_Click sets Maximum to the total number of
        ' checks, so the bar fills as rules finish.
        stChecksProgressBar.Value += 1
        Me.Refresh()

    End Sub


    Private Sub _dataset_ColumnValidated(ByVal sender As Object, ByVal e As FlatFileLibrary.DataSources.ColumnValidatedEventArgs) Handles _schema.ColumnValidated
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(Of ColumnValidatedEventArgs)(AddressOf _dataset_ColumnValidated), New Object() {sender, e}) : Exit Sub

    End Sub

    Private Sub _dataset_ColumnValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles _schema.ColumnValidating
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(AddressOf _dataset_ColumnValidating), New Object() {sender, e}) : Exit Sub
        ' The sender is the column being validated, cast to TableColumn to get its full name for
        ' the progress label.
        Dim col As DataColumn = CType(sender, DataColumn)
        LblFileInProcess.Text = CType(col, TableColumn).FullName
        Me._current_check_index = 1

    End Sub

    Private Sub _dataset_FileLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles _schema.FileLoaded
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(AddressOf _dataset_FileLoaded), New Object() {sender, e}) : Exit Sub
        ' Clears the "Loading:" text set by FileLoading once the source has finished loading.
        LblFileInProcess.Text = ""
    End Sub

    Private Sub _dataset_FileLoading(ByVal sender As Object, ByVal e As System.EventArgs) Handles _schema.FileLoading
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(AddressOf _dataset_FileLoading), New Object() {sender, e}) : Exit Sub
        ' The sender is the source being loaded, and its alias tells the user which file is being
        ' read.
        LblFileInProcess.Text = "Loading: " & CType(sender, DataSource).AliasName
    End Sub

    Private Sub _dataset_FileValidated(ByVal sender As Object, ByVal e As FlatFileLibrary.DataSources.SourceValidatedEventArgs) Handles _schema.FileValidated
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(Of SourceValidatedEventArgs)(AddressOf _dataset_FileValidated), New Object() {sender, e}) : Exit Sub
        If e.Result Then
        End If
        ' The per-source result is not used for display. The label is simply cleared and the form
        ' repainted between sources.
        lblChecksComplete.Text = ""
        Me.Refresh()
    End Sub

    Private Sub _schema_SourceValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles _schema.FileValidating
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(AddressOf _schema_SourceValidating), New Object() {sender, e}) : Exit Sub
        Me._current_check_index = 0
        ' The sender is the source about to be validated. The label switches from its loading text
        ' to its validating text.
        Dim source As DataSource = CType(sender, DataSource)
        LblFileInProcess.Text = "Validating " & source.AliasName

    End Sub

    ''' <summary>
    ''' Runs once the whole schema has been checked. It re-enables Run, disables Stop and reports
    ''' the overall result.
    ''' </summary>
    Private Sub FileSetValidated(ByVal sender As Object, ByVal e As SchemaValidatedEventArgs) Handles _schema.Validated
        If Me.InvokeRequired Then Me.Invoke(New EventHandler(Of SchemaValidatedEventArgs)(AddressOf FileSetValidated), New Object() {sender, e}) : Exit Sub

        btnRunChecks.Enabled = True
        btnStopCheck.Enabled = False
        LblFileInProcess.Text = Nothing
        lblChecksComplete.Text = Nothing
        If e.Result Then
            lblStatus.Text = "VALIDATION COMPLETE"
            ' On success the bar is forced to full, covering any gap between the counted checks
            ' and the evaluated ones.
            stChecksProgressBar.Value = stChecksProgressBar.Maximum
        Else
            lblStatus.Text = "ERRORED"

        End If
        ' An error message already on screen is not replaced. Otherwise a failure, or a success
        ' that still left execution error text, shows the schema's ExecutionErrorText.
        If Not txtErrMessage.Visible Then
            If Not e.Result Then
                ShowErrorMessage("Validation failed due to following error: " & _schema.ExecutionErrorText)
            ElseIf Not String.IsNullOrEmpty(_schema.ExecutionErrorText) Then
                ShowErrorMessage("Validation failed due to following error: " & _schema.ExecutionErrorText)
            End If
        End If
        ' The data-error log can only be viewed after a successful run.
        btnErrorLog.Enabled = e.Result
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Accepts files dropped on the tree or on the help text. Nothing happens before a schema
    ''' exists or when the data is not a file list.
    ''' </summary>
    Private Sub SourceDefinitions_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtDragDropHelp.DragDrop, treeSourceDefinitions.DragDrop
        If _schema Is Nothing Then Exit Sub
        Dim files As Array, filename As String
        txtDragDropHelp.Visible = False
        files = TryCast(e.Data.GetData(DataFormats.FileDrop), Array)

        If files Is Nothing Then
            Return
        End If

        Dim fileArray As Array = files
        filename = Nothing
        ' Only a drop of exactly one file is handled, that is an array whose only index is 0.
        ' Drops of several files are ignored.
        If fileArray.GetLowerBound(0) = 0 AndAlso fileArray.GetUpperBound(0) = 0 Then
            filename = fileArray.GetValue(0).ToString()
            ' Lower-casing before Like makes the extension test case-insensitive, so "Schema.XML"
            ' also opens as a schema definition.
            If filename.ToLower Like "*.xml" Then
                OpenDefinition(filename)
            Else
                ' Any other file starts a new flat-file source with column names read from it.
                ' Save inside the dialog is disabled, and the source is added only on OK.
                Dim form As New FileForm(filename, _schema)
                form.chkGetColumnNames.Checked = True
                form.btnSave.Enabled = False
                Dim result As DialogResult = form.ShowDialog
                If result = DialogResult.OK Then
                    Try
                        Dim df As FlatFileLibrary.DataSources.DataSource = form.Datasource

                        _schema.AddDataSource(df)
                        PopulateControls()
                        SchemaChanged(True)
                    Catch ex As Exception
                        ShowErrorMessage(ex)
                    End Try


                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Decides the drop cursor. Link is shown only for a single existing file whose extension is
    ''' CSV, TXT, PSV, TSV or XML in any case; anything else gets None.
    ''' </summary>
    Private Sub treeSourceDefinitions_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles txtDragDropHelp.DragEnter, treeSourceDefinitions.DragEnter
        Dim FileDrop As Object = e.Data.GetData(DataFormats.FileDrop)
        If FileDrop Is Nothing Then
            Return
        End If
        Dim fileArray As Array = CType(FileDrop, Array)
        If fileArray Is Nothing Then
            Return
        End If
        ' Same single-file rule as DragDrop. An item whose ToString fails is refused.
        If fileArray.GetLowerBound(0) = 0 AndAlso fileArray.GetUpperBound(0) = 0 Then
            Dim filename As String
            Try
                filename = fileArray.GetValue(0).ToString
            Catch ex As Exception
                Return
            End Try

            If File.Exists(filename) Then
                Select Case UCase(Path.GetExtension(filename))
                    Case ".CSV", ".TXT", ".PSV", ".TSV", ".XML"
                    Case Else
                        e.Effect = DragDropEffects.None
                        Exit Sub
                End Select
                ' Reached only for an accepted extension, because the Case Else branch exits
                ' first.
                e.Effect = DragDropEffects.Link
                Exit Sub
            End If
        End If
        e.Effect = DragDropEffects.None
    End Sub

    Private Sub lstColumns_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Shows the add dialog for the requested kind of source and adds the result to the schema.
    ''' Kinds other than flat file and database throw NotImplementedException.
    ''' </summary>
    Private Sub AddDataSource(ByVal type As SourceType)
        Dim result As Windows.Forms.DialogResult
        Dim df As IDataSourceForm
        Select Case type
            Case FlatFileLibrary.DataSources.SourceType.FlatFile
                Dim form As New FileForm(_schema)
                form.chkGetColumnNames.Checked = True
                result = form.ShowDialog(Me)
                df = form

            Case SourceType.Database
                Dim form As New OleDbSourceForm(_schema)
                result = form.ShowDialog(Me)
                df = form

            Case Else
                Throw New NotImplementedException()
        End Select
' Loop target. After a duplicate-name error the dialog is reopened and its new result is checked
' again here, so the user can keep renaming until the add succeeds or they cancel.
READ_RESULT:
        If result <> Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            Dim dfile As DataSource = df.Datasource
            _schema.AddDataSource(dfile)
            txtDragDropHelp.Visible = False
            ' The tree is rebuilt, so the new source shows its fields as well.
            PopulateControls()
            SchemaChanged(True)

        Catch ex As DataSources.TableExistsException
            ' The dialog shows this message and reopens with the user's entries, and Reopen
            ' supplies the new dialog result. Exceptions other than TableExistsException are not
            ' caught here.
            df.SetError("File with this name already exists in the schema.")
            result = df.Reopen(Me)
            GoTo READ_RESULT
        End Try


    End Sub

    ''' <summary>
    ''' Asks for a schema file and opens it. If the current schema cannot be closed because the user
    ''' cancelled or its save failed, the method stops before showing the dialog.
    ''' </summary>
    Private Sub OpenDefinition()
        If Not CloseSchema() Then Return
        Dim ofDefinitions As New OpenFileDialog
        ofDefinitions.Filter = "Flat File Schema(XML)|*.xml"
        ' The dialog result is overwritten by FileName. On cancel FileName stays empty, so nothing
        ' is opened, and a schema closed before the dialog is replaced by a new one, as Close does.
        Dim response As String = ofDefinitions.ShowDialog(Me).ToString
        response = ofDefinitions.FileName
        If Not String.IsNullOrEmpty(response) Then
            OpenDefinition(response)
        ElseIf _schema Is Nothing Then
            CreateNewSchema()
        End If
        ' The progress bar is reset whether or not a file was chosen.
        stChecksProgressBar.Value = 0
    End Sub

    ''' <summary>Opens an schema file</summary>
    ''' <param name="path">Physical path to the file</param>
    ''' <remarks>The method doesn't check if the file exists.
    '''  </remarks>
    Private Sub OpenDefinition(ByVal path As String)
        ' The path overload also closes the current schema first, so opening from the recent list
        ' or by drag-and-drop asks about unsaved changes too.
        If Not CloseSchema() Then Return

        ' The path is recorded before loading, so it holds the requested file even when the
        ' constructor below fails.
        _schema_file_path = path
        Try
            _schema = New FlatFileSchema(_schema_file_path)

        Catch ex As Xml.XmlException
            ShowErrorMessage(ex, "Process failed due to error(s) in the Xml file.")
            Return
        Catch ex As IO.IOException
            ShowErrorMessage(ex, "Process failed due to IO error.")
            Return
        Catch ex As Exception
            ShowErrorMessage(ex)
            Return
        Finally
            ' A schema closed above and not replaced gives way to a new one, as Close does.
            If _schema Is Nothing Then CreateNewSchema()
        End Try

        ' After a good load the window title shows the schema name and the tree is rebuilt. Save
        ' is disabled because the in-memory schema matches the file.
        Me.Text = _schema.Name
        PopulateControls()
        SchemaChanged(False)
        btnErrorLog.Enabled = False
        lblStatus.Text = Nothing
        HideErrorMessage()

        ' The watcher is pointed at the loaded file, and the file moves to the top of the recent
        ' list.
        TurnOnFileWatcher(_schema.SchemaPath)
        AddFileToMRU(_schema.SchemaPath)
        SchemaIsOpen(True)
    End Sub

    ''' <summary>
    ''' The menu item's text is the schema path itself. An existing file is opened; for a missing
    ''' one the user chooses whether to keep the entry.
    ''' </summary>
    Private Sub MRU_Item_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim MRUItem As ToolStripMenuItem = Nothing
        MRUItem = DirectCast(sender, ToolStripMenuItem)
        Dim SelectedItem As String = MRUItem.Text
        If System.IO.File.Exists(SelectedItem) Then
            OpenDefinition(SelectedItem)
        Else
            Dim response As MsgBoxResult = MsgBox("File was not found for selected schema. Do you want to keep this schema in the recent items list?", MsgBoxStyle.YesNo, "Schema was not found")
            If response = MsgBoxResult.No Then
                ' Only a No answer removes the path from the stored list. The menu is then rebuilt
                ' from the settings.
                My.Settings.MRU.Remove(SelectedItem)
                PopulateMRUMenu()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Puts the path at the end of the stored list, which is the most recent end, and keeps at most
    ''' 10 entries. A null setting is replaced with an empty collection.
    ''' </summary>
    Private Sub AddFileToMRU(ByVal path As String)

        Dim localMRU As Specialized.StringCollection = My.Settings.MRU
        Dim NewMRUList As Specialized.StringCollection

        'Ensure no duplicates
        If localMRU Is Nothing Then

            localMRU = New Specialized.StringCollection
        End If
        ' Removing then re-adding moves an already listed path to the end instead of duplicating
        ' it.
        If localMRU.Contains(path) Then
            localMRU.Remove(path)
        End If
        localMRU.Add(path)
        NewMRUList = New Specialized.StringCollection
        ' A second pass copies only first occurrences, so duplicates already stored in the
        ' settings are dropped too.
        For I As Integer = 0 To localMRU.Count - 1
            If Not NewMRUList.Contains(localMRU.Item(I)) Then
                NewMRUList.Add(localMRU.Item(I))
            End If
        Next

        localMRU = NewMRUList

        'Trim X amount of items
        If localMRU.Count > 10 Then
            For I As Integer = 9 To localMRU.Count - 2
                localMRU.RemoveAt(0)
            Next
        End If

        ' The trimmed list replaces the setting, and the menu is rebuilt from it.
        My.Settings.MRU = localMRU

        PopulateMRUMenu()


    End Sub

    ''' <summary>
    ''' Rebuilds the Recent Items submenu from the stored list. The menu is disabled when nothing
    ''' would be shown.
    ''' </summary>
    Private Sub PopulateMRUMenu()
        'Clear all objects from control
        menRecentItems.DropDownItems.Clear()

        'Make sure that no settings are corrupt
        If My.Settings.MRU Is Nothing Then My.Settings.MRU = New Specialized.StringCollection

        If My.Settings.MRU.Count = 0 Then
            menRecentItems.Enabled = False
        Else
            Dim I As Integer

            ' The list is read backwards, so the most recent path, kept at the end, appears first
            ' in the menu.
            For I = My.Settings.MRU.Count - 1 To 0 Step -1
                Dim itemStr As String = My.Settings.MRU.Item(I)
                'Create new Item to add to context menu

                Dim NewItem As New ToolStripMenuItem(itemStr, Nothing, AddressOf MRU_Item_Click)
                ' The schema that is currently open is left out of its own recent menu. With 3
                ' stored paths, one of them open, 2 items are shown.
                If _schema Is Nothing OrElse _schema.SchemaPath <> NewItem.Text Then
                    menRecentItems.DropDownItems.Add(NewItem)

                End If
            Next I

            If menRecentItems.DropDownItems.Count > 0 Then
                menRecentItems.Enabled = True
            Else
                menRecentItems.Enabled = False
            End If
        End If

    End Sub
#End Region

#Region " Methods (Populate & Initialize Controls) "


    Private Sub OpenDefinitionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDefinitionToolStripMenuItem.Click
        OpenDefinition()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from _schema, one node per source with a child node per column, and
    ''' clears the rules panel. It also sets menu states. Because it turns the Save menu item off,
    ''' callers follow it with SchemaChanged.
    ''' </summary>
    Private Sub PopulateControls()
        Try
            treeSourceDefinitions.Nodes.Clear()
            RulesTreeControl.Column = Nothing

        Catch ex As InvalidOperationException
            ' If clearing the tree or the rules control throws InvalidOperationException, nothing
            ' is rebuilt and the menus are not touched.
            Return
        End Try
        If _schema IsNot Nothing Then

            For Each sheet As DataSource In _schema.DataSources
                ' A Nothing entry ends the rebuild at that point. Sources after it and the menu
                ' updates below are skipped.
                If sheet Is Nothing Then Exit Sub
                Dim treeSheet As New DataSourceNode(sheet)
                treeSourceDefinitions.Nodes.Add(treeSheet)
                For Each column As DataColumn In sheet.AllColumns
                    Dim treeColumn As New DataColumnNode(column)
                    treeSheet.Nodes.Add(treeColumn)
                Next
                ' Re-expands the source last opened through ShowDataSourceForm so its columns stay
                ' in view.
                If sheet.Equals(selected_source) Then treeSheet.Expand()
            Next


        Else
            pnlLists.Enabled = False

        End If
        If _schema IsNot Nothing AndAlso Not _schema.DataSources Is Nothing Then

            If treeSourceDefinitions.Nodes.Count > 0 Then
                ' The first source becomes selected, so menu commands that act on SelectedNode
                ' have a target right after a rebuild.
                treeSourceDefinitions.SelectedNode = treeSourceDefinitions.Nodes.Item(0)
                menuItemEditLinks.Enabled = True
                SaveAsToolStripMenuItem.Enabled = True
                SaveToolStripMenuItem.Enabled = False
            End If
        Else : SaveAsToolStripMenuItem.Enabled = False

        End If

        ' The drag-and-drop hint is hidden once there is at least one source. It is not shown
        ' again here when the tree is empty.
        If treeSourceDefinitions.Nodes.Count > 0 Then
            txtDragDropHelp.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Starts the checks without waiting for them. The schema runs them in the background and
    ''' reports back through the _schema events, with FileSetValidated handling the end of the run.
    ''' </summary>
    Private Sub btnRunChecks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunChecks.Click
        btnRunChecks.Enabled = False
        stChecksProgressBar.Value = 0
        HideErrorMessage()
        'if there is no schma then return right away
        If _schema Is Nothing Then
            lblStatus.Text = "NO SCHEMA"
            btnRunChecks.Enabled = True
            Exit Sub
        End If
        ' The progress maximum is the total of all checks over every column of every source. For
        ' example, two sources whose columns hold 3 and 4 checks give a Maximum of 7.
        Dim col_cnt As Integer = 0
        For Each file As DataSource In _schema.DataSources
            For Each column As DataColumn In file.AllColumns
                col_cnt += column.Checks.Count
            Next
        Next
        stChecksProgressBar.Maximum = col_cnt
        lblStatus.Text = "PROCESSING:"
        btnRunChecks.Enabled = False
        btnStopCheck.Enabled = True
        btnErrorLog.Enabled = False
        ' RunChecks hands back the event that Stop signals to end the run early.
        do_checks = _schema.RunChecks()
    End Sub
#End Region

    ''' <summary>
    ''' Saves to the schema's own path, or falls back to Save As when the schema has never been
    ''' saved. Save is disabled only after a successful write.
    ''' </summary>
    Private Sub Save()
        If _schema Is Nothing Then
            MsgBox("Please open definition or create a new one before saving")
            Exit Sub
        End If
        If _schema.HasSchemaPath Then
            Try
                ' The watcher is paused during the write so the form's own save does not raise the
                ' "modified outside" reload prompt. The Finally block turns it back on after both
                ' success and failure.
                If Me.fileWatcher IsNot Nothing Then Me.fileWatcher.EnableRaisingEvents = False
                _schema.Save()
                AddFileToMRU(_schema.SchemaPath)
            Catch ex As IO.IOException
                ShowErrorMessage(ex)
                Return
            Catch ex As Xml.XmlException
                ShowErrorMessage(ex)
                Return
            Catch ex As Exception
                ShowErrorMessage(ex)
                Return
            Finally
                fileWatcher.EnableRaisingEvents = True
            End Try
            ' Marks the schema as saved, which is what CloseSchema checks after calling Save.
            SchemaChanged(False)
            Me.Text = _schema.Name
        Else : SaveAs()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a file name and saves there. The watcher is then moved to the new file and the path
    ''' recorded for Open in Browser.
    ''' </summary>
    Private Sub SaveAs()
        If _schema Is Nothing Then
            MsgBox("Please open definition or create a new one before saving")
            Exit Sub
        End If
        Dim sfd As New SaveFileDialog

        'Apply SaveAs data to object
        sfd.Filter = "XML definition of the checks|*.xml"
        sfd.Title = "Save Flat File Schema"
        sfd.ShowDialog(Me)

        'Check to see if cancel was not selected
        Dim filename As String
        ' An empty FileName means the dialog was cancelled.
        If sfd.FileName <> vbNullString Then
            filename = sfd.FileName
            Try
                TurnOffFileWatcher()
                _schema.Save(filename)
                AddFileToMRU(_schema.SchemaPath)
                _schema_file_path = filename
                TurnOnFileWatcher(filename)
            Catch ex As Exception
                ShowErrorMessage(ex)
                Return
            Finally
            End Try
        Else
            ' Confirming with Yes gives up the save and leaves the schema marked as unsaved.
            ' Answering No calls SaveAs again and shows the dialog once more.
            If MsgBox("Are you sure you don't want to save the file", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Exit Sub
            SaveAs()
            Return
        End If
        SchemaChanged(False)
        Me.Text = _schema.Name

    End Sub


    ''' <summary>
    ''' Stops change notifications without discarding the watcher, so TurnOnFileWatcher can reuse
    ''' it.
    ''' </summary>
    Private Sub TurnOffFileWatcher()
        If Me.fileWatcher IsNot Nothing Then Me.fileWatcher.EnableRaisingEvents = False
    End Sub

    ''' <summary>
    ''' Creates the watcher and its debounce timer on first use. Later calls only retarget the
    ''' existing watcher.
    ''' </summary>
    Private Sub TurnOnFileWatcher(ByVal path As String)
        If fileWatcher Is Nothing Then
            Me.fileWatcher = New IO.FileSystemWatcher
            ' Only size changes raise Changed, so edits that keep the file length the same are not
            ' reported.
            fileWatcher.NotifyFilter = (IO.NotifyFilters.Size)
        End If
        ' The timer's 5000 ms interval is the quiet period after a reload prompt, during which
        ' further change events are ignored.
        If fileWatcherWaitTimer Is Nothing Then Me.fileWatcherWaitTimer = New Timers.Timer(5000)


        ' The watcher covers just the schema file: its folder is the path and its file name is the
        ' filter. It is stopped first, as Mono goes on watching the old file when they change.
        fileWatcher.EnableRaisingEvents = False
        fileWatcher.Path = IO.Path.GetDirectoryName(path)
        fileWatcher.Filter = IO.Path.GetFileName(path)
        fileWatcher.EnableRaisingEvents = True
    End Sub



    ''' <summary>
    ''' Does nothing without a schema, instead of showing Save's "please open" message.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If _schema Is Nothing Then
            Exit Sub
        End If
        Save()
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveAs()
    End Sub


    ''' <summary>
    ''' Shows the data errors that the last run recorded for the schema. The button is enabled only
    ''' after a successful run.
    ''' </summary>
    Private Sub btnErrorLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErrorLog.Click
        Dim dataErrsForm As New FormDataErrors(_schema)
        dataErrsForm.ShowDialog()
    End Sub

    Private Sub menuItemEditLinks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuItemEditLinks.Click
        ' With no schema or no source collection the menu item is disabled and a message is shown
        ' instead of the links dialog.
        If _schema Is Nothing OrElse _schema.DataSources Is Nothing Then
            menuItemEditLinks.Enabled = False
            MsgBox("At least one file is needed to create link")
        Else
            Dim form As New FormLinks(_schema)
            form.ShowDialog()
            If form.DialogResult = Windows.Forms.DialogResult.OK Then
                Try
                    ' Only an OK result from the links dialog marks the schema as changed.
                    SchemaChanged(True)
                Catch ex As IO.IOException
                    MsgBox(ex.Message)
                End Try
            End If
        End If

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Save()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenDefinition()
    End Sub


    Private Sub btnNewSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSchema.Click
        CreateNewSchema()
    End Sub

    ''' <summary>
    ''' Replaces the current schema with an empty one. Unsaved changes trigger the close prompt
    ''' first, and a cancel keeps the current schema. The default log locations come from the
    ''' application settings.
    ''' </summary>
    Private Sub CreateNewSchema()
        ' With nothing unsaved, CloseSchema is skipped and the old schema is simply replaced, so
        ' its watcher is not stopped here.
        If _schema IsNot Nothing AndAlso btnSave.Enabled Then
            If Not CloseSchema() Then Return
        End If
        _schema = New FlatFileSchema()
        _schema.DataErrorsLog = My.Settings.DefaultDataErrorsLog
        _schema.ExecutionLog = My.Settings.DefaultExecutionLog
        PopulateControls()
        SchemaChanged(False)
        SchemaIsOpen(True)
        ' The drag-and-drop hint invites the user to drop files into the empty schema. The
        ' progress bar is cleared as well.
        txtDragDropHelp.Visible = True
        Me.Text = "New Schema"
        stChecksProgressBar.Value = 0

    End Sub

    ''' <summary>
    ''' Returns False when the user cancels or the save asked for does not happen. With no unsaved
    ''' changes it returns True at once without prompting and leaves _schema as it is. Otherwise
    ''' it stops the watcher and clears the schema.
    ''' </summary>
    Private Function CloseSchema() As Boolean
        ' With no schema there is nothing to close or save.
        If _schema Is Nothing Then Return True
        Dim response As MsgBoxResult
        If btnSave.Enabled Then
            response = MsgBox("Do you want to save the Schema that is already open?", MsgBoxStyle.YesNoCancel)
        Else
            Return True
        End If

        Select Case response
            Case MsgBoxResult.Yes
                ' Save may fall through to Save As, which the user can abandon, so success is
                ' judged afterwards by the Save button state.
                Save()
                ' A save that failed or was given up leaves the changes unsaved and the schema open.
                If btnSave.Enabled Then Return False
                PopulateControls()
            Case MsgBoxResult.No            'User wants to just close the item
            Case Else                       'User wants to neither save and get rid of new schema 
                Return False
        End Select
        ' After the schema is saved or discarded, the watcher is stopped and the schema dropped.
        ' Callers such as CreateNewSchema and OpenDefinition then put a new one in its place.
        TurnOffFileWatcher()
        SchemaChanged(False)
        _schema = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Any rule edit in the rules tree counts as an unsaved change to the schema.
    ''' </summary>
    Private Sub RulesTreeControl_RulesChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RulesTreeControl.RulesChanged
        SchemaChanged(True)
    End Sub

    ''' <summary>
    ''' Sets the Enabled state of the Save button and the Save menu item. The button's state serves
    ''' as the unsaved-changes flag that CloseSchema and CreateNewSchema read.
    ''' </summary>
    Private Sub SchemaChanged(ByVal CanSave As Boolean)
        btnSave.Enabled = CanSave
        SaveToolStripMenuItem.Enabled = CanSave
    End Sub


    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        CreateNewSchema()
    End Sub

    ''' <summary>
    ''' Closing leaves an empty new schema in place rather than no schema, so the rest of the form
    ''' always has one to work with.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        If CloseSchema() Then
            _schema = Nothing
            _schema = Nothing
            SchemaIsOpen(False)
            SchemaChanged(False)
            ' CloseSchema has cleared the schema and SchemaChanged(False) has disabled Save, so
            ' CreateNewSchema does not prompt again.
            CreateNewSchema()
            PopulateControls()
        End If
    End Sub

    ''' <summary>
    ''' Signals the event returned by RunChecks to stop the run. The buttons are reset at once
    ''' instead of waiting for the Validated event.
    ''' </summary>
    Private Sub btnStopCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopCheck.Click
        do_checks.Set()
        btnStopCheck.Enabled = False
        btnRunChecks.Enabled = True


    End Sub

    ''' <summary>
    ''' Opens the saved schema file with whatever program the system associates with it. This needs
    ''' a recorded path and an existing file.
    ''' </summary>
    Private Sub btnOpenInBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenInBrowser.Click
        If _schema Is Nothing Then Exit Sub
        If Not String.IsNullOrEmpty(_schema_file_path) Then
            'Open schema in browser
            If System.IO.File.Exists(_schema_file_path) Then
                System.Diagnostics.Process.Start(_schema_file_path)
            Else : MsgBox("File does not exist: " & _schema_file_path)
            End If
        Else : MsgBox("You need to save the schema to be able to see it in the browser")

        End If
    End Sub

    ''' <summary>
    ''' When the form is disposed, the connections held by the schema are closed.
    ''' </summary>
    Private Sub FormMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If _schema IsNot Nothing Then
            _schema.Connections.Close()
        End If
    End Sub

    ''' <summary>
    ''' Startup order matters here. Everything starts disabled, the layout and recent menu are set
    ''' up, and then CreateNewSchema makes an empty schema and re-enables the controls through
    ''' SchemaIsOpen(True).
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SchemaIsOpen(False)
        ChangeControlSizes()
        PopulateMRUMenu()
        CreateNewSchema()

        'Check to see if updated version is available
        Dim LatestVersion As String = VersionChecker.LatestVerstion
        ' The download entry is updated only when the fetched version string differs from the
        ' WebErrorMessage setting. It is made visible only when that string also differs from the
        ' running product version.
        If LatestVersion <> My.Settings.WebErrorMessage Then
            'Check to see if latest version is newer than installed
            menuLatestVersion.Visible = Not Application.ProductVersion = LatestVersion
            menuLatestVersion.Text = " Download v." & LatestVersion
        End If

    End Sub

    ''' <summary>
    ''' Edits the two log locations of the schema. On OK both are copied back and the schema is
    ''' marked as changed.
    ''' </summary>
    Private Sub ErrorLogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ErrorLogsToolStripMenuItem.Click
        Dim err_logs As FormErrorLogs
        If _schema Is Nothing Then
            ErrorLogsToolStripMenuItem.Enabled = False
            Exit Sub
        End If
        err_logs = New FormErrorLogs(_schema)

        err_logs.ShowDialog()
        If err_logs.DialogResult = Windows.Forms.DialogResult.OK AndAlso _schema IsNot Nothing Then
            _schema.DataErrorsLog = err_logs.DataLog
            _schema.ExecutionLog = err_logs.ExecutionLog
            SchemaChanged(True)
        End If
    End Sub


    ''' <summary>
    ''' Enables or disables everything that needs an open schema. The tree is hidden, not just
    ''' disabled, when state is False.
    ''' </summary>
    Private Sub SchemaIsOpen(ByVal state As Boolean)
        treeSourceDefinitions.Visible = state
        pnlLists.Enabled = state
        ErrorLogsToolStripMenuItem.Enabled = state
        OptionsToolStripMenuItem.Enabled = state
        menuItemEditLinks.Enabled = state
        CloseToolStripMenuItem.Enabled = state
        btnOpenInBrowser.Enabled = state
        btnRunChecks.Enabled = state
        btnTransformationSettings.Enabled = state
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim form As New FormAbout
        form.ShowDialog()
    End Sub

    Private Sub frmMain_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ChangeControlSizes()
    End Sub

    ''' <summary>
    ''' Lays out the panels from the form size. For example, a form 600 px high with an 80 px error
    ''' panel showing gives a list panel of 600 − 120 − 80 = 400 px, with the error panel placed 10
    ''' px below it.
    ''' </summary>
    Private Sub ChangeControlSizes()
        pnlLists.Height = Me.Height - 120
        If pnlErrMessage.Visible Then pnlLists.Height -= pnlErrMessage.Height
        pnlErrMessage.Width = Me.Width - 30
        pnlErrMessage.Top = pnlLists.Bottom + 10
    End Sub


    Private Sub mFileSetFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fbDialog.SelectedPath = _schema.Path
        If fbDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            _schema.Path = fbDialog.SelectedPath
        End If
    End Sub

    Private Sub btnCloseMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseMessage.Click
        HideErrorMessage()
    End Sub

    Private Sub HideErrorMessage()
        pnlErrMessage.Visible = False
        txtErrMessage.Text = Nothing
        ChangeControlSizes()
    End Sub
    Private Sub ShowErrorMessage(ByVal msg As String)
        If Me.InvokeRequired Then Exit Sub
        pnlErrMessage.Visible = True
        txtErrMessage.Text = msg
        ChangeControlSizes()
    End Sub

    ''' <summary>
    ''' Builds one message from the exception and all of its inner exceptions, one per line. An
    ''' outer "A" wrapping an inner "B" shows the heading line followed by "A" and then "B".
    ''' </summary>
    Private Sub ShowErrorMessage(ByVal ex As Exception)
        Dim msg As String = "Process failed due to errors:"
        Dim next_ex As Exception = ex
        While Not next_ex Is Nothing
            msg += vbCrLf & next_ex.Message
            next_ex = next_ex.InnerException
        End While
        ShowErrorMessage(msg)
    End Sub

    ''' <summary>
    ''' Recursive form of the exception chain. Each level appends its message and recurses on the
    ''' inner exception, and the text is shown once the chain reaches Nothing.
    ''' </summary>
    Private Sub ShowErrorMessage(ByVal ex As Exception, ByVal msg As String)
        If ex Is Nothing Then
            ShowErrorMessage(msg)
        Else
            msg += vbCrLf & ex.Message
            ShowErrorMessage(ex.InnerException, msg)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the text box 30 px narrower than its panel, with the close button placed at its right
    ''' edge.
    ''' </summary>
    Private Sub pnlErrMessage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlErrMessage.Resize
        txtErrMessage.Width = pnlErrMessage.Width - 30
        btnCloseMessage.Left = txtErrMessage.Right
    End Sub

    ''' <summary>
    ''' Edits where the transformation is taken from. The Custom option changes only the location
    ''' text, while Online and Offline change only the location type.
    ''' </summary>
    Private Sub btnTransformationSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransformationSettings.Click
        Dim form As New FormTransformationSettings(_schema.TransformationLocationType, _schema.TransformationLocation)
        If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            If form.rbtCustom.Checked Then
                _schema.TransformationLocation = form.txtCustomURI.Text
            ElseIf form.rbtOnline.Checked Then
                _schema.TransformationLocationType = XsltLocation.Online
            ElseIf form.rbtOffline.Checked Then
                _schema.TransformationLocationType = XsltLocation.Home
            End If
            SchemaChanged(True)
        End If

    End Sub

    ''' <summary>
    ''' The connections window is modeless. When it closes, the schema is marked as changed whether
    ''' or not anything was edited.
    ''' </summary>
    Private Sub menuConnections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuConnections.Click
        If _schema Is Nothing Then
            menuConnections.Enabled = False
            Exit Sub
        End If
        Dim Connections As New ConnectionsForm(_schema.Connections)
        AddHandler Connections.FormClosed, Sub() SchemaChanged(True)
        Connections.Show(Me)
    End Sub

    ''' <summary>
    ''' Works like the connections menu, but for the schema's template files.
    ''' </summary>
    Private Sub menuTemplateFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuTemplateFiles.Click
        If _schema Is Nothing Then
            menuTemplateFiles.Enabled = False
            Exit Sub
        End If
        Dim Templates As New TemplatesForm(_schema.Templates)
        AddHandler Templates.FormClosed, Sub() SchemaChanged(True)
        Templates.Show(Me)
    End Sub

    Private Sub mHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mHelp.Click
        System.Diagnostics.Process.Start(My.Settings.ProjectWebsite & "help/index.html?piwik_campaign=application-help")
    End Sub

    Private Sub LogABugToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogABugToolStripMenuItem.Click
        System.Diagnostics.Process.Start("https://sourceforge.net/tracker/?group_id=244764&atid=1126020")
    End Sub

    Private Sub MakeAFeatureRequestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakeAFeatureRequestToolStripMenuItem.Click
        System.Diagnostics.Process.Start("https://sourceforge.net/tracker/?group_id=244764&atid=1126021")
    End Sub

    Private Sub VisitForumToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisitForumToolStripMenuItem.Click
        System.Diagnostics.Process.Start(My.Settings.ProjectWebsite & "forum/index.php?piwik_campaign=application-forum")
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' The application exits only if the schema could be closed, which means no cancel and no
        ' failed save.
        If CloseSchema() Then Application.Exit()
    End Sub


    Private isFirstTime As Boolean = True
    Private _previous_file_moved_index As Integer = -1
    Private _previous_column_moved_index As Integer = -1


    ''' <summary>
    ''' Ends the quiet period, so the next change to the schema file can prompt again. It only
    ''' resets a flag, so it does not need the UI thread.
    ''' </summary>
    Private Sub fileWatcherWaitTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles fileWatcherWaitTimer.Elapsed
        fileWatcherWaitTimer.Stop()
        Me.isFirstTime = True
    End Sub

    ''' <summary>
    ''' The debounce timer and watcher used by fileWatcher_Changed. Both are declared WithEvents, so
    ''' their handlers stay attached when TurnOnFileWatcher creates them.
    ''' </summary>
    Private WithEvents fileWatcherWaitTimer As System.Timers.Timer
    Private WithEvents fileWatcher As IO.FileSystemWatcher

    ''' <summary>
    ''' Runs when the watched schema file changes size on disk. The first event prompts the user to
    ''' reload and starts the timer; events before the timer elapses are ignored, so one save by
    ''' another program produces a single prompt.
    ''' </summary>
    Private Sub fileWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fileWatcher.Changed
        If Me.InvokeRequired Then
            Dim args() As Object = New Object() {sender, e}
            Try
                ' Watcher events arrive on a worker thread, so the handler re-invokes itself on
                ' the UI thread before touching the form.
                Me.Invoke(New EventHandler(Of IO.FileSystemEventArgs)(AddressOf fileWatcher_Changed), args)
            Catch ex As Exception
                ShowErrorMessage(ex.Message)
            End Try
            Exit Sub
        End If
        If _schema Is Nothing Then Exit Sub
        ' Only changes to the open schema's own path count, and only while isFirstTime is set.
        If e.FullPath = _schema.SchemaPath AndAlso Me.isFirstTime Then
            Me.isFirstTime = False
            Me.fileWatcherWaitTimer.Start()
            Dim ans As MsgBoxResult = MsgBox("Current schema was modified outside of the Flat File Checker. Do you want to relaod the file?", MsgBoxStyle.YesNo)
            If ans = MsgBoxResult.Yes Then
                ' Because _schema is declared WithEvents, assigning the reloaded schema moves the
                ' form's event handlers over to the new object. Save is disabled because the
                ' reloaded schema matches the file on disk.
                _schema = New FlatFileSchema(_schema.SchemaPath)
                PopulateControls()
                SchemaChanged(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates a new column in the selected source from the copied column's XML and opens it for
    ''' editing first. Nothing is added if the user cancels.
    ''' </summary>
    Private Sub mFilesPasteField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mFilePasteField.Click, menuItemPasteFieldToSourceFile.Click
        If Not TypeOf treeSourceDefinitions.SelectedNode Is DataSourceNode Then Exit Sub
        Dim node As DataSourceNode = CType(treeSourceDefinitions.SelectedNode, DataSourceNode)
        If node Is Nothing OrElse _column_copy Is Nothing Then Exit Sub
        Dim sheet As DataSource = node.Source
        ' The name is overwritten on the stored copy node itself, so later pastes also start from
        ' this placeholder name.
        _column_copy.Attributes("Name").Value = "<Column Copy>"
        Dim dc As DataColumn = DataColumnCreator.Create(sheet, _column_copy)
        Dim frm As New ColumnForm(dc)
        frm.ShowDialog(Me)
        If frm.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

        dc = frm.Column
        sheet.AddColumn(dc)
        ' A column with a positive data index is inserted at that position among the source's
        ' child nodes; otherwise it is appended at the end.
        If dc.IndexInData > 0 Then
            node.Nodes.Insert(dc.IndexInData, New DataColumnNode(dc))
        Else
            node.Nodes.Add(New DataColumnNode(dc))
        End If
        SchemaChanged(True)

    End Sub

    ''' <summary>
    ''' Keeps an XML snapshot of the selected column. Later edits to the original do not change what
    ''' gets pasted.
    ''' </summary>
    Private Sub mColumnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mColumnCopy.Click, menuItemCopyField.Click
        Dim node As DataColumnNode = TryCast(treeSourceDefinitions.SelectedNode, DataColumnNode)
        If node Is Nothing Then
            ShowErrorMessage("Please select field that you want to copy.")
            Return
        End If
        _column_copy = node.Column.GetNode()

    End Sub


    ''' <summary>
    ''' Duplicates the selected source from its XML. The alias is replaced with a placeholder, and
    ''' the copy is rebuilt against the same schema and opened in the matching editor.
    ''' </summary>
    Private Sub mFilesCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mFileCopy.Click, menuItemCopySourceFile.Click
        If treeSourceDefinitions.SelectedNode Is Nothing Then Exit Sub
        Dim node As DataSourceNode = TryCast(treeSourceDefinitions.SelectedNode, DataSourceNode)
        If node Is Nothing Then Exit Sub
        ' The copy is made from the source's XML node, so the editor works on a new object rather
        ' than on the original source.
        _source_copy = CType(node.Source, IHasXmlNode).GetNode()
        Dim df As DataSource
        Dim sourceForm As Form
        Select Case node.Source.SourceType
            Case SourceType.FlatFile
                _source_copy.Attributes("Alias").Value = "<File Copy>"
                Dim f As FlatFile = FlatFileCreator.Create(_source_copy, _schema)
                df = f
                sourceForm = New FileForm(f)
            Case SourceType.Database
                _source_copy.Attributes("Alias").Value = "<Source Copy>"
                df = DataSourceCreator.Create(_source_copy, _schema)
                sourceForm = New OleDbSourceForm(CType(df, OleDbDataSource))
            Case Else
                Exit Sub
        End Select
        sourceForm.ShowDialog(Me)
        ' Only an OK result adds the duplicate to the schema. The tree is rebuilt either way, but
        ' the schema is marked as changed only after an OK.
        If sourceForm.DialogResult = Windows.Forms.DialogResult.OK Then _schema.AddDataSource(CType(sourceForm, IDataSourceForm).Datasource)
        PopulateControls()
        If sourceForm.DialogResult = Windows.Forms.DialogResult.OK Then SchemaChanged(True)

    End Sub

    ''' <summary>
    ''' Edits the schema's global constants. An OK result marks the schema as changed.
    ''' </summary>
    Private Sub menuGlobalVariables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuGlobalVariables.Click
        Dim frm As New frmGlobalConstants(_schema)
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SchemaChanged(True)

    End Sub

    Private Sub DonateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DonateToolStripMenuItem.Click
        System.Diagnostics.Process.Start(My.Settings.ProjectWebsite & "donate.html?piwik_campaign=application-donate")
    End Sub

    ''' <summary>
    ''' Adds a calculated column to the selected source. A source node must be selected; when a
    ''' column node is selected, the handler does nothing.
    ''' </summary>
    Private Sub menuColumnAddCalculatedField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuColumnAddCalculatedField.Click, menuItemAddCalculatedField.Click, mFilesAddFieldCalculated.Click

        Select Case GetNodeType(treeSourceDefinitions.SelectedNode)
            Case nodeType.None : Return
            Case nodeType.Column
            Case nodeType.Source
                Dim node As DataSourceNode = CType(treeSourceDefinitions.SelectedNode, DataSourceNode)
                ' The new column starts with a placeholder name and an empty expression, which the
                ' user fills in through ColumnForm.
                Dim calculatedCol As New ExpressionColumn(node.Source, "<Column Name>", "")
                Dim frm As New ColumnForm(calculatedCol)
                frm.ShowDialog(Me)

                If frm.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

                calculatedCol = CType(frm.Column, ExpressionColumn)
                ' Calculated columns go in through AddExpression, not AddColumn, and are appended
                ' at the end of the source's tree node.
                node.Source.AddExpression(calculatedCol)
                node.Nodes.Add(New DataColumnNode(calculatedCol))
                SchemaChanged(True)
        End Select

    End Sub

    ''' <summary>
    ''' Adds an ordinary column to the selected source through ColumnForm. The tree node is appended
    ''' to match what the dialog produced, and nothing happens on cancel.
    ''' </summary>
    Private Sub menuAddFileField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuColumnAddFileField.Click, menuItemAddField.Click, mFilesAddFieldDefault.Click
        If Not TypeOf treeSourceDefinitions.SelectedNode Is DataSourceNode Then Exit Sub
        Dim node As DataSourceNode = CType(treeSourceDefinitions.SelectedNode, DataSourceNode)
        If node Is Nothing Then Exit Sub
        Dim sheet As DataSource = node.Source
        Dim frm As New ColumnForm(sheet)
        frm.ShowDialog(Me)
        If frm.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim dc As DataColumn = frm.Column
        node.Nodes.Add(New DataColumnNode(dc))
        sheet.AddColumn(dc)
        SchemaChanged(True)
    End Sub


    ''' <summary>
    ''' Edits the schema's thesauruses. An OK result marks the schema as changed.
    ''' </summary>
    Private Sub menySynonyms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menySynonyms.Click
        Dim syn_form As New ThesaurusesForm(_schema)
        If syn_form.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SchemaChanged(True)
    End Sub

    Private Sub mFilePreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mFilePreview.Click
        Dim node As DataSourceNode = TryCast(treeSourceDefinitions.SelectedNode, DataSourceNode)
        If node Is Nothing Then Exit Sub
        Dim source As DataSource = node.Source
        ' The column count is taken before the preview opens, so a change in count afterwards
        ' shows that the preview removed columns.
        Dim columns As Integer = source.AllColumns.Count
        Dim frm As New PreviewDataForm(source)
        frm.ShowDialog(Me)
        ' A column deleted in the preview is gone from the schema and the tree too.
        If source.AllColumns.Count <> columns Then
            PopulateControls()
            SchemaChanged(True)
        End If

    End Sub

    Private Sub lstFiles_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub


    Private Sub menuLatestVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuLatestVersion.Click
        'Open up the project webpage
        System.Diagnostics.Process.Start("https://sourceforge.net/projects/flafi/")

    End Sub

    ''' <summary>
    ''' Asks for the default folder of the schema's files. The prompt is pre-filled with the current
    ''' Path, or with SchemaPath when Path is empty.
    ''' </summary>
    Private Sub DefaultPathToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultPathToolStripMenuItem.Click
        Dim path As String
        'If default path is empty then use schema path
        If String.IsNullOrEmpty(_schema.Path) Then
            path = _schema.SchemaPath
        Else
            path = _schema.Path
        End If

        path = InputBox("Provide default path for schema files:", "Default Path", path)

        ' An answer equal to the current Path or to SchemaPath counts as no change, so nothing is
        ' set and the schema stays unmodified.
        If path = _schema.Path OrElse path = _schema.SchemaPath Then Exit Sub
        _schema.Path = path
        SchemaChanged(True)
    End Sub



    ''' <summary>
    ''' Same add flow as for flat files, but with the database source dialog.
    ''' </summary>
    Private Sub AddDbTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDbTableToolStripMenuItem.Click
        AddDataSource(SourceType.Database)
    End Sub

    Private Sub treeSourceDefinitions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeSourceDefinitions.Resize
        RoundControl(treeSourceDefinitions)
    End Sub

    Private Sub treeSourceDefinitions_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeSourceDefinitions.AfterSelect

    End Sub

End Class
