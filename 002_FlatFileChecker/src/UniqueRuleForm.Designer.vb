<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UniqueRuleForm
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
        Me.rbSingleColumn = New System.Windows.Forms.RadioButton()
        Me.rbMultiColumn = New System.Windows.Forms.RadioButton()
        Me.lstColumns = New System.Windows.Forms.ListView()
        Me.pnlMultiColumns = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbIndexColumn = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.helpProvider = New System.Windows.Forms.HelpProvider()
        Me.btnActionDetails = New System.Windows.Forms.Button()
        Me.cmbAction = New System.Windows.Forms.ComboBox()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.pnlMultiColumns.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbSingleColumn
        '
        Me.rbSingleColumn.AutoSize = True
        Me.helpProvider.SetHelpString(Me.rbSingleColumn, "Only parent column will be  checked for duplicate values if this option is select" &
        "ed.")
        Me.rbSingleColumn.Location = New System.Drawing.Point(12, 12)
        Me.rbSingleColumn.Name = "rbSingleColumn"
        Me.helpProvider.SetShowHelp(Me.rbSingleColumn, True)
        Me.rbSingleColumn.Size = New System.Drawing.Size(126, 17)
        Me.rbSingleColumn.TabIndex = 0
        Me.rbSingleColumn.TabStop = True
        Me.rbSingleColumn.Text = "Single Column Option"
        Me.rbSingleColumn.UseVisualStyleBackColor = True
        '
        'rbMultiColumn
        '
        Me.rbMultiColumn.AutoSize = True
        Me.helpProvider.SetHelpString(Me.rbMultiColumn, "Combination of columns selected in the list bellow will be checked for duplicate v" &
        "alues.")
        Me.rbMultiColumn.Location = New System.Drawing.Point(12, 47)
        Me.rbMultiColumn.Name = "rbMultiColumn"
        Me.helpProvider.SetShowHelp(Me.rbMultiColumn, True)
        Me.rbMultiColumn.Size = New System.Drawing.Size(138, 17)
        Me.rbMultiColumn.TabIndex = 1
        Me.rbMultiColumn.TabStop = True
        Me.rbMultiColumn.Text = "Select Unique Columns:"
        Me.rbMultiColumn.UseVisualStyleBackColor = True
        '
        'lstColumns
        '
        Me.lstColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstColumns.CheckBoxes = True
        Me.helpProvider.SetHelpString(Me.lstColumns, "Select columns combination of which must be unique for each row in the file.")
        Me.lstColumns.Location = New System.Drawing.Point(9, 3)
        Me.lstColumns.Name = "lstColumns"
        Me.helpProvider.SetShowHelp(Me.lstColumns, True)
        Me.lstColumns.Size = New System.Drawing.Size(326, 172)
        Me.lstColumns.TabIndex = 2
        Me.lstColumns.UseCompatibleStateImageBehavior = False
        Me.lstColumns.View = System.Windows.Forms.View.List
        '
        'pnlMultiColumns
        '
        Me.pnlMultiColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMultiColumns.Controls.Add(Me.Label1)
        Me.pnlMultiColumns.Controls.Add(Me.cmbIndexColumn)
        Me.pnlMultiColumns.Controls.Add(Me.lstColumns)
        Me.pnlMultiColumns.Location = New System.Drawing.Point(3, 75)
        Me.pnlMultiColumns.Name = "pnlMultiColumns"
        Me.pnlMultiColumns.Size = New System.Drawing.Size(338, 219)
        Me.pnlMultiColumns.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 191)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Index Column:"
        '
        'cmbIndexColumn
        '
        Me.cmbIndexColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbIndexColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndexColumn.FormattingEnabled = True
        Me.helpProvider.SetHelpString(Me.cmbIndexColumn, "Column that will be index for processing of the unique constraint.  For best perfo" &
        "mance choose a column that contains many distinct values.")
        Me.cmbIndexColumn.Location = New System.Drawing.Point(111, 188)
        Me.cmbIndexColumn.MinimumSize = New System.Drawing.Size(100, 0)
        Me.cmbIndexColumn.Name = "cmbIndexColumn"
        Me.helpProvider.SetShowHelp(Me.cmbIndexColumn, True)
        Me.cmbIndexColumn.Size = New System.Drawing.Size(174, 21)
        Me.cmbIndexColumn.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(179, 318)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(265, 318)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(76, 25)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'btnActionDetails
        '
        Me.btnActionDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnActionDetails.Location = New System.Drawing.Point(208, 39)
        Me.btnActionDetails.Name = "btnActionDetails"
        Me.btnActionDetails.Size = New System.Drawing.Size(130, 25)
        Me.btnActionDetails.TabIndex = 6
        Me.btnActionDetails.Text = "Details..."
        Me.btnActionDetails.UseVisualStyleBackColor = True
        '
        'cmbAction
        '
        Me.cmbAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAction.FormattingEnabled = True
        Me.cmbAction.Items.AddRange(New Object() {"", "Merge", "Report"})
        Me.cmbAction.Location = New System.Drawing.Point(251, 12)
        Me.cmbAction.Name = "cmbAction"
        Me.cmbAction.Size = New System.Drawing.Size(87, 21)
        Me.cmbAction.TabIndex = 7
        '
        'lblAction
        '
        Me.lblAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAction.AutoSize = True
        Me.lblAction.Location = New System.Drawing.Point(205, 16)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(40, 13)
        Me.lblAction.TabIndex = 8
        Me.lblAction.Text = "Action:"
        '
        'UniqueRuleForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 362)
        Me.Controls.Add(Me.lblAction)
        Me.Controls.Add(Me.cmbAction)
        Me.Controls.Add(Me.btnActionDetails)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlMultiColumns)
        Me.Controls.Add(Me.rbMultiColumn)
        Me.Controls.Add(Me.rbSingleColumn)
        Me.MaximumSize = New System.Drawing.Size(500, 400)
        Me.MinimumSize = New System.Drawing.Size(350, 300)
        Me.Name = "UniqueRuleForm"
        Me.Text = "Unique Constraint"
        Me.pnlMultiColumns.ResumeLayout(False)
        Me.pnlMultiColumns.PerformLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbSingleColumn As System.Windows.Forms.RadioButton
    Friend WithEvents rbMultiColumn As System.Windows.Forms.RadioButton
    Friend WithEvents lstColumns As System.Windows.Forms.ListView
    Friend WithEvents pnlMultiColumns As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbIndexColumn As System.Windows.Forms.ComboBox
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents helpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents btnActionDetails As System.Windows.Forms.Button
    Friend WithEvents cmbAction As System.Windows.Forms.ComboBox
    Friend WithEvents lblAction As System.Windows.Forms.Label
End Class
