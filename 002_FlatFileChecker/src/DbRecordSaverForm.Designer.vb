<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DbRecordSaverForm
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
        Me.cmbConnection = New System.Windows.Forms.ComboBox()
        Me.lblConnection = New System.Windows.Forms.Label()
        Me.grdMappings = New System.Windows.Forms.DataGridView()
        Me.lblTableName = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpMapping = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSelectedItems = New System.Windows.Forms.Button()
        Me.txtAlias = New System.Windows.Forms.TextBox()
        Me.lblMappingAlias = New System.Windows.Forms.Label()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbTableName = New System.Windows.Forms.ComboBox()
        Me.btnConnections = New RoundButton()
        Me.colSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colFileField = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colDatabaseField = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colFieldType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grdMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMapping.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbConnection
        '
        Me.cmbConnection.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbConnection.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnection.FormattingEnabled = True
        Me.cmbConnection.Location = New System.Drawing.Point(24, 62)
        Me.cmbConnection.Name = "cmbConnection"
        Me.cmbConnection.Size = New System.Drawing.Size(168, 21)
        Me.cmbConnection.TabIndex = 0
        '
        'lblConnection
        '
        Me.lblConnection.AutoSize = True
        Me.lblConnection.Location = New System.Drawing.Point(21, 46)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(61, 13)
        Me.lblConnection.TabIndex = 1
        Me.lblConnection.Text = "Connection"
        '
        'grdMappings
        '
        Me.grdMappings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdMappings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMappings.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.colFileField, Me.colDatabaseField, Me.colFieldType, Me.colSize})
        Me.grdMappings.Location = New System.Drawing.Point(20, 29)
        Me.grdMappings.Name = "grdMappings"
        Me.grdMappings.Size = New System.Drawing.Size(449, 223)
        Me.grdMappings.TabIndex = 2
        '
        'lblTableName
        '
        Me.lblTableName.AutoSize = True
        Me.lblTableName.Location = New System.Drawing.Point(224, 46)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(65, 13)
        Me.lblTableName.TabIndex = 4
        Me.lblTableName.Text = "Table Name"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(422, 382)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(341, 382)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpMapping
        '
        Me.grpMapping.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpMapping.Controls.Add(Me.btnDeleteSelectedItems)
        Me.grpMapping.Controls.Add(Me.grdMappings)
        Me.grpMapping.Location = New System.Drawing.Point(4, 89)
        Me.grpMapping.Name = "grpMapping"
        Me.grpMapping.Size = New System.Drawing.Size(493, 287)
        Me.grpMapping.TabIndex = 7
        Me.grpMapping.TabStop = False
        Me.grpMapping.Text = "Field Mapping"
        '
        'btnDeleteSelectedItems
        '
        Me.btnDeleteSelectedItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteSelectedItems.Location = New System.Drawing.Point(359, 258)
        Me.btnDeleteSelectedItems.Name = "btnDeleteSelectedItems"
        Me.btnDeleteSelectedItems.Size = New System.Drawing.Size(110, 23)
        Me.btnDeleteSelectedItems.TabIndex = 3
        Me.btnDeleteSelectedItems.Text = "Delete Selected"
        Me.btnDeleteSelectedItems.UseVisualStyleBackColor = True
        '
        'txtAlias
        '
        Me.txtAlias.Location = New System.Drawing.Point(24, 23)
        Me.txtAlias.Name = "txtAlias"
        Me.txtAlias.Size = New System.Drawing.Size(168, 20)
        Me.txtAlias.TabIndex = 8
        '
        'lblMappingAlias
        '
        Me.lblMappingAlias.AutoSize = True
        Me.lblMappingAlias.Location = New System.Drawing.Point(21, 7)
        Me.lblMappingAlias.Name = "lblMappingAlias"
        Me.lblMappingAlias.Size = New System.Drawing.Size(73, 13)
        Me.lblMappingAlias.TabIndex = 9
        Me.lblMappingAlias.Text = "Mapping Alias"
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(414, 18)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "Delete"
        Me.toolTip.SetToolTip(Me.btnDelete, "Removes Mapping from the Schema")
        Me.btnDelete.UseVisualStyleBackColor = True
        Me.btnDelete.Visible = False
        '
        'cmbTableName
        '
        Me.cmbTableName.FormattingEnabled = True
        Me.cmbTableName.Location = New System.Drawing.Point(227, 62)
        Me.cmbTableName.Name = "cmbTableName"
        Me.cmbTableName.Size = New System.Drawing.Size(179, 21)
        Me.cmbTableName.TabIndex = 11
        '
        'btnConnections
        '
        Me.btnConnections.Location = New System.Drawing.Point(195, 62)
        Me.btnConnections.Name = "btnConnections"
        Me.btnConnections.Size = New System.Drawing.Size(21, 21)
        Me.btnConnections.TabIndex = 12
        '
        'colSelected
        '
        Me.colSelected.FalseValue = "False"
        Me.colSelected.HeaderText = ""
        Me.colSelected.IndeterminateValue = "False"
        Me.colSelected.MinimumWidth = 25
        Me.colSelected.Name = "colSelected"
        Me.colSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSelected.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSelected.TrueValue = "True"
        Me.colSelected.Width = 30
        '
        'colFileField
        '
        Me.colFileField.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFileField.FillWeight = 40.0!
        Me.colFileField.HeaderText = "File Field"
        Me.colFileField.Name = "colFileField"
        '
        'colDatabaseField
        '
        Me.colDatabaseField.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDatabaseField.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colDatabaseField.FillWeight = 40.0!
        Me.colDatabaseField.HeaderText = "Database Field"
        Me.colDatabaseField.Name = "colDatabaseField"
        Me.colDatabaseField.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colDatabaseField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colFieldType
        '
        Me.colFieldType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFieldType.FillWeight = 20.0!
        Me.colFieldType.HeaderText = "Data Type"
        Me.colFieldType.Name = "colFieldType"
        '
        'colSize
        '
        Me.colSize.HeaderText = "Field Size"
        Me.colSize.Name = "colSize"
        Me.colSize.Width = 40
        '
        'DbRecordSaverForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 420)
        Me.Controls.Add(Me.btnConnections)
        Me.Controls.Add(Me.cmbTableName)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblMappingAlias)
        Me.Controls.Add(Me.txtAlias)
        Me.Controls.Add(Me.grpMapping)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblTableName)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.cmbConnection)
        Me.Name = "DbRecordSaverForm"
        Me.Text = "Mapping to database fields (New Functionality)"
        CType(Me.grdMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMapping.ResumeLayout(False)
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbConnection As System.Windows.Forms.ComboBox
    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents grdMappings As System.Windows.Forms.DataGridView
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpMapping As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteSelectedItems As System.Windows.Forms.Button
    Friend WithEvents txtAlias As System.Windows.Forms.TextBox
    Friend WithEvents lblMappingAlias As System.Windows.Forms.Label
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents cmbTableName As System.Windows.Forms.ComboBox
    Friend WithEvents btnConnections As RoundButton
    Friend WithEvents colSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colFileField As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colDatabaseField As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colFieldType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colSize As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
