<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.menFiles = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mFileAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDbTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFileCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFileDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFileEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFilePreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFilesSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mFilesAddField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFilesAddFieldDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFilesAddFieldCalculated = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFilePasteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mFilesSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.eLog = New System.Diagnostics.EventLog()
        Me.menColumns = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mColumnAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuColumnAddFileField = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuColumnAddCalculatedField = New System.Windows.Forms.ToolStripMenuItem()
        Me.mColumnEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mColumnDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mColumnCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDefinitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menRecentItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuConnections = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuGlobalVariables = New System.Windows.Forms.ToolStripMenuItem()
        Me.menySynonyms = New System.Windows.Forms.ToolStripMenuItem()
        Me.DefaultPathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTemplateFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnTransformationSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.menMain = New System.Windows.Forms.MenuStrip()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemAddSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemEditSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemDeleteSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuItemCopySourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemPasteSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuItemPasteFieldToSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileFieldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemAddField = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemAddCalculatedField = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemEditField = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemDeleteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuItemCopyField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuItemEditLinks = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogABugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakeAFeatureRequestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisitForumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DonateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuLatestVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.fbDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.toolMain = New System.Windows.Forms.ToolStrip()
        Me.btnNewSchema = New System.Windows.Forms.ToolStripButton()
        Me.btnOpen = New System.Windows.Forms.ToolStripButton()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRunChecks = New System.Windows.Forms.ToolStripButton()
        Me.btnStopCheck = New System.Windows.Forms.ToolStripButton()
        Me.btnErrorLog = New System.Windows.Forms.ToolStripButton()
        Me.btnOpenInBrowser = New System.Windows.Forms.ToolStripButton()
        Me.barBottom = New System.Windows.Forms.StatusStrip()
        Me.stChecksProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblFileInProcess = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblChecksComplete = New System.Windows.Forms.ToolStripStatusLabel()
        Me.bgrValidationProcess = New System.ComponentModel.BackgroundWorker()
        Me.tipColumns = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtErrMessage = New System.Windows.Forms.TextBox()
        Me.pnlLists = New System.Windows.Forms.SplitContainer()
        Me.txtDragDropHelp = New System.Windows.Forms.TextBox()
        Me.treeSourceDefinitions = New System.Windows.Forms.TreeView()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlErrMessage = New System.Windows.Forms.Panel()
        Me.btnCloseMessage = New System.Windows.Forms.Button()
        Me.B = New System.Windows.Forms.ToolStripMenuItem()
        Me.ttFiles = New System.Windows.Forms.ToolTip(Me.components)
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.RulesTreeControl = New FlatFileChecker.RulesTreeControl()
        Me.menFiles.SuspendLayout()
        CType(Me.eLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menColumns.SuspendLayout()
        Me.menMain.SuspendLayout()
        Me.toolMain.SuspendLayout()
        Me.barBottom.SuspendLayout()
        CType(Me.pnlLists, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLists.Panel1.SuspendLayout()
        Me.pnlLists.Panel2.SuspendLayout()
        Me.pnlLists.SuspendLayout()
        Me.pnlErrMessage.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'menFiles
        '
        Me.menFiles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mFileAdd, Me.AddDbTableToolStripMenuItem, Me.mFileCopy, Me.mFileDelete, Me.mFileEdit, Me.mFilePreview, Me.mFilesSeparator1, Me.mFilesAddField, Me.mFilePasteField, Me.mFilesSeparator2})
        Me.menFiles.Name = "ContextMenuStrip1"
        Me.menFiles.Size = New System.Drawing.Size(147, 192)
        Me.menFiles.Text = "Add"
        '
        'mFileAdd
        '
        Me.mFileAdd.Image = CType(resources.GetObject("mFileAdd.Image"), System.Drawing.Image)
        Me.mFileAdd.Name = "mFileAdd"
        Me.mFileAdd.ShortcutKeyDisplayString = ""
        Me.mFileAdd.Size = New System.Drawing.Size(146, 22)
        Me.mFileAdd.Text = "Add File"
        '
        'AddDbTableToolStripMenuItem
        '
        Me.AddDbTableToolStripMenuItem.Name = "AddDbTableToolStripMenuItem"
        Me.AddDbTableToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.AddDbTableToolStripMenuItem.Text = "Add Db Table"
        '
        'mFileCopy
        '
        Me.mFileCopy.Image = CType(resources.GetObject("mFileCopy.Image"), System.Drawing.Image)
        Me.mFileCopy.Name = "mFileCopy"
        Me.mFileCopy.Size = New System.Drawing.Size(146, 22)
        Me.mFileCopy.Text = "Copy"
        '
        'mFileDelete
        '
        Me.mFileDelete.AccessibleName = "Delete"
        Me.mFileDelete.Image = CType(resources.GetObject("mFileDelete.Image"), System.Drawing.Image)
        Me.mFileDelete.Name = "mFileDelete"
        Me.mFileDelete.ShowShortcutKeys = False
        Me.mFileDelete.Size = New System.Drawing.Size(146, 22)
        Me.mFileDelete.Text = "Delete"
        Me.mFileDelete.ToolTipText = "Don't check this file"
        '
        'mFileEdit
        '
        Me.mFileEdit.Name = "mFileEdit"
        Me.mFileEdit.Size = New System.Drawing.Size(146, 22)
        Me.mFileEdit.Text = "Edit"
        '
        'mFilePreview
        '
        Me.mFilePreview.Name = "mFilePreview"
        Me.mFilePreview.Size = New System.Drawing.Size(146, 22)
        Me.mFilePreview.Text = "Preview"
        '
        'mFilesSeparator1
        '
        Me.mFilesSeparator1.Name = "mFilesSeparator1"
        Me.mFilesSeparator1.Size = New System.Drawing.Size(143, 6)
        '
        'mFilesAddField
        '
        Me.mFilesAddField.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mFilesAddFieldDefault, Me.mFilesAddFieldCalculated})
        Me.mFilesAddField.Image = CType(resources.GetObject("mFilesAddField.Image"), System.Drawing.Image)
        Me.mFilesAddField.Name = "mFilesAddField"
        Me.mFilesAddField.Size = New System.Drawing.Size(146, 22)
        Me.mFilesAddField.Text = "Add"
        '
        'mFilesAddFieldDefault
        '
        Me.mFilesAddFieldDefault.Image = My.Resources.Resources.source_column
        Me.mFilesAddFieldDefault.Name = "mFilesAddFieldDefault"
        Me.mFilesAddFieldDefault.Size = New System.Drawing.Size(158, 22)
        Me.mFilesAddFieldDefault.Text = "Field"
        '
        'mFilesAddFieldCalculated
        '
        Me.mFilesAddFieldCalculated.Image = My.Resources.Resources.calculated_field
        Me.mFilesAddFieldCalculated.Name = "mFilesAddFieldCalculated"
        Me.mFilesAddFieldCalculated.Size = New System.Drawing.Size(158, 22)
        Me.mFilesAddFieldCalculated.Text = "Calculated Field"
        '
        'mFilePasteField
        '
        Me.mFilePasteField.Image = CType(resources.GetObject("mFilePasteField.Image"), System.Drawing.Image)
        Me.mFilePasteField.Name = "mFilePasteField"
        Me.mFilePasteField.Size = New System.Drawing.Size(146, 22)
        Me.mFilePasteField.Text = "Paste Field"
        '
        'mFilesSeparator2
        '
        Me.mFilesSeparator2.Name = "mFilesSeparator2"
        Me.mFilesSeparator2.Size = New System.Drawing.Size(143, 6)
        '
        'eLog
        '
        Me.eLog.SynchronizingObject = Me
        '
        'menColumns
        '
        Me.menColumns.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mColumnAdd, Me.mColumnEdit, Me.mColumnDelete, Me.ToolStripSeparator9, Me.mColumnCopy})
        Me.menColumns.Name = "menColumns"
        Me.menColumns.Size = New System.Drawing.Size(108, 98)
        '
        'mColumnAdd
        '
        Me.mColumnAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuColumnAddFileField, Me.menuColumnAddCalculatedField})
        Me.mColumnAdd.Image = CType(resources.GetObject("mColumnAdd.Image"), System.Drawing.Image)
        Me.mColumnAdd.Name = "mColumnAdd"
        Me.mColumnAdd.Size = New System.Drawing.Size(107, 22)
        Me.mColumnAdd.Text = "Add "
        '
        'menuColumnAddFileField
        '
        Me.menuColumnAddFileField.Image = My.Resources.Resources.source_column
        Me.menuColumnAddFileField.Name = "menuColumnAddFileField"
        Me.menuColumnAddFileField.Size = New System.Drawing.Size(158, 22)
        Me.menuColumnAddFileField.Text = "Field"
        '
        'menuColumnAddCalculatedField
        '
        Me.menuColumnAddCalculatedField.Image = My.Resources.Resources.calculated_field
        Me.menuColumnAddCalculatedField.Name = "menuColumnAddCalculatedField"
        Me.menuColumnAddCalculatedField.Size = New System.Drawing.Size(158, 22)
        Me.menuColumnAddCalculatedField.Text = "Calculated Field"
        '
        'mColumnEdit
        '
        Me.mColumnEdit.Name = "mColumnEdit"
        Me.mColumnEdit.Size = New System.Drawing.Size(107, 22)
        Me.mColumnEdit.Text = "Edit"
        '
        'mColumnDelete
        '
        Me.mColumnDelete.Image = CType(resources.GetObject("mColumnDelete.Image"), System.Drawing.Image)
        Me.mColumnDelete.Name = "mColumnDelete"
        Me.mColumnDelete.Size = New System.Drawing.Size(107, 22)
        Me.mColumnDelete.Text = "Delete"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(104, 6)
        '
        'mColumnCopy
        '
        Me.mColumnCopy.Image = CType(resources.GetObject("mColumnCopy.Image"), System.Drawing.Image)
        Me.mColumnCopy.Name = "mColumnCopy"
        Me.mColumnCopy.Size = New System.Drawing.Size(107, 22)
        Me.mColumnCopy.Text = "Copy"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenDefinitionToolStripMenuItem, Me.CloseToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator2, Me.menRecentItems, Me.ToolStripSeparator4, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'OpenDefinitionToolStripMenuItem
        '
        Me.OpenDefinitionToolStripMenuItem.Image = CType(resources.GetObject("OpenDefinitionToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenDefinitionToolStripMenuItem.Name = "OpenDefinitionToolStripMenuItem"
        Me.OpenDefinitionToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenDefinitionToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.OpenDefinitionToolStripMenuItem.Text = "Open"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Enabled = False
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Enabled = False
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save as..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(157, 6)
        '
        'menRecentItems
        '
        Me.menRecentItems.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menRecentItems.Name = "menRecentItems"
        Me.menRecentItems.Size = New System.Drawing.Size(160, 22)
        Me.menRecentItems.Text = "Recent Schemas"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(157, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ErrorLogsToolStripMenuItem, Me.menuConnections, Me.menuGlobalVariables, Me.menySynonyms, Me.DefaultPathToolStripMenuItem, Me.menuTemplateFiles, Me.btnTransformationSettings})
        Me.OptionsToolStripMenuItem.Enabled = False
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Schema"
        Me.OptionsToolStripMenuItem.ToolTipText = "Change Schema Settings"
        '
        'ErrorLogsToolStripMenuItem
        '
        Me.ErrorLogsToolStripMenuItem.Enabled = False
        Me.ErrorLogsToolStripMenuItem.Image = CType(resources.GetObject("ErrorLogsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ErrorLogsToolStripMenuItem.Name = "ErrorLogsToolStripMenuItem"
        Me.ErrorLogsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ErrorLogsToolStripMenuItem.Text = "Error Logs"
        '
        'menuConnections
        '
        Me.menuConnections.Image = CType(resources.GetObject("menuConnections.Image"), System.Drawing.Image)
        Me.menuConnections.Name = "menuConnections"
        Me.menuConnections.Size = New System.Drawing.Size(185, 22)
        Me.menuConnections.Text = "Connections"
        '
        'menuGlobalVariables
        '
        Me.menuGlobalVariables.Name = "menuGlobalVariables"
        Me.menuGlobalVariables.Size = New System.Drawing.Size(185, 22)
        Me.menuGlobalVariables.Text = "Global Variables"
        '
        'menySynonyms
        '
        Me.menySynonyms.Name = "menySynonyms"
        Me.menySynonyms.Size = New System.Drawing.Size(185, 22)
        Me.menySynonyms.Text = "Thesauruses"
        '
        'DefaultPathToolStripMenuItem
        '
        Me.DefaultPathToolStripMenuItem.Name = "DefaultPathToolStripMenuItem"
        Me.DefaultPathToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DefaultPathToolStripMenuItem.Text = "Default Path"
        '
        'menuTemplateFiles
        '
        Me.menuTemplateFiles.Name = "menuTemplateFiles"
        Me.menuTemplateFiles.Size = New System.Drawing.Size(185, 22)
        Me.menuTemplateFiles.Text = "Database Templates"
        '
        'btnTransformationSettings
        '
        Me.btnTransformationSettings.Enabled = False
        Me.btnTransformationSettings.Name = "btnTransformationSettings"
        Me.btnTransformationSettings.Size = New System.Drawing.Size(185, 22)
        Me.btnTransformationSettings.Text = "XSLT Transformation"
        '
        'menMain
        '
        Me.menMain.AutoSize = False
        Me.menMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.DonateToolStripMenuItem, Me.menuLatestVersion})
        Me.menMain.Location = New System.Drawing.Point(0, 0)
        Me.menMain.Name = "menMain"
        Me.menMain.Size = New System.Drawing.Size(664, 24)
        Me.menMain.TabIndex = 9
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceFileToolStripMenuItem, Me.FileFieldToolStripMenuItem, Me.ToolStripSeparator5, Me.menuItemEditLinks})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'SourceFileToolStripMenuItem
        '
        Me.SourceFileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemAddSourceFile, Me.menuItemEditSourceFile, Me.menuItemDeleteSourceFile, Me.ToolStripSeparator7, Me.menuItemCopySourceFile, Me.menuItemPasteSourceFile, Me.ToolStripSeparator6, Me.menuItemPasteFieldToSourceFile})
        Me.SourceFileToolStripMenuItem.Name = "SourceFileToolStripMenuItem"
        Me.SourceFileToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.SourceFileToolStripMenuItem.Text = "Source File"
        '
        'menuItemAddSourceFile
        '
        Me.menuItemAddSourceFile.Name = "menuItemAddSourceFile"
        Me.menuItemAddSourceFile.Size = New System.Drawing.Size(130, 22)
        Me.menuItemAddSourceFile.Text = "Add"
        '
        'menuItemEditSourceFile
        '
        Me.menuItemEditSourceFile.Name = "menuItemEditSourceFile"
        Me.menuItemEditSourceFile.Size = New System.Drawing.Size(130, 22)
        Me.menuItemEditSourceFile.Text = "Edit"
        '
        'menuItemDeleteSourceFile
        '
        Me.menuItemDeleteSourceFile.Name = "menuItemDeleteSourceFile"
        Me.menuItemDeleteSourceFile.Size = New System.Drawing.Size(130, 22)
        Me.menuItemDeleteSourceFile.Text = "Delete"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(127, 6)
        '
        'menuItemCopySourceFile
        '
        Me.menuItemCopySourceFile.Name = "menuItemCopySourceFile"
        Me.menuItemCopySourceFile.Size = New System.Drawing.Size(130, 22)
        Me.menuItemCopySourceFile.Text = "Copy"
        '
        'menuItemPasteSourceFile
        '
        Me.menuItemPasteSourceFile.Name = "menuItemPasteSourceFile"
        Me.menuItemPasteSourceFile.Size = New System.Drawing.Size(130, 22)
        Me.menuItemPasteSourceFile.Text = "Paste"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(127, 6)
        '
        'menuItemPasteFieldToSourceFile
        '
        Me.menuItemPasteFieldToSourceFile.Name = "menuItemPasteFieldToSourceFile"
        Me.menuItemPasteFieldToSourceFile.Size = New System.Drawing.Size(130, 22)
        Me.menuItemPasteFieldToSourceFile.Text = "Paste Field"
        '
        'FileFieldToolStripMenuItem
        '
        Me.FileFieldToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemAddField, Me.menuItemAddCalculatedField, Me.menuItemEditField, Me.menuItemDeleteField, Me.ToolStripSeparator8, Me.menuItemCopyField})
        Me.FileFieldToolStripMenuItem.Name = "FileFieldToolStripMenuItem"
        Me.FileFieldToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.FileFieldToolStripMenuItem.Text = "Source Field"
        '
        'menuItemAddField
        '
        Me.menuItemAddField.Name = "menuItemAddField"
        Me.menuItemAddField.Size = New System.Drawing.Size(183, 22)
        Me.menuItemAddField.Text = "Add"
        '
        'menuItemAddCalculatedField
        '
        Me.menuItemAddCalculatedField.Name = "menuItemAddCalculatedField"
        Me.menuItemAddCalculatedField.Size = New System.Drawing.Size(183, 22)
        Me.menuItemAddCalculatedField.Text = "Add Calculated Field"
        '
        'menuItemEditField
        '
        Me.menuItemEditField.Name = "menuItemEditField"
        Me.menuItemEditField.Size = New System.Drawing.Size(183, 22)
        Me.menuItemEditField.Text = "Edit"
        '
        'menuItemDeleteField
        '
        Me.menuItemDeleteField.Name = "menuItemDeleteField"
        Me.menuItemDeleteField.Size = New System.Drawing.Size(183, 22)
        Me.menuItemDeleteField.Text = "Delete"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(180, 6)
        '
        'menuItemCopyField
        '
        Me.menuItemCopyField.Name = "menuItemCopyField"
        Me.menuItemCopyField.Size = New System.Drawing.Size(183, 22)
        Me.menuItemCopyField.Text = "Copy"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(135, 6)
        '
        'menuItemEditLinks
        '
        Me.menuItemEditLinks.Enabled = False
        Me.menuItemEditLinks.Name = "menuItemEditLinks"
        Me.menuItemEditLinks.Size = New System.Drawing.Size(138, 22)
        Me.menuItemEditLinks.Text = "Links"
        Me.menuItemEditLinks.ToolTipText = "Relational Links Between Files "
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.mHelp, Me.LogABugToolStripMenuItem, Me.MakeAFeatureRequestToolStripMenuItem, Me.VisitForumToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        Me.HelpToolStripMenuItem.ToolTipText = "Help Menu"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.AboutToolStripMenuItem.Text = "About Flat File Checker"
        '
        'mHelp
        '
        Me.mHelp.Image = CType(resources.GetObject("mHelp.Image"), System.Drawing.Image)
        Me.mHelp.Name = "mHelp"
        Me.mHelp.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.mHelp.Size = New System.Drawing.Size(196, 22)
        Me.mHelp.Text = "On-line help"
        '
        'LogABugToolStripMenuItem
        '
        Me.LogABugToolStripMenuItem.Name = "LogABugToolStripMenuItem"
        Me.LogABugToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.LogABugToolStripMenuItem.Text = "Log a bug"
        '
        'MakeAFeatureRequestToolStripMenuItem
        '
        Me.MakeAFeatureRequestToolStripMenuItem.Name = "MakeAFeatureRequestToolStripMenuItem"
        Me.MakeAFeatureRequestToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.MakeAFeatureRequestToolStripMenuItem.Text = "Make a feature request"
        '
        'VisitForumToolStripMenuItem
        '
        Me.VisitForumToolStripMenuItem.Name = "VisitForumToolStripMenuItem"
        Me.VisitForumToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.VisitForumToolStripMenuItem.Text = "Visit Forum"
        '
        'DonateToolStripMenuItem
        '
        Me.DonateToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.DonateToolStripMenuItem.ForeColor = System.Drawing.Color.Navy
        Me.DonateToolStripMenuItem.Name = "DonateToolStripMenuItem"
        Me.DonateToolStripMenuItem.Size = New System.Drawing.Size(76, 20)
        Me.DonateToolStripMenuItem.Text = "Contribute"
        '
        'menuLatestVersion
        '
        Me.menuLatestVersion.ForeColor = System.Drawing.Color.Navy
        Me.menuLatestVersion.Name = "menuLatestVersion"
        Me.menuLatestVersion.Size = New System.Drawing.Size(92, 20)
        Me.menuLatestVersion.Text = "Latest Version"
        Me.menuLatestVersion.Visible = False
        '
        'toolMain
        '
        Me.toolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNewSchema, Me.btnOpen, Me.btnSave, Me.ToolStripSeparator1, Me.btnRunChecks, Me.btnStopCheck, Me.btnErrorLog, Me.btnOpenInBrowser})
        Me.toolMain.Location = New System.Drawing.Point(0, 24)
        Me.toolMain.Name = "toolMain"
        Me.toolMain.Size = New System.Drawing.Size(664, 25)
        Me.toolMain.TabIndex = 0
        Me.toolMain.Text = "Main Buttons"
        '
        'btnNewSchema
        '
        Me.btnNewSchema.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNewSchema.Image = CType(resources.GetObject("btnNewSchema.Image"), System.Drawing.Image)
        Me.btnNewSchema.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewSchema.Name = "btnNewSchema"
        Me.btnNewSchema.Size = New System.Drawing.Size(23, 22)
        Me.btnNewSchema.ToolTipText = "Create New Flat File Schema"
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Image)
        Me.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(23, 22)
        Me.btnOpen.ToolTipText = "Open Schema"
        '
        'btnSave
        '
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSave.Enabled = False
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(23, 22)
        Me.btnSave.ToolTipText = "Save Schema"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnRunChecks
        '
        Me.btnRunChecks.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRunChecks.Image = CType(resources.GetObject("btnRunChecks.Image"), System.Drawing.Image)
        Me.btnRunChecks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRunChecks.Name = "btnRunChecks"
        Me.btnRunChecks.Size = New System.Drawing.Size(23, 22)
        Me.btnRunChecks.Tag = "Run Checks"
        Me.btnRunChecks.Text = "Run Checks"
        Me.btnRunChecks.ToolTipText = "Run Checks"
        '
        'btnStopCheck
        '
        Me.btnStopCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStopCheck.Enabled = False
        Me.btnStopCheck.Image = CType(resources.GetObject("btnStopCheck.Image"), System.Drawing.Image)
        Me.btnStopCheck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnStopCheck.Name = "btnStopCheck"
        Me.btnStopCheck.Size = New System.Drawing.Size(23, 22)
        Me.btnStopCheck.Text = "Stop"
        '
        'btnErrorLog
        '
        Me.btnErrorLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnErrorLog.Enabled = False
        Me.btnErrorLog.Image = CType(resources.GetObject("btnErrorLog.Image"), System.Drawing.Image)
        Me.btnErrorLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnErrorLog.Name = "btnErrorLog"
        Me.btnErrorLog.Size = New System.Drawing.Size(23, 22)
        Me.btnErrorLog.Text = "Show Errors"
        Me.btnErrorLog.ToolTipText = "Show Errors"
        '
        'btnOpenInBrowser
        '
        Me.btnOpenInBrowser.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOpenInBrowser.Image = CType(resources.GetObject("btnOpenInBrowser.Image"), System.Drawing.Image)
        Me.btnOpenInBrowser.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpenInBrowser.Name = "btnOpenInBrowser"
        Me.btnOpenInBrowser.Size = New System.Drawing.Size(23, 22)
        Me.btnOpenInBrowser.Text = "Show Schema in Browser"
        '
        'barBottom
        '
        Me.barBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stChecksProgressBar, Me.lblStatus, Me.LblFileInProcess, Me.lblChecksComplete})
        Me.barBottom.Location = New System.Drawing.Point(0, 365)
        Me.barBottom.Name = "barBottom"
        Me.barBottom.Size = New System.Drawing.Size(664, 22)
        Me.barBottom.TabIndex = 20
        Me.barBottom.Tag = "Status Bar"
        '
        'stChecksProgressBar
        '
        Me.stChecksProgressBar.Name = "stChecksProgressBar"
        Me.stChecksProgressBar.Size = New System.Drawing.Size(100, 16)
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'LblFileInProcess
        '
        Me.LblFileInProcess.Name = "LblFileInProcess"
        Me.LblFileInProcess.Size = New System.Drawing.Size(10, 17)
        Me.LblFileInProcess.Text = " "
        '
        'lblChecksComplete
        '
        Me.lblChecksComplete.Name = "lblChecksComplete"
        Me.lblChecksComplete.Size = New System.Drawing.Size(10, 17)
        Me.lblChecksComplete.Text = " "
        '
        'txtErrMessage
        '
        Me.txtErrMessage.AcceptsReturn = True
        Me.txtErrMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtErrMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtErrMessage.Location = New System.Drawing.Point(3, 3)
        Me.txtErrMessage.Multiline = True
        Me.txtErrMessage.Name = "txtErrMessage"
        Me.txtErrMessage.ReadOnly = True
        Me.txtErrMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrMessage.Size = New System.Drawing.Size(643, 33)
        Me.txtErrMessage.TabIndex = 43
        Me.tipColumns.SetToolTip(Me.txtErrMessage, "Press the button on the right to hide the message")
        '
        'pnlLists
        '
        Me.pnlLists.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLists.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLists.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLists.Location = New System.Drawing.Point(6, 52)
        Me.pnlLists.Name = "pnlLists"
        '
        'pnlLists.Panel1
        '
        Me.pnlLists.Panel1.Controls.Add(Me.txtDragDropHelp)
        Me.pnlLists.Panel1.Controls.Add(Me.treeSourceDefinitions)
        '
        'pnlLists.Panel2
        '
        Me.pnlLists.Panel2.Controls.Add(Me.RulesTreeControl)
        Me.pnlLists.Size = New System.Drawing.Size(644, 256)
        Me.pnlLists.SplitterDistance = 179
        Me.pnlLists.TabIndex = 42
        '
        'txtDragDropHelp
        '
        Me.txtDragDropHelp.AllowDrop = True
        Me.txtDragDropHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDragDropHelp.BackColor = System.Drawing.SystemColors.Window
        Me.txtDragDropHelp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDragDropHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDragDropHelp.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.txtDragDropHelp.Location = New System.Drawing.Point(27, 29)
        Me.txtDragDropHelp.Multiline = True
        Me.txtDragDropHelp.Name = "txtDragDropHelp"
        Me.txtDragDropHelp.ReadOnly = True
        Me.txtDragDropHelp.Size = New System.Drawing.Size(120, 160)
        Me.txtDragDropHelp.TabIndex = 4
        Me.txtDragDropHelp.Text = "drag & drop source or schema file into this area"
        Me.txtDragDropHelp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDragDropHelp.Visible = False
        '
        'treeSourceDefinitions
        '
        Me.treeSourceDefinitions.AllowDrop = True
        Me.treeSourceDefinitions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeSourceDefinitions.ImageIndex = 0
        Me.treeSourceDefinitions.ImageList = Me.imgList
        Me.treeSourceDefinitions.Location = New System.Drawing.Point(4, 3)
        Me.treeSourceDefinitions.Name = "treeSourceDefinitions"
        Me.treeSourceDefinitions.SelectedImageIndex = 0
        Me.treeSourceDefinitions.Size = New System.Drawing.Size(168, 246)
        Me.treeSourceDefinitions.TabIndex = 3
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "blank-20.gif")
        Me.imgList.Images.SetKeyName(1, "ampersand.jpg")
        Me.imgList.Images.SetKeyName(2, "database-simple.ico")
        Me.imgList.Images.SetKeyName(3, "key-t.ico")
        Me.imgList.Images.SetKeyName(4, "not-equal.gif")
        Me.imgList.Images.SetKeyName(5, "or.gif")
        Me.imgList.Images.SetKeyName(6, "Check.gif")
        Me.imgList.Images.SetKeyName(7, "Copy.gif")
        Me.imgList.Images.SetKeyName(8, "Lock.gif")
        Me.imgList.Images.SetKeyName(9, "GreyCircle.gif")
        Me.imgList.Images.SetKeyName(10, "source.bmp")
        Me.imgList.Images.SetKeyName(11, "source_column.bmp")
        Me.imgList.Images.SetKeyName(12, "oledb_source.bmp")
        Me.imgList.Images.SetKeyName(13, "calculated_field.bmp")
        '
        'pnlErrMessage
        '
        Me.pnlErrMessage.Controls.Add(Me.btnCloseMessage)
        Me.pnlErrMessage.Controls.Add(Me.txtErrMessage)
        Me.pnlErrMessage.Location = New System.Drawing.Point(0, 318)
        Me.pnlErrMessage.Name = "pnlErrMessage"
        Me.pnlErrMessage.Size = New System.Drawing.Size(663, 47)
        Me.pnlErrMessage.TabIndex = 45
        Me.pnlErrMessage.Visible = False
        '
        'btnCloseMessage
        '
        Me.btnCloseMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseMessage.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnCloseMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCloseMessage.Image = My.Resources.Resources.close
        Me.btnCloseMessage.Location = New System.Drawing.Point(644, 3)
        Me.btnCloseMessage.Name = "btnCloseMessage"
        Me.btnCloseMessage.Size = New System.Drawing.Size(20, 18)
        Me.btnCloseMessage.TabIndex = 44
        Me.btnCloseMessage.UseVisualStyleBackColor = True
        '
        'B
        '
        Me.B.Name = "B"
        Me.B.Size = New System.Drawing.Size(156, 22)
        Me.B.Text = "Transformation"
        '
        'ttFiles
        '
        Me.ttFiles.AutoPopDelay = 1000
        Me.ttFiles.BackColor = System.Drawing.Color.DimGray
        Me.ttFiles.ForeColor = System.Drawing.Color.White
        Me.ttFiles.InitialDelay = 500
        Me.ttFiles.ReshowDelay = 100
        Me.ttFiles.Tag = "Drag & Drop sample file into the area to add a new file"
        Me.ttFiles.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ttFiles.ToolTipTitle = "List of Data Sources"
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'RulesTreeControl
        '
        Me.RulesTreeControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesTreeControl.Location = New System.Drawing.Point(3, 3)
        Me.RulesTreeControl.Name = "RulesTreeControl"
        Me.RulesTreeControl.Size = New System.Drawing.Size(451, 246)
        Me.RulesTreeControl.TabIndex = 4
        '
        'MainForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(664, 387)
        Me.Controls.Add(Me.pnlErrMessage)
        Me.Controls.Add(Me.barBottom)
        Me.Controls.Add(Me.toolMain)
        Me.Controls.Add(Me.pnlLists)
        Me.Controls.Add(Me.menMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.menMain
        Me.MinimumSize = New System.Drawing.Size(500, 300)
        Me.Name = "MainForm"
        Me.Text = "Flat File Checker"
        Me.menFiles.ResumeLayout(False)
        CType(Me.eLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menColumns.ResumeLayout(False)
        Me.menMain.ResumeLayout(False)
        Me.menMain.PerformLayout()
        Me.toolMain.ResumeLayout(False)
        Me.toolMain.PerformLayout()
        Me.barBottom.ResumeLayout(False)
        Me.barBottom.PerformLayout()
        Me.pnlLists.Panel1.ResumeLayout(False)
        Me.pnlLists.Panel1.PerformLayout()
        Me.pnlLists.Panel2.ResumeLayout(False)
        CType(Me.pnlLists, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLists.ResumeLayout(False)
        Me.pnlErrMessage.ResumeLayout(False)
        Me.pnlErrMessage.PerformLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents menFiles As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mFileAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFileDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents eLog As System.Diagnostics.EventLog
    Friend WithEvents menColumns As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mColumnAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mColumnDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDefinitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fbDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mColumnEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFileEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNewSchema As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRunChecks As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnErrorLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents barBottom As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnStopCheck As System.Windows.Forms.ToolStripButton
    Private WithEvents bgrValidationProcess As System.ComponentModel.BackgroundWorker
    Friend WithEvents tipColumns As System.Windows.Forms.ToolTip
    Friend WithEvents btnOpenInBrowser As System.Windows.Forms.ToolStripButton
    Friend WithEvents ErrorLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlLists As System.Windows.Forms.SplitContainer
    Friend WithEvents mFilesSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCloseMessage As System.Windows.Forms.Button
    Friend WithEvents txtErrMessage As System.Windows.Forms.TextBox
    Friend WithEvents pnlErrMessage As System.Windows.Forms.Panel
    Friend WithEvents B As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnTransformationSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ttFiles As System.Windows.Forms.ToolTip
    Friend WithEvents menuConnections As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuTemplateFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogABugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakeAFeatureRequestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisitForumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblFileInProcess As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblChecksComplete As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFilePasteField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFilesSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mFileCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuGlobalVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DonateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents menuColumnAddFileField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuColumnAddCalculatedField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menySynonyms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFilePreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menRecentItems As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuLatestVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DefaultPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemAddSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemDeleteSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemEditSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtDragDropHelp As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuItemPasteSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemCopySourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuItemPasteFieldToSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemEditField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemDeleteField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuItemCopyField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuItemAddCalculatedField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemEditLinks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stChecksProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents AddDbTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents treeSourceDefinitions As System.Windows.Forms.TreeView
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents RulesTreeControl As FlatFileChecker.RulesTreeControl
    Friend WithEvents mColumnCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFilesAddField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFilesAddFieldDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFilesAddFieldCalculated As System.Windows.Forms.ToolStripMenuItem

End Class
