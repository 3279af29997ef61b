<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnForm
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ColumnForm))
    Me.lblComment = New System.Windows.Forms.Label()
    Me.txtComment = New System.Windows.Forms.TextBox()
    Me.txtName = New System.Windows.Forms.TextBox()
    Me.lblColumnName = New System.Windows.Forms.Label()
    Me.spltColumnDetails = New System.Windows.Forms.SplitContainer()
    Me.chkOptional = New System.Windows.Forms.CheckBox()
    Me.lblExpression = New System.Windows.Forms.Label()
    Me.chkAllowNullValues = New System.Windows.Forms.CheckBox()
    Me.txtExpression = New System.Windows.Forms.TextBox()
    Me.lblFieldLength = New System.Windows.Forms.Label()
    Me.lblStartAt = New System.Windows.Forms.Label()
    Me.txtStartAt = New System.Windows.Forms.TextBox()
    Me.txtFieldLength = New System.Windows.Forms.TextBox()
    Me.lblIndex = New System.Windows.Forms.Label()
    Me.txtIndex = New System.Windows.Forms.TextBox()
    Me.lblFormat = New System.Windows.Forms.Label()
    Me.txtDateFormat = New System.Windows.Forms.TextBox()
    Me.lblRules = New System.Windows.Forms.Label()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.ttRules = New System.Windows.Forms.ToolTip(Me.components)
    Me.helpProvider = New System.Windows.Forms.HelpProvider()
    Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
    Me.RulesTreeControl = New FlatFileChecker.RulesTreeControl()
    CType(Me.spltColumnDetails, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.spltColumnDetails.Panel1.SuspendLayout()
    Me.spltColumnDetails.Panel2.SuspendLayout()
    Me.spltColumnDetails.SuspendLayout()
    CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lblComment
    '
    Me.lblComment.AutoSize = True
    Me.lblComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblComment.Location = New System.Drawing.Point(12, 195)
    Me.lblComment.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblComment.Name = "lblComment"
    Me.lblComment.Size = New System.Drawing.Size(59, 13)
    Me.lblComment.TabIndex = 20
    Me.lblComment.Text = "Comments:"
    '
    'txtComment
    '
    Me.txtComment.AcceptsReturn = True
    Me.txtComment.AcceptsTab = True
    Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.txtComment.BackColor = System.Drawing.Color.LemonChiffon
    Me.txtComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtComment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(97, Byte), Integer))
    Me.txtComment.Location = New System.Drawing.Point(15, 212)
    Me.txtComment.Margin = New System.Windows.Forms.Padding(4)
    Me.txtComment.Multiline = True
    Me.txtComment.Name = "txtComment"
    Me.txtComment.Size = New System.Drawing.Size(364, 122)
    Me.txtComment.TabIndex = 4
    '
    'txtName
    '
    Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.helpProvider.SetHelpString(Me.txtName, "Name of the field in the data file. Is required and must not contain dots.")
    Me.txtName.Location = New System.Drawing.Point(18, 34)
    Me.txtName.Margin = New System.Windows.Forms.Padding(4)
    Me.txtName.Name = "txtName"
    Me.helpProvider.SetShowHelp(Me.txtName, True)
    Me.txtName.Size = New System.Drawing.Size(361, 23)
    Me.txtName.TabIndex = 1
    '
    'lblColumnName
    '
    Me.lblColumnName.AutoSize = True
    Me.lblColumnName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblColumnName.Location = New System.Drawing.Point(12, 17)
    Me.lblColumnName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblColumnName.Name = "lblColumnName"
    Me.lblColumnName.Size = New System.Drawing.Size(38, 13)
    Me.lblColumnName.TabIndex = 0
    Me.lblColumnName.Text = "Name:"
    '
    'spltColumnDetails
    '
    Me.spltColumnDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.spltColumnDetails.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.spltColumnDetails.Location = New System.Drawing.Point(10, 10)
    Me.spltColumnDetails.Margin = New System.Windows.Forms.Padding(4)
    Me.spltColumnDetails.Name = "spltColumnDetails"
    '
    'spltColumnDetails.Panel1
    '
    Me.spltColumnDetails.Panel1.BackColor = System.Drawing.SystemColors.ControlDark
    Me.spltColumnDetails.Panel1.Controls.Add(Me.chkOptional)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblExpression)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.chkAllowNullValues)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtExpression)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblFieldLength)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblStartAt)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtStartAt)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtFieldLength)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblIndex)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtIndex)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblFormat)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtDateFormat)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblColumnName)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.lblComment)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtName)
    Me.spltColumnDetails.Panel1.Controls.Add(Me.txtComment)
    '
    'spltColumnDetails.Panel2
    '
    Me.spltColumnDetails.Panel2.BackColor = System.Drawing.Color.LightSteelBlue
    Me.spltColumnDetails.Panel2.Controls.Add(Me.RulesTreeControl)
    Me.spltColumnDetails.Panel2.Controls.Add(Me.lblRules)
    Me.spltColumnDetails.Panel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.spltColumnDetails.Size = New System.Drawing.Size(930, 358)
    Me.spltColumnDetails.SplitterDistance = 398
    Me.spltColumnDetails.SplitterWidth = 5
    Me.spltColumnDetails.TabIndex = 24
    '
    'chkOptional
    '
    Me.chkOptional.AutoSize = True
    Me.chkOptional.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkOptional.Location = New System.Drawing.Point(153, 165)
    Me.chkOptional.Name = "chkOptional"
    Me.chkOptional.Size = New System.Drawing.Size(65, 17)
    Me.chkOptional.TabIndex = 31
    Me.chkOptional.Text = "Optional"
    Me.ttRules.SetToolTip(Me.chkOptional, "Flag defines whether this field can be omitted in the data file.")
    Me.chkOptional.UseVisualStyleBackColor = True
    '
    'lblExpression
    '
    Me.lblExpression.AutoSize = True
    Me.lblExpression.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblExpression.Location = New System.Drawing.Point(15, 61)
    Me.lblExpression.Name = "lblExpression"
    Me.lblExpression.Size = New System.Drawing.Size(61, 13)
    Me.lblExpression.TabIndex = 30
    Me.lblExpression.Text = "Expression:"
    '
    'chkAllowNullValues
    '
    Me.chkAllowNullValues.AutoSize = True
    Me.chkAllowNullValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.helpProvider.SetHelpString(Me.chkAllowNullValues, "Check this box if values in the field are not required.")
    Me.chkAllowNullValues.Location = New System.Drawing.Point(18, 165)
    Me.chkAllowNullValues.Margin = New System.Windows.Forms.Padding(4)
    Me.chkAllowNullValues.Name = "chkAllowNullValues"
    Me.helpProvider.SetShowHelp(Me.chkAllowNullValues, True)
    Me.chkAllowNullValues.Size = New System.Drawing.Size(107, 17)
    Me.chkAllowNullValues.TabIndex = 2
    Me.chkAllowNullValues.Text = "Allow Null Values"
    Me.ttRules.SetToolTip(Me.chkAllowNullValues, "Flag defines wether this field can contain blank values. This flag affects result" & _
            "s of validation, but is not a data rule.")
    Me.chkAllowNullValues.UseVisualStyleBackColor = True
    '
    'txtExpression
    '
    Me.txtExpression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtExpression.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtExpression.Location = New System.Drawing.Point(18, 79)
    Me.txtExpression.Name = "txtExpression"
    Me.txtExpression.Size = New System.Drawing.Size(361, 22)
    Me.txtExpression.TabIndex = 28
    '
    'lblFieldLength
    '
    Me.lblFieldLength.AutoSize = True
    Me.lblFieldLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblFieldLength.Location = New System.Drawing.Point(86, 61)
    Me.lblFieldLength.Name = "lblFieldLength"
    Me.lblFieldLength.Size = New System.Drawing.Size(65, 13)
    Me.lblFieldLength.TabIndex = 27
    Me.lblFieldLength.Text = "Field Length"
    '
    'lblStartAt
    '
    Me.lblStartAt.AutoSize = True
    Me.lblStartAt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblStartAt.Location = New System.Drawing.Point(15, 61)
    Me.lblStartAt.Name = "lblStartAt"
    Me.lblStartAt.Size = New System.Drawing.Size(39, 13)
    Me.lblStartAt.TabIndex = 26
    Me.lblStartAt.Text = "StartAt"
    '
    'txtStartAt
    '
    Me.txtStartAt.Location = New System.Drawing.Point(18, 78)
    Me.txtStartAt.Name = "txtStartAt"
    Me.txtStartAt.Size = New System.Drawing.Size(66, 23)
    Me.txtStartAt.TabIndex = 25
    '
    'txtFieldLength
    '
    Me.txtFieldLength.Location = New System.Drawing.Point(90, 78)
    Me.txtFieldLength.Name = "txtFieldLength"
    Me.txtFieldLength.Size = New System.Drawing.Size(65, 23)
    Me.txtFieldLength.TabIndex = 24
    '
    'lblIndex
    '
    Me.lblIndex.AutoSize = True
    Me.lblIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblIndex.Location = New System.Drawing.Point(12, 62)
    Me.lblIndex.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblIndex.Name = "lblIndex"
    Me.lblIndex.Size = New System.Drawing.Size(108, 13)
    Me.lblIndex.TabIndex = 23
    Me.lblIndex.Text = "Index (position in file):"
    '
    'txtIndex
    '
    Me.txtIndex.Location = New System.Drawing.Point(18, 78)
    Me.txtIndex.Name = "txtIndex"
    Me.txtIndex.Size = New System.Drawing.Size(105, 23)
    Me.txtIndex.TabIndex = 22
    Me.ttRules.SetToolTip(Me.txtIndex, "Zero based index of the field in the data file.")
    '
    'lblFormat
    '
    Me.lblFormat.AutoSize = True
    Me.lblFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblFormat.Location = New System.Drawing.Point(15, 109)
    Me.lblFormat.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblFormat.Name = "lblFormat"
    Me.lblFormat.Size = New System.Drawing.Size(68, 13)
    Me.lblFormat.TabIndex = 21
    Me.lblFormat.Text = "Date Format:"
    '
    'txtDateFormat
    '
    Me.txtDateFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.helpProvider.SetHelpString(Me.txtDateFormat, "Format of the field if it contains dates (ie. dd/MM/yyyy)")
    Me.txtDateFormat.Location = New System.Drawing.Point(18, 126)
    Me.txtDateFormat.Margin = New System.Windows.Forms.Padding(4)
    Me.txtDateFormat.MaximumSize = New System.Drawing.Size(200, 22)
    Me.txtDateFormat.MinimumSize = New System.Drawing.Size(100, 22)
    Me.txtDateFormat.Name = "txtDateFormat"
    Me.helpProvider.SetShowHelp(Me.txtDateFormat, True)
    Me.txtDateFormat.Size = New System.Drawing.Size(150, 23)
    Me.txtDateFormat.TabIndex = 3
    '
    'lblRules
    '
    Me.lblRules.AutoSize = True
    Me.lblRules.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.lblRules.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblRules.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
    Me.lblRules.Location = New System.Drawing.Point(20, 12)
    Me.lblRules.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblRules.Name = "lblRules"
    Me.lblRules.Size = New System.Drawing.Size(97, 16)
    Me.lblRules.TabIndex = 1
    Me.lblRules.Text = "Rule Builder:"
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.Location = New System.Drawing.Point(864, 381)
    Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(76, 25)
    Me.btnCancel.TabIndex = 7
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnOK.Location = New System.Drawing.Point(776, 381)
    Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(76, 25)
    Me.btnOK.TabIndex = 6
    Me.btnOK.Text = "OK"
    Me.btnOK.UseVisualStyleBackColor = True
    '
    'ttRules
    '
    Me.ttRules.ToolTipTitle = "Data Field Form"
    '
    'errProvider
    '
    Me.errProvider.ContainerControl = Me
    '
    'RulesTreeControl
    '
    Me.RulesTreeControl.Location = New System.Drawing.Point(3, 31)
    Me.RulesTreeControl.Name = "RulesTreeControl"
    Me.RulesTreeControl.Size = New System.Drawing.Size(517, 320)
    Me.RulesTreeControl.TabIndex = 2
    '
    'ColumnForm
    '
    Me.AcceptButton = Me.btnOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(952, 419)
    Me.Controls.Add(Me.spltColumnDetails)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.btnCancel)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MinimumSize = New System.Drawing.Size(600, 350)
    Me.Name = "ColumnForm"
    Me.Text = "Field Details"
    Me.spltColumnDetails.Panel1.ResumeLayout(False)
    Me.spltColumnDetails.Panel1.PerformLayout()
    Me.spltColumnDetails.Panel2.ResumeLayout(False)
    Me.spltColumnDetails.Panel2.PerformLayout()
    CType(Me.spltColumnDetails, System.ComponentModel.ISupportInitialize).EndInit()
    Me.spltColumnDetails.ResumeLayout(False)
    CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents lblComment As System.Windows.Forms.Label
  Friend WithEvents txtComment As System.Windows.Forms.TextBox
  Friend WithEvents txtName As System.Windows.Forms.TextBox
  Friend WithEvents lblColumnName As System.Windows.Forms.Label
  Friend WithEvents spltColumnDetails As System.Windows.Forms.SplitContainer
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents chkAllowNullValues As System.Windows.Forms.CheckBox
  Friend WithEvents lblRules As System.Windows.Forms.Label
  Friend WithEvents lblFormat As System.Windows.Forms.Label
  Friend WithEvents txtDateFormat As System.Windows.Forms.TextBox
  Friend WithEvents ttRules As System.Windows.Forms.ToolTip
  Friend WithEvents helpProvider As System.Windows.Forms.HelpProvider
  Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
  Friend WithEvents lblIndex As System.Windows.Forms.Label
  Friend WithEvents txtIndex As System.Windows.Forms.TextBox
  Friend WithEvents lblFieldLength As System.Windows.Forms.Label
  Friend WithEvents lblStartAt As System.Windows.Forms.Label
  Friend WithEvents txtStartAt As System.Windows.Forms.TextBox
  Friend WithEvents txtFieldLength As System.Windows.Forms.TextBox
  Friend WithEvents txtExpression As System.Windows.Forms.TextBox
  Friend WithEvents lblExpression As System.Windows.Forms.Label
  Friend WithEvents chkOptional As System.Windows.Forms.CheckBox
  Friend WithEvents RulesTreeControl As FlatFileChecker.RulesTreeControl
End Class
