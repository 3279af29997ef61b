<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileForm))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtAlias = New System.Windows.Forms.TextBox()
        Me.lblAlias = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblQualifier = New System.Windows.Forms.Label()
        Me.fbdFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtDelimiter = New System.Windows.Forms.TextBox()
        Me.ofdFile = New System.Windows.Forms.OpenFileDialog()
        Me.ckbHasHeader = New System.Windows.Forms.CheckBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.rbDelimited = New System.Windows.Forms.RadioButton()
        Me.rbFixedPosition = New System.Windows.Forms.RadioButton()
        Me.gbFileType = New System.Windows.Forms.GroupBox()
        Me.btnDefineFixedColumns = New System.Windows.Forms.Button()
        Me.ckbLookup = New System.Windows.Forms.CheckBox()
        Me.chkGetColumnNames = New System.Windows.Forms.CheckBox()
        Me.btnPreviewColumns = New System.Windows.Forms.Button()
        Me.rbComma = New System.Windows.Forms.RadioButton()
        Me.rbPipe = New System.Windows.Forms.RadioButton()
        Me.rbTab = New System.Windows.Forms.RadioButton()
        Me.rbOther = New System.Windows.Forms.RadioButton()
        Me.txtQualifier = New System.Windows.Forms.TextBox()
        Me.gbDelimiter = New System.Windows.Forms.GroupBox()
        Me.errFile = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ttFile = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkAllowCarriageReturn = New System.Windows.Forms.CheckBox()
        Me.txtDefaultPath = New System.Windows.Forms.TextBox()
        Me.txtSaveTo = New System.Windows.Forms.TextBox()
        Me.txtLineMatch = New System.Windows.Forms.TextBox()
        Me.lblDefaultPath = New System.Windows.Forms.Label()
        Me.hlpProvider = New System.Windows.Forms.HelpProvider()
        Me.grpSaveValidTo = New System.Windows.Forms.GroupBox()
        Me.lblEvaluatedSaveToPath = New System.Windows.Forms.Label()
        Me.rbDatabase = New System.Windows.Forms.RadioButton()
        Me.lblValidRecordsDestination = New System.Windows.Forms.Label()
        Me.rbSaveToFile = New System.Windows.Forms.RadioButton()
        Me.txtCommentHelp = New System.Windows.Forms.TextBox()
        Me.lblLineMatch = New System.Windows.Forms.Label()
        Me.rsRecordSaver = New FlatFileChecker.DataSaverControl()
        Me.gbFileType.SuspendLayout()
        Me.gbDelimiter.SuspendLayout()
        CType(Me.errFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(219, 521)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 18
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(300, 521)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 19
        Me.btnClose.Text = "Cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtAlias
        '
        Me.txtAlias.BackColor = System.Drawing.Color.White
        Me.hlpProvider.SetHelpString(Me.txtAlias, "Alias name for the file.")
        Me.txtAlias.Location = New System.Drawing.Point(92, 12)
        Me.txtAlias.Name = "txtAlias"
        Me.hlpProvider.SetShowHelp(Me.txtAlias, True)
        Me.txtAlias.Size = New System.Drawing.Size(193, 20)
        Me.txtAlias.TabIndex = 1
        Me.ttFile.SetToolTip(Me.txtAlias, "Unique name of the data source in the schema. Alias must not contain dots.")
        '
        'lblAlias
        '
        Me.lblAlias.AutoSize = True
        Me.lblAlias.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlias.Location = New System.Drawing.Point(54, 15)
        Me.lblAlias.Name = "lblAlias"
        Me.lblAlias.Size = New System.Drawing.Size(32, 13)
        Me.lblAlias.TabIndex = 0
        Me.lblAlias.Text = "Alias:"
        '
        'txtFile
        '
        Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlpProvider.SetHelpString(Me.txtFile, "Name or path to the data file.")
        Me.txtFile.Location = New System.Drawing.Point(92, 72)
        Me.txtFile.Name = "txtFile"
        Me.hlpProvider.SetShowHelp(Me.txtFile, True)
        Me.txtFile.Size = New System.Drawing.Size(193, 20)
        Me.txtFile.TabIndex = 4
        Me.ttFile.SetToolTip(Me.txtFile, "Path of the flat file that will be validated.")
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(2, 75)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(84, 13)
        Me.lblFile.TabIndex = 0
        Me.lblFile.Text = "File Path/Name:"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(283, 69)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(92, 25)
        Me.btnBrowse.TabIndex = 5
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblQualifier
        '
        Me.lblQualifier.AutoSize = True
        Me.lblQualifier.Location = New System.Drawing.Point(41, 246)
        Me.lblQualifier.Name = "lblQualifier"
        Me.lblQualifier.Size = New System.Drawing.Size(72, 13)
        Me.lblQualifier.TabIndex = 0
        Me.lblQualifier.Text = "Text Qualifier:"
        Me.lblQualifier.Visible = False
        '
        'txtDelimiter
        '
        Me.txtDelimiter.Location = New System.Drawing.Point(308, 22)
        Me.txtDelimiter.MaxLength = 1
        Me.txtDelimiter.Name = "txtDelimiter"
        Me.txtDelimiter.Size = New System.Drawing.Size(27, 20)
        Me.txtDelimiter.TabIndex = 10
        Me.txtDelimiter.Visible = False
        '
        'ckbHasHeader
        '
        Me.ckbHasHeader.AutoSize = True
        Me.ckbHasHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hlpProvider.SetHelpString(Me.ckbHasHeader, "Indicates whether file has header.")
        Me.ckbHasHeader.Location = New System.Drawing.Point(250, 22)
        Me.ckbHasHeader.Name = "ckbHasHeader"
        Me.hlpProvider.SetShowHelp(Me.ckbHasHeader, True)
        Me.ckbHasHeader.Size = New System.Drawing.Size(83, 17)
        Me.ckbHasHeader.TabIndex = 2
        Me.ckbHasHeader.Text = "Has Header"
        Me.ttFile.SetToolTip(Me.ckbHasHeader, "Specifies whether the file has a header or not.")
        Me.ckbHasHeader.UseVisualStyleBackColor = True
        '
        'txtComment
        '
        Me.txtComment.AcceptsReturn = True
        Me.txtComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment.Location = New System.Drawing.Point(19, 275)
        Me.txtComment.MinimumSize = New System.Drawing.Size(100, 70)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(356, 87)
        Me.txtComment.TabIndex = 16
        '
        'rbDelimited
        '
        Me.rbDelimited.AutoSize = True
        Me.rbDelimited.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDelimited.Location = New System.Drawing.Point(25, 22)
        Me.rbDelimited.Name = "rbDelimited"
        Me.rbDelimited.Size = New System.Drawing.Size(68, 17)
        Me.rbDelimited.TabIndex = 8
        Me.rbDelimited.TabStop = True
        Me.rbDelimited.Text = "Delimited"
        Me.rbDelimited.UseVisualStyleBackColor = True
        '
        'rbFixedPosition
        '
        Me.rbFixedPosition.AutoSize = True
        Me.rbFixedPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbFixedPosition.Location = New System.Drawing.Point(100, 22)
        Me.rbFixedPosition.Name = "rbFixedPosition"
        Me.rbFixedPosition.Size = New System.Drawing.Size(81, 17)
        Me.rbFixedPosition.TabIndex = 9
        Me.rbFixedPosition.TabStop = True
        Me.rbFixedPosition.Text = "Fixed Width"
        Me.rbFixedPosition.UseVisualStyleBackColor = True
        '
        'gbFileType
        '
        Me.gbFileType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFileType.Controls.Add(Me.rbFixedPosition)
        Me.gbFileType.Controls.Add(Me.rbDelimited)
        Me.gbFileType.Controls.Add(Me.ckbHasHeader)
        Me.gbFileType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hlpProvider.SetHelpString(Me.gbFileType, "Choose the type of the file.")
        Me.gbFileType.Location = New System.Drawing.Point(19, 111)
        Me.gbFileType.Name = "gbFileType"
        Me.hlpProvider.SetShowHelp(Me.gbFileType, True)
        Me.gbFileType.Size = New System.Drawing.Size(356, 52)
        Me.gbFileType.TabIndex = 8
        Me.gbFileType.TabStop = False
        Me.gbFileType.Text = "File Type"
        '
        'btnDefineFixedColumns
        '
        Me.btnDefineFixedColumns.Location = New System.Drawing.Point(45, 187)
        Me.btnDefineFixedColumns.Name = "btnDefineFixedColumns"
        Me.btnDefineFixedColumns.Size = New System.Drawing.Size(155, 25)
        Me.btnDefineFixedColumns.TabIndex = 10
        Me.btnDefineFixedColumns.Text = "Define Fields..."
        Me.btnDefineFixedColumns.UseVisualStyleBackColor = True
        Me.btnDefineFixedColumns.Visible = False
        '
        'ckbLookup
        '
        Me.ckbLookup.AutoSize = True
        Me.hlpProvider.SetHelpString(Me.ckbLookup, "Indicates whether file should be validated or just used as a lookup.")
        Me.ckbLookup.Location = New System.Drawing.Point(306, 14)
        Me.ckbLookup.Name = "ckbLookup"
        Me.hlpProvider.SetShowHelp(Me.ckbLookup, True)
        Me.ckbLookup.Size = New System.Drawing.Size(62, 17)
        Me.ckbLookup.TabIndex = 3
        Me.ckbLookup.Text = "Lookup"
        Me.ttFile.SetToolTip(Me.ckbLookup, "Specifies whether the file should be validated or only is used as a lookup.")
        Me.ckbLookup.UseVisualStyleBackColor = True
        '
        'chkGetColumnNames
        '
        Me.chkGetColumnNames.AutoSize = True
        Me.chkGetColumnNames.Location = New System.Drawing.Point(5, 529)
        Me.chkGetColumnNames.Name = "chkGetColumnNames"
        Me.chkGetColumnNames.Size = New System.Drawing.Size(117, 17)
        Me.chkGetColumnNames.TabIndex = 19
        Me.chkGetColumnNames.Text = "Get Column Names"
        Me.chkGetColumnNames.UseVisualStyleBackColor = True
        Me.chkGetColumnNames.Visible = False
        '
        'btnPreviewColumns
        '
        Me.btnPreviewColumns.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreviewColumns.Location = New System.Drawing.Point(269, 385)
        Me.btnPreviewColumns.Name = "btnPreviewColumns"
        Me.btnPreviewColumns.Size = New System.Drawing.Size(106, 25)
        Me.btnPreviewColumns.TabIndex = 17
        Me.btnPreviewColumns.Text = "Preview Data"
        Me.btnPreviewColumns.UseVisualStyleBackColor = True
        '
        'rbComma
        '
        Me.rbComma.AutoSize = True
        Me.rbComma.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbComma.Location = New System.Drawing.Point(25, 22)
        Me.rbComma.Name = "rbComma"
        Me.rbComma.Size = New System.Drawing.Size(60, 17)
        Me.rbComma.TabIndex = 10
        Me.rbComma.TabStop = True
        Me.rbComma.Text = "Comma"
        Me.rbComma.UseVisualStyleBackColor = True
        '
        'rbPipe
        '
        Me.rbPipe.AutoSize = True
        Me.rbPipe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPipe.Location = New System.Drawing.Point(100, 22)
        Me.rbPipe.Name = "rbPipe"
        Me.rbPipe.Size = New System.Drawing.Size(46, 17)
        Me.rbPipe.TabIndex = 10
        Me.rbPipe.TabStop = True
        Me.rbPipe.Text = "Pipe"
        Me.rbPipe.UseVisualStyleBackColor = True
        '
        'rbTab
        '
        Me.rbTab.AutoSize = True
        Me.rbTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTab.Location = New System.Drawing.Point(175, 22)
        Me.rbTab.Name = "rbTab"
        Me.rbTab.Size = New System.Drawing.Size(44, 17)
        Me.rbTab.TabIndex = 10
        Me.rbTab.TabStop = True
        Me.rbTab.Text = "Tab"
        Me.rbTab.UseVisualStyleBackColor = True
        '
        'rbOther
        '
        Me.rbOther.AutoSize = True
        Me.rbOther.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbOther.Location = New System.Drawing.Point(250, 22)
        Me.rbOther.Name = "rbOther"
        Me.rbOther.Size = New System.Drawing.Size(54, 17)
        Me.rbOther.TabIndex = 10
        Me.rbOther.TabStop = True
        Me.rbOther.Text = "Other:"
        Me.rbOther.UseVisualStyleBackColor = True
        '
        'txtQualifier
        '
        Me.hlpProvider.SetHelpString(Me.txtQualifier, "Text qualifier in the value separated file.")
        Me.txtQualifier.Location = New System.Drawing.Point(119, 243)
        Me.txtQualifier.MaxLength = 1
        Me.txtQualifier.Name = "txtQualifier"
        Me.hlpProvider.SetShowHelp(Me.txtQualifier, True)
        Me.txtQualifier.Size = New System.Drawing.Size(26, 20)
        Me.txtQualifier.TabIndex = 15
        Me.ttFile.SetToolTip(Me.txtQualifier, "Charachter used to define boundaries for a value.")
        Me.txtQualifier.Visible = False
        '
        'gbDelimiter
        '
        Me.gbDelimiter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbDelimiter.Controls.Add(Me.rbOther)
        Me.gbDelimiter.Controls.Add(Me.rbTab)
        Me.gbDelimiter.Controls.Add(Me.rbPipe)
        Me.gbDelimiter.Controls.Add(Me.rbComma)
        Me.gbDelimiter.Controls.Add(Me.txtDelimiter)
        Me.gbDelimiter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hlpProvider.SetHelpString(Me.gbDelimiter, "Delimiter in the value separated file.")
        Me.gbDelimiter.Location = New System.Drawing.Point(19, 176)
        Me.gbDelimiter.Name = "gbDelimiter"
        Me.hlpProvider.SetShowHelp(Me.gbDelimiter, True)
        Me.gbDelimiter.Size = New System.Drawing.Size(356, 55)
        Me.gbDelimiter.TabIndex = 10
        Me.gbDelimiter.TabStop = False
        Me.gbDelimiter.Text = "Delimiter"
        Me.ttFile.SetToolTip(Me.gbDelimiter, "Character used to specify the boundary between separate values.")
        Me.gbDelimiter.Visible = False
        '
        'errFile
        '
        Me.errFile.ContainerControl = Me
        '
        'chkAllowCarriageReturn
        '
        Me.chkAllowCarriageReturn.AutoSize = True
        Me.chkAllowCarriageReturn.Location = New System.Drawing.Point(194, 245)
        Me.chkAllowCarriageReturn.Name = "chkAllowCarriageReturn"
        Me.chkAllowCarriageReturn.Size = New System.Drawing.Size(128, 17)
        Me.chkAllowCarriageReturn.TabIndex = 103
        Me.chkAllowCarriageReturn.Text = "Allow Carriage Return"
        Me.ttFile.SetToolTip(Me.chkAllowCarriageReturn, "Specify whether text values in the file can contain carriage return.")
        Me.chkAllowCarriageReturn.UseVisualStyleBackColor = True
        Me.chkAllowCarriageReturn.Visible = False
        '
        'txtDefaultPath
        '
        Me.txtDefaultPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultPath.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.hlpProvider.SetHelpString(Me.txtDefaultPath, "Default path for all files in the schema.")
        Me.txtDefaultPath.Location = New System.Drawing.Point(92, 49)
        Me.txtDefaultPath.Name = "txtDefaultPath"
        Me.txtDefaultPath.ReadOnly = True
        Me.hlpProvider.SetShowHelp(Me.txtDefaultPath, True)
        Me.txtDefaultPath.Size = New System.Drawing.Size(193, 20)
        Me.txtDefaultPath.TabIndex = 101
        Me.ttFile.SetToolTip(Me.txtDefaultPath, "Path is defined at the schema level. Usualy this is a path to the folder that con" & _
        "tains the schema.")
        Me.txtDefaultPath.Visible = False
        '
        'txtSaveTo
        '
        Me.txtSaveTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlpProvider.SetHelpString(Me.txtSaveTo, "Path to the file to which valid records should be saved.")
        Me.txtSaveTo.Location = New System.Drawing.Point(63, 52)
        Me.txtSaveTo.Name = "txtSaveTo"
        Me.hlpProvider.SetShowHelp(Me.txtSaveTo, True)
        Me.txtSaveTo.Size = New System.Drawing.Size(203, 20)
        Me.txtSaveTo.TabIndex = 6
        Me.ttFile.SetToolTip(Me.txtSaveTo, "Path of the file to which valid records will be saved to.")
        '
        'txtLineMatch
        '
        Me.txtLineMatch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLineMatch.Location = New System.Drawing.Point(215, 192)
        Me.txtLineMatch.Name = "txtLineMatch"
        Me.txtLineMatch.Size = New System.Drawing.Size(145, 20)
        Me.txtLineMatch.TabIndex = 106
        Me.ttFile.SetToolTip(Me.txtLineMatch, "Regular expression that defines which lines will be processes.")
        Me.txtLineMatch.Visible = False
        '
        'lblDefaultPath
        '
        Me.lblDefaultPath.AutoSize = True
        Me.lblDefaultPath.Location = New System.Drawing.Point(17, 52)
        Me.lblDefaultPath.Name = "lblDefaultPath"
        Me.lblDefaultPath.Size = New System.Drawing.Size(69, 13)
        Me.lblDefaultPath.TabIndex = 102
        Me.lblDefaultPath.Text = "Default Path:"
        Me.lblDefaultPath.Visible = False
        '
        'grpSaveValidTo
        '
        Me.grpSaveValidTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSaveValidTo.Enabled = False
        Me.grpSaveValidTo.Location = New System.Drawing.Point(19, 416)
        Me.grpSaveValidTo.Name = "grpSaveValidTo"
        Me.grpSaveValidTo.Size = New System.Drawing.Size(356, 99)
        Me.grpSaveValidTo.TabIndex = 104
        Me.grpSaveValidTo.TabStop = False
        '
        'lblEvaluatedSaveToPath
        '
        Me.lblEvaluatedSaveToPath.AutoSize = True
        Me.lblEvaluatedSaveToPath.Location = New System.Drawing.Point(64, 76)
        Me.lblEvaluatedSaveToPath.Name = "lblEvaluatedSaveToPath"
        Me.lblEvaluatedSaveToPath.Size = New System.Drawing.Size(0, 13)
        Me.lblEvaluatedSaveToPath.TabIndex = 107
        '
        'rbDatabase
        '
        Me.rbDatabase.AutoSize = True
        Me.rbDatabase.Location = New System.Drawing.Point(110, 25)
        Me.rbDatabase.Name = "rbDatabase"
        Me.rbDatabase.Size = New System.Drawing.Size(71, 17)
        Me.rbDatabase.TabIndex = 9
        Me.rbDatabase.Text = "Database"
        Me.rbDatabase.UseVisualStyleBackColor = True
        '
        'lblValidRecordsDestination
        '
        Me.lblValidRecordsDestination.AutoSize = True
        Me.lblValidRecordsDestination.Location = New System.Drawing.Point(6, 55)
        Me.lblValidRecordsDestination.Name = "lblValidRecordsDestination"
        Me.lblValidRecordsDestination.Size = New System.Drawing.Size(51, 13)
        Me.lblValidRecordsDestination.TabIndex = 10
        Me.lblValidRecordsDestination.Text = "File Path:"
        '
        'rbSaveToFile
        '
        Me.rbSaveToFile.AutoSize = True
        Me.rbSaveToFile.Checked = True
        Me.rbSaveToFile.Location = New System.Drawing.Point(35, 25)
        Me.rbSaveToFile.Name = "rbSaveToFile"
        Me.rbSaveToFile.Size = New System.Drawing.Size(65, 17)
        Me.rbSaveToFile.TabIndex = 8
        Me.rbSaveToFile.TabStop = True
        Me.rbSaveToFile.Text = "Text File"
        Me.rbSaveToFile.UseVisualStyleBackColor = True
        '
        'txtCommentHelp
        '
        Me.txtCommentHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCommentHelp.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtCommentHelp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCommentHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCommentHelp.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.txtCommentHelp.Location = New System.Drawing.Point(129, 301)
        Me.txtCommentHelp.Name = "txtCommentHelp"
        Me.txtCommentHelp.Size = New System.Drawing.Size(133, 19)
        Me.txtCommentHelp.TabIndex = 105
        Me.txtCommentHelp.Text = "Add Description"
        Me.txtCommentHelp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblLineMatch
        '
        Me.lblLineMatch.AutoSize = True
        Me.lblLineMatch.Location = New System.Drawing.Point(215, 175)
        Me.lblLineMatch.Name = "lblLineMatch"
        Me.lblLineMatch.Size = New System.Drawing.Size(104, 13)
        Me.lblLineMatch.TabIndex = 107
        Me.lblLineMatch.Text = "Line RegExp Match:"
        Me.lblLineMatch.Visible = False
        '
        'rsRecordSaver
        '
        Me.rsRecordSaver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rsRecordSaver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rsRecordSaver.Location = New System.Drawing.Point(5, 416)
        Me.rsRecordSaver.Name = "rsRecordSaver"
        Me.rsRecordSaver.Size = New System.Drawing.Size(376, 84)
        Me.rsRecordSaver.TabIndex = 108
        '
        'FileForm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(393, 551)
        Me.Controls.Add(Me.lblLineMatch)
        Me.Controls.Add(Me.txtLineMatch)
        Me.Controls.Add(Me.btnDefineFixedColumns)
        Me.Controls.Add(Me.txtCommentHelp)
        Me.Controls.Add(Me.chkAllowCarriageReturn)
        Me.Controls.Add(Me.lblDefaultPath)
        Me.Controls.Add(Me.txtDefaultPath)
        Me.Controls.Add(Me.gbDelimiter)
        Me.Controls.Add(Me.txtQualifier)
        Me.Controls.Add(Me.btnPreviewColumns)
        Me.Controls.Add(Me.chkGetColumnNames)
        Me.Controls.Add(Me.ckbLookup)
        Me.Controls.Add(Me.gbFileType)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.lblQualifier)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblAlias)
        Me.Controls.Add(Me.txtAlias)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.rsRecordSaver)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(400, 560)
        Me.Name = "FileForm"
        Me.Text = "Source File Definition"
        Me.gbFileType.ResumeLayout(False)
        Me.gbFileType.PerformLayout()
        Me.gbDelimiter.ResumeLayout(False)
        Me.gbDelimiter.PerformLayout()
        CType(Me.errFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtAlias As System.Windows.Forms.TextBox
    Friend WithEvents lblAlias As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblQualifier As System.Windows.Forms.Label
    Friend WithEvents fbdFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents ofdFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ckbHasHeader As System.Windows.Forms.CheckBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents rbDelimited As System.Windows.Forms.RadioButton
    Friend WithEvents rbFixedPosition As System.Windows.Forms.RadioButton
    Friend WithEvents gbFileType As System.Windows.Forms.GroupBox
    Friend WithEvents ckbLookup As System.Windows.Forms.CheckBox
    Friend WithEvents chkGetColumnNames As System.Windows.Forms.CheckBox
    Friend WithEvents btnPreviewColumns As System.Windows.Forms.Button
    Friend WithEvents rbComma As System.Windows.Forms.RadioButton
    Friend WithEvents rbPipe As System.Windows.Forms.RadioButton
    Friend WithEvents rbTab As System.Windows.Forms.RadioButton
    Friend WithEvents rbOther As System.Windows.Forms.RadioButton
    Friend WithEvents txtQualifier As System.Windows.Forms.TextBox
    Friend WithEvents gbDelimiter As System.Windows.Forms.GroupBox
    Friend WithEvents errFile As System.Windows.Forms.ErrorProvider
    Friend WithEvents ttFile As System.Windows.Forms.ToolTip
    Friend WithEvents txtDefaultPath As System.Windows.Forms.TextBox
    Friend WithEvents lblDefaultPath As System.Windows.Forms.Label
    Friend WithEvents hlpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents chkAllowCarriageReturn As System.Windows.Forms.CheckBox
    Friend WithEvents grpSaveValidTo As System.Windows.Forms.GroupBox
    Friend WithEvents rbDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents rbSaveToFile As System.Windows.Forms.RadioButton
    Friend WithEvents txtCommentHelp As System.Windows.Forms.TextBox
    Friend WithEvents lblValidRecordsDestination As System.Windows.Forms.Label
    Friend WithEvents txtSaveTo As System.Windows.Forms.TextBox
    Friend WithEvents btnNewRecordSaver As RoundButton
    Friend WithEvents lblEvaluatedSaveToPath As System.Windows.Forms.Label
    Friend WithEvents btnDefineFixedColumns As System.Windows.Forms.Button
    Friend WithEvents txtLineMatch As System.Windows.Forms.TextBox
    Friend WithEvents lblLineMatch As System.Windows.Forms.Label
    Friend WithEvents rsRecordSaver As FlatFileChecker.DataSaverControl
End Class
