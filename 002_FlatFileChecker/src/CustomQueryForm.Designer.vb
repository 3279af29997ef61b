Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomQueryForm
    Inherits QueryForm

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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomQueryForm))
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.hlpProvider = New System.Windows.Forms.HelpProvider()
        Me.cmbConnection = New System.Windows.Forms.ComboBox()
        Me.lstWhere = New System.Windows.Forms.ListBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.rbMap = New System.Windows.Forms.RadioButton()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.txtFieldName = New System.Windows.Forms.TextBox()
        Me.btnCancelChanges = New System.Windows.Forms.Button()
        Me.menuDeleteCondition = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pctDatabase = New System.Windows.Forms.PictureBox()
        Me.lblConnection = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlCardinality = New System.Windows.Forms.Panel()
        Me.txtCardinality = New System.Windows.Forms.TextBox()
        Me.cmbOperator = New System.Windows.Forms.ComboBox()
        Me.rbRowCount = New System.Windows.Forms.RadioButton()
        Me.rbNotExists = New System.Windows.Forms.RadioButton()
        Me.rbExists = New System.Windows.Forms.RadioButton()
        Me.lblWhere = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cmbFieldOperator = New System.Windows.Forms.ComboBox()
        Me.lblFieldName = New System.Windows.Forms.Label()
        Me.lblFieldOperator = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.rbValue = New System.Windows.Forms.RadioButton()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.pnlWhereFieldDetails = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnConnections = New FlatFileChecker.RoundButton()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menuDeleteCondition.SuspendLayout()
        CType(Me.pctDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCardinality.SuspendLayout()
        Me.pnlWhereFieldDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'cmbConnection
        '
        Me.cmbConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnection.FormattingEnabled = True
        Me.hlpProvider.SetHelpString(Me.cmbConnection, "Connection to the database that query will be executed against.")
        Me.cmbConnection.Location = New System.Drawing.Point(147, 17)
        Me.cmbConnection.Name = "cmbConnection"
        Me.hlpProvider.SetShowHelp(Me.cmbConnection, True)
        Me.cmbConnection.Size = New System.Drawing.Size(176, 21)
        Me.cmbConnection.TabIndex = 1
        '
        'lstWhere
        '
        Me.lstWhere.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstWhere.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstWhere.FormattingEnabled = True
        Me.hlpProvider.SetHelpKeyword(Me.lstWhere, "List of conditions in the where clause of the query.")
        Me.hlpProvider.SetHelpString(Me.lstWhere, "Conditions in the where clause of the query to the database.")
        Me.lstWhere.Location = New System.Drawing.Point(14, 240)
        Me.lstWhere.Name = "lstWhere"
        Me.hlpProvider.SetShowHelp(Me.lstWhere, True)
        Me.lstWhere.Size = New System.Drawing.Size(451, 69)
        Me.lstWhere.TabIndex = 9
        '
        'txtFrom
        '
        Me.txtFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlpProvider.SetHelpString(Me.txtFrom, "From clause of the query (table name or inner join expression).")
        Me.txtFrom.Location = New System.Drawing.Point(147, 91)
        Me.txtFrom.Multiline = True
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.hlpProvider.SetShowHelp(Me.txtFrom, True)
        Me.txtFrom.Size = New System.Drawing.Size(318, 98)
        Me.txtFrom.TabIndex = 8
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.hlpProvider.SetHelpString(Me.cmbType, "OleDb type of the field in the database.")
        Me.cmbType.Items.AddRange(New Object() {"Varchar", "Date", "Integer"})
        Me.cmbType.Location = New System.Drawing.Point(13, 23)
        Me.cmbType.Name = "cmbType"
        Me.hlpProvider.SetShowHelp(Me.cmbType, True)
        Me.cmbType.Size = New System.Drawing.Size(106, 21)
        Me.cmbType.TabIndex = 12
        '
        'btnAdd
        '
        Me.hlpProvider.SetHelpString(Me.btnAdd, "Adds condition to the where clause.")
        Me.btnAdd.Location = New System.Drawing.Point(206, 113)
        Me.btnAdd.Name = "btnAdd"
        Me.hlpProvider.SetShowHelp(Me.btnAdd, True)
        Me.btnAdd.Size = New System.Drawing.Size(76, 25)
        Me.btnAdd.TabIndex = 16
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.hlpProvider.SetHelpString(Me.btnUpdate, "Updates condition details.")
        Me.btnUpdate.Location = New System.Drawing.Point(288, 113)
        Me.btnUpdate.Name = "btnUpdate"
        Me.hlpProvider.SetShowHelp(Me.btnUpdate, True)
        Me.btnUpdate.Size = New System.Drawing.Size(76, 25)
        Me.btnUpdate.TabIndex = 17
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'rbMap
        '
        Me.rbMap.AutoSize = True
        Me.hlpProvider.SetHelpString(Me.rbMap, "If map to field is selected, then condition will use current value from the file that ")
        Me.rbMap.Location = New System.Drawing.Point(13, 88)
        Me.rbMap.Name = "rbMap"
        Me.hlpProvider.SetShowHelp(Me.rbMap, True)
        Me.rbMap.Size = New System.Drawing.Size(74, 17)
        Me.rbMap.TabIndex = 11
        Me.rbMap.Text = "Map to file"
        Me.rbMap.UseVisualStyleBackColor = True
        '
        'txtValue
        '
        Me.hlpProvider.SetHelpString(Me.txtValue, "Benchmark value for the condition.")
        Me.txtValue.Location = New System.Drawing.Point(222, 87)
        Me.txtValue.Name = "txtValue"
        Me.hlpProvider.SetShowHelp(Me.txtValue, True)
        Me.txtValue.Size = New System.Drawing.Size(210, 20)
        Me.txtValue.TabIndex = 15
        '
        'txtFieldName
        '
        Me.hlpProvider.SetHelpString(Me.txtFieldName, "Field name in the database (can include table alias if its used in the from clause" & _
                ").")
        Me.txtFieldName.Location = New System.Drawing.Point(222, 23)
        Me.txtFieldName.Name = "txtFieldName"
        Me.hlpProvider.SetShowHelp(Me.txtFieldName, True)
        Me.txtFieldName.Size = New System.Drawing.Size(210, 20)
        Me.txtFieldName.TabIndex = 13
        '
        'btnCancelChanges
        '
        Me.hlpProvider.SetHelpString(Me.btnCancelChanges, "Adds condition to the where clause.")
        Me.btnCancelChanges.Location = New System.Drawing.Point(370, 113)
        Me.btnCancelChanges.Name = "btnCancelChanges"
        Me.hlpProvider.SetShowHelp(Me.btnCancelChanges, True)
        Me.btnCancelChanges.Size = New System.Drawing.Size(76, 25)
        Me.btnCancelChanges.TabIndex = 33
        Me.btnCancelChanges.Text = "Cancel"
        Me.btnCancelChanges.UseVisualStyleBackColor = True
        '
        'menuDeleteCondition
        '
        Me.menuDeleteCondition.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.EditToolStripMenuItem})
        Me.menuDeleteCondition.Name = "menuDeleteCondition"
        Me.menuDeleteCondition.Size = New System.Drawing.Size(108, 48)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'pctDatabase
        '
        Me.pctDatabase.Image = CType(resources.GetObject("pctDatabase.Image"), System.Drawing.Image)
        Me.pctDatabase.Location = New System.Drawing.Point(6, 18)
        Me.pctDatabase.Name = "pctDatabase"
        Me.pctDatabase.Size = New System.Drawing.Size(20, 20)
        Me.pctDatabase.TabIndex = 13
        Me.pctDatabase.TabStop = False
        '
        'lblConnection
        '
        Me.lblConnection.AutoSize = True
        Me.lblConnection.Location = New System.Drawing.Point(23, 20)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(95, 13)
        Me.lblConnection.TabIndex = 12
        Me.lblConnection.Text = "Connection Name:"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(303, 476)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 25)
        Me.btnOK.TabIndex = 18
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlCardinality
        '
        Me.pnlCardinality.Controls.Add(Me.txtCardinality)
        Me.pnlCardinality.Controls.Add(Me.cmbOperator)
        Me.pnlCardinality.Controls.Add(Me.rbRowCount)
        Me.pnlCardinality.Controls.Add(Me.rbNotExists)
        Me.pnlCardinality.Controls.Add(Me.rbExists)
        Me.pnlCardinality.Location = New System.Drawing.Point(19, 78)
        Me.pnlCardinality.Name = "pnlCardinality"
        Me.pnlCardinality.Size = New System.Drawing.Size(113, 111)
        Me.pnlCardinality.TabIndex = 2
        '
        'txtCardinality
        '
        Me.txtCardinality.Location = New System.Drawing.Point(60, 84)
        Me.txtCardinality.Name = "txtCardinality"
        Me.txtCardinality.Size = New System.Drawing.Size(39, 20)
        Me.txtCardinality.TabIndex = 7
        Me.txtCardinality.Visible = False
        '
        'cmbOperator
        '
        Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperator.FormattingEnabled = True
        Me.cmbOperator.Items.AddRange(New Object() {"=", "!=", ">", "<", ">=", "<="})
        Me.cmbOperator.Location = New System.Drawing.Point(9, 83)
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Size = New System.Drawing.Size(45, 21)
        Me.cmbOperator.TabIndex = 6
        Me.cmbOperator.Visible = False
        '
        'rbRowCount
        '
        Me.rbRowCount.AutoSize = True
        Me.rbRowCount.Location = New System.Drawing.Point(9, 60)
        Me.rbRowCount.Name = "rbRowCount"
        Me.rbRowCount.Size = New System.Drawing.Size(75, 17)
        Me.rbRowCount.TabIndex = 5
        Me.rbRowCount.TabStop = True
        Me.rbRowCount.Text = "RowCount"
        Me.rbRowCount.UseVisualStyleBackColor = True
        '
        'rbNotExists
        '
        Me.rbNotExists.AutoSize = True
        Me.rbNotExists.Location = New System.Drawing.Point(9, 37)
        Me.rbNotExists.Name = "rbNotExists"
        Me.rbNotExists.Size = New System.Drawing.Size(72, 17)
        Me.rbNotExists.TabIndex = 4
        Me.rbNotExists.TabStop = True
        Me.rbNotExists.Text = "Not Exists"
        Me.rbNotExists.UseVisualStyleBackColor = True
        '
        'rbExists
        '
        Me.rbExists.AutoSize = True
        Me.rbExists.Location = New System.Drawing.Point(9, 14)
        Me.rbExists.Name = "rbExists"
        Me.rbExists.Size = New System.Drawing.Size(52, 17)
        Me.rbExists.TabIndex = 3
        Me.rbExists.TabStop = True
        Me.rbExists.Text = "Exists"
        Me.rbExists.UseVisualStyleBackColor = True
        '
        'lblWhere
        '
        Me.lblWhere.AutoSize = True
        Me.lblWhere.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhere.Location = New System.Drawing.Point(12, 221)
        Me.lblWhere.Name = "lblWhere"
        Me.lblWhere.Size = New System.Drawing.Size(51, 16)
        Me.lblWhere.TabIndex = 35
        Me.lblWhere.Text = "Where:"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(144, 72)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(66, 13)
        Me.lblFrom.TabIndex = 1
        Me.lblFrom.Text = "Select From:"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(6, 208)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(470, 2)
        Me.Panel1.TabIndex = 282
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(389, 476)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 25)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cmbFieldOperator
        '
        Me.cmbFieldOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldOperator.FormattingEnabled = True
        Me.cmbFieldOperator.ItemHeight = 13
        Me.cmbFieldOperator.Items.AddRange(New Object() {"=", "!=", ">", "<", ">=", "<=", "LIKE", "BETWEEN", "REGEXP"})
        Me.cmbFieldOperator.Location = New System.Drawing.Point(222, 56)
        Me.cmbFieldOperator.Name = "cmbFieldOperator"
        Me.cmbFieldOperator.Size = New System.Drawing.Size(86, 21)
        Me.cmbFieldOperator.TabIndex = 14
        '
        'lblFieldName
        '
        Me.lblFieldName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFieldName.AutoSize = True
        Me.lblFieldName.Location = New System.Drawing.Point(153, 26)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(63, 13)
        Me.lblFieldName.TabIndex = 25
        Me.lblFieldName.Text = "Field Name:"
        '
        'lblFieldOperator
        '
        Me.lblFieldOperator.AutoSize = True
        Me.lblFieldOperator.Location = New System.Drawing.Point(165, 59)
        Me.lblFieldOperator.Name = "lblFieldOperator"
        Me.lblFieldOperator.Size = New System.Drawing.Size(51, 13)
        Me.lblFieldOperator.TabIndex = 26
        Me.lblFieldOperator.Text = "Operator:"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(10, 7)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(59, 13)
        Me.lblType.TabIndex = 28
        Me.lblType.Text = "Field Type:"
        '
        'rbValue
        '
        Me.rbValue.AutoSize = True
        Me.rbValue.Checked = True
        Me.rbValue.Location = New System.Drawing.Point(13, 57)
        Me.rbValue.Name = "rbValue"
        Me.rbValue.Size = New System.Drawing.Size(52, 17)
        Me.rbValue.TabIndex = 10
        Me.rbValue.TabStop = True
        Me.rbValue.Text = "Value"
        Me.rbValue.UseVisualStyleBackColor = True
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(179, 90)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(37, 13)
        Me.lblValue.TabIndex = 32
        Me.lblValue.Text = "Value:"
        '
        'pnlWhereFieldDetails
        '
        Me.pnlWhereFieldDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlWhereFieldDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWhereFieldDetails.Controls.Add(Me.btnCancelChanges)
        Me.pnlWhereFieldDetails.Controls.Add(Me.txtFieldName)
        Me.pnlWhereFieldDetails.Controls.Add(Me.lblValue)
        Me.pnlWhereFieldDetails.Controls.Add(Me.txtValue)
        Me.pnlWhereFieldDetails.Controls.Add(Me.rbMap)
        Me.pnlWhereFieldDetails.Controls.Add(Me.rbValue)
        Me.pnlWhereFieldDetails.Controls.Add(Me.lblType)
        Me.pnlWhereFieldDetails.Controls.Add(Me.lblFieldOperator)
        Me.pnlWhereFieldDetails.Controls.Add(Me.lblFieldName)
        Me.pnlWhereFieldDetails.Controls.Add(Me.btnUpdate)
        Me.pnlWhereFieldDetails.Controls.Add(Me.btnAdd)
        Me.pnlWhereFieldDetails.Controls.Add(Me.cmbType)
        Me.pnlWhereFieldDetails.Controls.Add(Me.cmbFieldOperator)
        Me.pnlWhereFieldDetails.Location = New System.Drawing.Point(14, 314)
        Me.pnlWhereFieldDetails.Name = "pnlWhereFieldDetails"
        Me.pnlWhereFieldDetails.Size = New System.Drawing.Size(451, 156)
        Me.pnlWhereFieldDetails.TabIndex = 10
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(6, 55)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(470, 2)
        Me.Panel2.TabIndex = 283
        '
        'btnConnections
        '
        Me.btnConnections.Location = New System.Drawing.Point(329, 17)
        Me.btnConnections.Name = "btnConnections"
        Me.btnConnections.Size = New System.Drawing.Size(21, 21)
        Me.btnConnections.TabIndex = 284
        '
        'CustomQueryForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 513)
        Me.Controls.Add(Me.btnConnections)
        Me.Controls.Add(Me.pnlWhereFieldDetails)
        Me.Controls.Add(Me.lstWhere)
        Me.Controls.Add(Me.lblWhere)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlCardinality)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cmbConnection)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.txtFrom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximumSize = New System.Drawing.Size(700, 800)
        Me.MinimumSize = New System.Drawing.Size(500, 540)
        Me.Name = "CustomQueryForm"
        Me.Text = "Custom Query"
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menuDeleteCondition.ResumeLayout(False)
        CType(Me.pctDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCardinality.ResumeLayout(False)
        Me.pnlCardinality.PerformLayout()
        Me.pnlWhereFieldDetails.ResumeLayout(False)
        Me.pnlWhereFieldDetails.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents errProvider As ErrorProvider
    Friend WithEvents hlpProvider As HelpProvider
    Friend WithEvents menuDeleteCondition As ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Panel2 As Panel
    Friend WithEvents pnlWhereFieldDetails As Panel
    Friend WithEvents txtFieldName As TextBox
    Friend WithEvents lblValue As Label
    Friend WithEvents txtValue As TextBox
    Friend WithEvents rbMap As RadioButton
    Friend WithEvents rbValue As RadioButton
    Friend WithEvents lblType As Label
    Friend WithEvents lblFieldOperator As Label
    Friend WithEvents lblFieldName As Label
    Friend WithEvents btnUpdate As Button
    Friend WithEvents btnAdd As Button
    Friend WithEvents cmbType As ComboBox
    Friend WithEvents cmbFieldOperator As ComboBox
    Friend WithEvents lstWhere As ListBox
    Friend WithEvents lblWhere As Label
    Friend WithEvents pnlCardinality As Panel
    Friend WithEvents txtCardinality As TextBox
    Friend WithEvents cmbOperator As ComboBox
    Friend WithEvents rbRowCount As RadioButton
    Friend WithEvents rbNotExists As RadioButton
    Friend WithEvents rbExists As RadioButton
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblConnection As Label
    Friend WithEvents cmbConnection As ComboBox
    Friend WithEvents lblFrom As Label
    Friend WithEvents txtFrom As TextBox
    Friend WithEvents pctDatabase As PictureBox
    Friend WithEvents btnCancelChanges As Button
    Friend WithEvents btnConnections As RoundButton
End Class
