<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompareRuleForm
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
        Me.cmbColumn = New System.Windows.Forms.ComboBox
        Me.cmbCondition = New System.Windows.Forms.ComboBox
        Me.cmbFileAlias = New System.Windows.Forms.ComboBox
        Me.cmbColumn2 = New System.Windows.Forms.ComboBox
        Me.cmbFileAlias2 = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblField1 = New System.Windows.Forms.Label
        Me.lblField2 = New System.Windows.Forms.Label
        Me.lblOperator = New System.Windows.Forms.Label
        Me.chkNullsEqual = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'cmbColumn
        '
        Me.cmbColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumn.DropDownWidth = 150
        Me.cmbColumn.FormattingEnabled = True
        Me.cmbColumn.Location = New System.Drawing.Point(230, 29)
        Me.cmbColumn.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbColumn.Name = "cmbColumn"
        Me.cmbColumn.Size = New System.Drawing.Size(128, 21)
        Me.cmbColumn.TabIndex = 5
        '
        'cmbCondition
        '
        Me.cmbCondition.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.FormattingEnabled = True
        Me.cmbCondition.Items.AddRange(New Object() {"=", "!=", ">", ">=", "<", "<="})
        Me.cmbCondition.Location = New System.Drawing.Point(12, 47)
        Me.cmbCondition.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(57, 21)
        Me.cmbCondition.TabIndex = 6
        '
        'cmbFileAlias
        '
        Me.cmbFileAlias.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileAlias.DropDownWidth = 150
        Me.cmbFileAlias.FormattingEnabled = True
        Me.cmbFileAlias.Location = New System.Drawing.Point(77, 29)
        Me.cmbFileAlias.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbFileAlias.Name = "cmbFileAlias"
        Me.cmbFileAlias.Size = New System.Drawing.Size(145, 21)
        Me.cmbFileAlias.TabIndex = 4
        '
        'cmbColumn2
        '
        Me.cmbColumn2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbColumn2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumn2.DropDownWidth = 150
        Me.cmbColumn2.FormattingEnabled = True
        Me.cmbColumn2.Location = New System.Drawing.Point(230, 69)
        Me.cmbColumn2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbColumn2.Name = "cmbColumn2"
        Me.cmbColumn2.Size = New System.Drawing.Size(128, 21)
        Me.cmbColumn2.TabIndex = 8
        '
        'cmbFileAlias2
        '
        Me.cmbFileAlias2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileAlias2.DropDownWidth = 150
        Me.cmbFileAlias2.FormattingEnabled = True
        Me.cmbFileAlias2.Location = New System.Drawing.Point(77, 69)
        Me.cmbFileAlias2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbFileAlias2.Name = "cmbFileAlias2"
        Me.cmbFileAlias2.Size = New System.Drawing.Size(145, 21)
        Me.cmbFileAlias2.TabIndex = 7
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(200, 134)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 25)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(282, 134)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 25)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblField1
        '
        Me.lblField1.AutoSize = True
        Me.lblField1.Location = New System.Drawing.Point(76, 12)
        Me.lblField1.Name = "lblField1"
        Me.lblField1.Size = New System.Drawing.Size(54, 13)
        Me.lblField1.TabIndex = 11
        Me.lblField1.Text = "First Field:"
        '
        'lblField2
        '
        Me.lblField2.AutoSize = True
        Me.lblField2.Location = New System.Drawing.Point(76, 55)
        Me.lblField2.Name = "lblField2"
        Me.lblField2.Size = New System.Drawing.Size(72, 13)
        Me.lblField2.TabIndex = 12
        Me.lblField2.Text = "Second Field:"
        '
        'lblOperator
        '
        Me.lblOperator.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Location = New System.Drawing.Point(9, 33)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(51, 13)
        Me.lblOperator.TabIndex = 13
        Me.lblOperator.Text = "Operator:"
        '
        'chkNullsEqual
        '
        Me.chkNullsEqual.AutoSize = True
        Me.chkNullsEqual.Location = New System.Drawing.Point(12, 109)
        Me.chkNullsEqual.Name = "chkNullsEqual"
        Me.chkNullsEqual.Size = New System.Drawing.Size(213, 17)
        Me.chkNullsEqual.TabIndex = 14
        Me.chkNullsEqual.Text = "Treat two NULL/Empty values as equal"
        Me.chkNullsEqual.UseVisualStyleBackColor = True
        '
        'frmComapareRule
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(371, 171)
        Me.Controls.Add(Me.chkNullsEqual)
        Me.Controls.Add(Me.lblOperator)
        Me.Controls.Add(Me.lblField2)
        Me.Controls.Add(Me.lblField1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbColumn2)
        Me.Controls.Add(Me.cmbFileAlias2)
        Me.Controls.Add(Me.cmbColumn)
        Me.Controls.Add(Me.cmbCondition)
        Me.Controls.Add(Me.cmbFileAlias)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmComapareRule"
        Me.Text = "Compare values"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbColumn As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFileAlias As System.Windows.Forms.ComboBox
    Friend WithEvents cmbColumn2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFileAlias2 As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblField1 As System.Windows.Forms.Label
    Friend WithEvents lblField2 As System.Windows.Forms.Label
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents chkNullsEqual As System.Windows.Forms.CheckBox
End Class
