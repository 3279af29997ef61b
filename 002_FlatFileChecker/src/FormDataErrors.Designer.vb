<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataErrors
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDataErrors))
        Me.grdErrors = New System.Windows.Forms.DataGridView()
        Me.colFileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colErrorID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOrigianalValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRecordNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cmbFileAlias = New System.Windows.Forms.ComboBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.cmbColumnFilter = New System.Windows.Forms.ComboBox()
        Me.lblColumnFilter = New System.Windows.Forms.Label()
        Me.pnlColumnFilter = New System.Windows.Forms.Panel()
        Me.spltFormContainer = New System.Windows.Forms.SplitContainer()
        Me.lstErrorMessage = New System.Windows.Forms.ListView()
        Me.colType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colMessage = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnApplyCorrections = New System.Windows.Forms.Button()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.btnHideMessage = New System.Windows.Forms.Button()
        Me.menuGridViewClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuGridViewClickDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuGridViewClickUnDelete = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.grdErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlColumnFilter.SuspendLayout()
        Me.spltFormContainer.Panel1.SuspendLayout()
        Me.spltFormContainer.Panel2.SuspendLayout()
        Me.spltFormContainer.SuspendLayout()
        Me.menuGridViewClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdErrors
        '
        Me.grdErrors.AllowUserToAddRows = False
        Me.grdErrors.AllowUserToDeleteRows = False
        Me.grdErrors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdErrors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFileName, Me.colColumn, Me.colLine, Me.colValue, Me.colErrorID, Me.colAction, Me.colOrigianalValue, Me.colRecordNumber})
        Me.grdErrors.Location = New System.Drawing.Point(-7, 59)
        Me.grdErrors.Name = "grdErrors"
        Me.grdErrors.Size = New System.Drawing.Size(621, 217)
        Me.grdErrors.TabIndex = 0
        Me.grdErrors.Tag = "Data Errors"
        Me.ttMain.SetToolTip(Me.grdErrors, "Data Errors found in files")
        '
        'colFileName
        '
        Me.colFileName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.colFileName.DefaultCellStyle = DataGridViewCellStyle1
        Me.colFileName.HeaderText = "File"
        Me.colFileName.Name = "colFileName"
        Me.colFileName.ReadOnly = True
        Me.colFileName.Width = 150
        '
        'colColumn
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Navy
        Me.colColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.colColumn.HeaderText = "Column"
        Me.colColumn.Name = "colColumn"
        Me.colColumn.ReadOnly = True
        Me.colColumn.Width = 150
        '
        'colLine
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Navy
        Me.colLine.DefaultCellStyle = DataGridViewCellStyle3
        Me.colLine.HeaderText = "Line"
        Me.colLine.Name = "colLine"
        Me.colLine.ReadOnly = True
        '
        'colValue
        '
        Me.colValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colValue.HeaderText = "Value"
        Me.colValue.Name = "colValue"
        '
        'colErrorID
        '
        Me.colErrorID.HeaderText = "colErrorID"
        Me.colErrorID.Name = "colErrorID"
        Me.colErrorID.Visible = False
        '
        'colAction
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.LemonChiffon
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.colAction.DefaultCellStyle = DataGridViewCellStyle4
        Me.colAction.HeaderText = "Action"
        Me.colAction.Name = "colAction"
        Me.colAction.ReadOnly = True
        '
        'colOrigianalValue
        '
        Me.colOrigianalValue.HeaderText = "oldValue"
        Me.colOrigianalValue.Name = "colOrigianalValue"
        Me.colOrigianalValue.ReadOnly = True
        Me.colOrigianalValue.Visible = False
        '
        'colRecordNumber
        '
        Me.colRecordNumber.HeaderText = "RecordNumber"
        Me.colRecordNumber.MaxInputLength = 20
        Me.colRecordNumber.Name = "colRecordNumber"
        Me.colRecordNumber.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(543, 370)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(76, 25)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbFileAlias
        '
        Me.cmbFileAlias.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileAlias.FormattingEnabled = True
        Me.cmbFileAlias.Location = New System.Drawing.Point(44, 32)
        Me.cmbFileAlias.Name = "cmbFileAlias"
        Me.cmbFileAlias.Size = New System.Drawing.Size(138, 21)
        Me.cmbFileAlias.TabIndex = 2
        Me.ttMain.SetToolTip(Me.cmbFileAlias, "Chose the file to filter results")
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(41, 16)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(48, 13)
        Me.lblFilter.TabIndex = 3
        Me.lblFilter.Text = "File Filter"
        '
        'cmbColumnFilter
        '
        Me.cmbColumnFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumnFilter.FormattingEnabled = True
        Me.cmbColumnFilter.Location = New System.Drawing.Point(6, 21)
        Me.cmbColumnFilter.Name = "cmbColumnFilter"
        Me.cmbColumnFilter.Size = New System.Drawing.Size(145, 21)
        Me.cmbColumnFilter.TabIndex = 5
        Me.ttMain.SetToolTip(Me.cmbColumnFilter, "Chose the column to filter results")
        '
        'lblColumnFilter
        '
        Me.lblColumnFilter.AutoSize = True
        Me.lblColumnFilter.Location = New System.Drawing.Point(3, 2)
        Me.lblColumnFilter.Name = "lblColumnFilter"
        Me.lblColumnFilter.Size = New System.Drawing.Size(67, 13)
        Me.lblColumnFilter.TabIndex = 6
        Me.lblColumnFilter.Text = "Column Filter"
        '
        'pnlColumnFilter
        '
        Me.pnlColumnFilter.Controls.Add(Me.cmbColumnFilter)
        Me.pnlColumnFilter.Controls.Add(Me.lblColumnFilter)
        Me.pnlColumnFilter.Location = New System.Drawing.Point(188, 11)
        Me.pnlColumnFilter.Name = "pnlColumnFilter"
        Me.pnlColumnFilter.Size = New System.Drawing.Size(155, 44)
        Me.pnlColumnFilter.TabIndex = 7
        Me.pnlColumnFilter.Visible = False
        '
        'spltFormContainer
        '
        Me.spltFormContainer.Location = New System.Drawing.Point(12, 1)
        Me.spltFormContainer.Name = "spltFormContainer"
        Me.spltFormContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltFormContainer.Panel1
        '
        Me.spltFormContainer.Panel1.Controls.Add(Me.grdErrors)
        Me.spltFormContainer.Panel1.Controls.Add(Me.lblFilter)
        Me.spltFormContainer.Panel1.Controls.Add(Me.cmbFileAlias)
        Me.spltFormContainer.Panel1.Controls.Add(Me.pnlColumnFilter)
        '
        'spltFormContainer.Panel2
        '
        Me.spltFormContainer.Panel2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.spltFormContainer.Panel2.Controls.Add(Me.lstErrorMessage)
        Me.spltFormContainer.Panel2.Controls.Add(Me.Label1)
        Me.spltFormContainer.Panel2.Tag = "Rule Expression"
        Me.ttMain.SetToolTip(Me.spltFormContainer.Panel2, "Rule Expression")
        Me.spltFormContainer.Size = New System.Drawing.Size(614, 357)
        Me.spltFormContainer.SplitterDistance = 252
        Me.spltFormContainer.SplitterWidth = 10
        Me.spltFormContainer.TabIndex = 9
        '
        'lstErrorMessage
        '
        Me.lstErrorMessage.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colType, Me.colMessage})
        Me.lstErrorMessage.Location = New System.Drawing.Point(6, 24)
        Me.lstErrorMessage.Name = "lstErrorMessage"
        Me.lstErrorMessage.Size = New System.Drawing.Size(600, 68)
        Me.lstErrorMessage.TabIndex = 5
        Me.lstErrorMessage.UseCompatibleStateImageBehavior = False
        Me.lstErrorMessage.View = System.Windows.Forms.View.List
        '
        'colType
        '
        Me.colType.Text = "Rule Type"
        Me.colType.Width = 188
        '
        'colMessage
        '
        Me.colMessage.Text = "Message"
        Me.colMessage.Width = 404
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Violated rules:"
        '
        'ttMain
        '
        Me.ttMain.Active = False
        '
        'btnApplyCorrections
        '
        Me.btnApplyCorrections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyCorrections.Location = New System.Drawing.Point(438, 370)
        Me.btnApplyCorrections.Name = "btnApplyCorrections"
        Me.btnApplyCorrections.Size = New System.Drawing.Size(99, 25)
        Me.btnApplyCorrections.TabIndex = 1
        Me.btnApplyCorrections.Text = "Apply Changes"
        Me.btnApplyCorrections.UseVisualStyleBackColor = True
        Me.btnApplyCorrections.Visible = False
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.BackColor = System.Drawing.Color.Cornsilk
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMessage.Location = New System.Drawing.Point(13, 365)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(257, 34)
        Me.txtMessage.TabIndex = 12
        Me.txtMessage.Visible = False
        '
        'btnHideMessage
        '
        Me.btnHideMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHideMessage.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnHideMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideMessage.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHideMessage.Location = New System.Drawing.Point(253, 365)
        Me.btnHideMessage.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHideMessage.Name = "btnHideMessage"
        Me.btnHideMessage.Size = New System.Drawing.Size(17, 18)
        Me.btnHideMessage.TabIndex = 13
        Me.btnHideMessage.Text = "X"
        Me.btnHideMessage.UseVisualStyleBackColor = True
        Me.btnHideMessage.Visible = False
        '
        'menuGridViewClick
        '
        Me.menuGridViewClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuGridViewClickDelete, Me.menuGridViewClickUnDelete})
        Me.menuGridViewClick.Name = "menuGridViewClick"
        Me.menuGridViewClick.Size = New System.Drawing.Size(162, 48)
        '
        'menuGridViewClickDelete
        '
        Me.menuGridViewClickDelete.Name = "menuGridViewClickDelete"
        Me.menuGridViewClickDelete.Size = New System.Drawing.Size(161, 22)
        Me.menuGridViewClickDelete.Text = "Delete Record"
        '
        'menuGridViewClickUnDelete
        '
        Me.menuGridViewClickUnDelete.Name = "menuGridViewClickUnDelete"
        Me.menuGridViewClickUnDelete.Size = New System.Drawing.Size(161, 22)
        Me.menuGridViewClickUnDelete.Text = "Reverse Deletion"
        '
        'FormDataErrors
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 404)
        Me.Controls.Add(Me.btnApplyCorrections)
        Me.Controls.Add(Me.btnHideMessage)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.spltFormContainer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormDataErrors"
        Me.Text = "Data Errors"
        CType(Me.grdErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlColumnFilter.ResumeLayout(False)
        Me.pnlColumnFilter.PerformLayout()
        Me.spltFormContainer.Panel1.ResumeLayout(False)
        Me.spltFormContainer.Panel1.PerformLayout()
        Me.spltFormContainer.Panel2.ResumeLayout(False)
        Me.spltFormContainer.Panel2.PerformLayout()
        Me.spltFormContainer.ResumeLayout(False)
        Me.menuGridViewClick.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdErrors As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cmbFileAlias As System.Windows.Forms.ComboBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents cmbColumnFilter As System.Windows.Forms.ComboBox
    Friend WithEvents lblColumnFilter As System.Windows.Forms.Label
    Friend WithEvents pnlColumnFilter As System.Windows.Forms.Panel
    Friend WithEvents spltFormContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstErrorMessage As System.Windows.Forms.ListView
    Friend WithEvents colMessage As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnApplyCorrections As System.Windows.Forms.Button
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents btnHideMessage As System.Windows.Forms.Button
    Friend WithEvents menuGridViewClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuGridViewClickDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuGridViewClickUnDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colFileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLine As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colErrorID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAction As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOrigianalValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecordNumber As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
