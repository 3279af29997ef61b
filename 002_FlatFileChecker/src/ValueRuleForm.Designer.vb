<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValueRuleForm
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
        components = New System.ComponentModel.Container()
        pnlValueCheck = New System.Windows.Forms.Panel()
        btnResize = New System.Windows.Forms.Button()
        txtFunction = New System.Windows.Forms.TextBox()
        btnOK = New System.Windows.Forms.Button()
        btnCancel = New System.Windows.Forms.Button()
        cmbColumn = New System.Windows.Forms.ComboBox()
        cmbCondition = New System.Windows.Forms.ComboBox()
        cmbFileAlias = New System.Windows.Forms.ComboBox()
        txtValue = New System.Windows.Forms.TextBox()
        errProvider = New System.Windows.Forms.ErrorProvider(components)
        pnlValueCheck.SuspendLayout()
        CType(errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' pnlValueCheck
        ' 
        pnlValueCheck.BackColor = Color.FromArgb(CByte(192), CByte(192), CByte(255))
        pnlValueCheck.BorderStyle = BorderStyle.FixedSingle
        pnlValueCheck.Controls.Add(btnResize)
        pnlValueCheck.Controls.Add(txtFunction)
        pnlValueCheck.Controls.Add(btnOK)
        pnlValueCheck.Controls.Add(btnCancel)
        pnlValueCheck.Controls.Add(cmbColumn)
        pnlValueCheck.Controls.Add(cmbCondition)
        pnlValueCheck.Controls.Add(cmbFileAlias)
        pnlValueCheck.Controls.Add(txtValue)
        pnlValueCheck.Location = New Point(0, 0)
        pnlValueCheck.Margin = New Padding(4)
        pnlValueCheck.Name = "pnlValueCheck"
        pnlValueCheck.Size = New Size(579, 46)
        pnlValueCheck.TabIndex = 31
        ' 
        ' btnResize
        ' 
        btnResize.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        btnResize.BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        btnResize.FlatStyle = FlatStyle.Flat
        btnResize.Location = New Point(572, 3)
        btnResize.Name = "btnResize"
        btnResize.Size = New Size(6, 40)
        btnResize.TabIndex = 14
        btnResize.Text = "Button1"
        btnResize.UseVisualStyleBackColor = False
        ' 
        ' txtFunction
        ' 
        txtFunction.BackColor = SystemColors.ActiveCaption
        txtFunction.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtFunction.ForeColor = SystemColors.WindowText
        txtFunction.Location = New Point(11, 12)
        txtFunction.Margin = New Padding(4)
        txtFunction.Name = "txtFunction"
        txtFunction.ReadOnly = True
        txtFunction.Size = New Size(62, 23)
        txtFunction.TabIndex = 0
        txtFunction.TextAlign = HorizontalAlignment.Center
        txtFunction.Visible = False
        ' 
        ' btnOK
        ' 
        btnOK.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        btnOK.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnOK.ForeColor = Color.DarkGreen
        btnOK.Location = New Point(549, 23)
        btnOK.Margin = New Padding(4)
        btnOK.Name = "btnOK"
        btnOK.Size = New Size(24, 22)
        btnOK.TabIndex = 6
        btnOK.Text = "Y"
        btnOK.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        btnCancel.Image = My.Resources.Resources.close
        btnCancel.Location = New Point(549, -1)
        btnCancel.Margin = New Padding(4)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(24, 22)
        btnCancel.TabIndex = 5
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' cmbColumn
        ' 
        cmbColumn.DropDownStyle = ComboBoxStyle.DropDownList
        cmbColumn.DropDownWidth = 150
        cmbColumn.FormattingEnabled = True
        cmbColumn.Location = New Point(207, 11)
        cmbColumn.Margin = New Padding(4)
        cmbColumn.Name = "cmbColumn"
        cmbColumn.Size = New Size(116, 21)
        cmbColumn.TabIndex = 2
        ' 
        ' cmbCondition
        ' 
        cmbCondition.DropDownStyle = ComboBoxStyle.DropDownList
        cmbCondition.FormattingEnabled = True
        cmbCondition.Items.AddRange(New Object() {"=", "!=", ">=", "<=", ">", "<", "IN", "LIKE", "BETWEEN", "REGEXP"})
        cmbCondition.Location = New Point(328, 11)
        cmbCondition.Margin = New Padding(4)
        cmbCondition.Name = "cmbCondition"
        cmbCondition.Size = New Size(89, 21)
        cmbCondition.TabIndex = 3
        ' 
        ' cmbFileAlias
        ' 
        cmbFileAlias.DropDownStyle = ComboBoxStyle.DropDownList
        cmbFileAlias.DropDownWidth = 150
        cmbFileAlias.FormattingEnabled = True
        cmbFileAlias.Location = New Point(81, 11)
        cmbFileAlias.Margin = New Padding(4)
        cmbFileAlias.Name = "cmbFileAlias"
        cmbFileAlias.Size = New Size(116, 21)
        cmbFileAlias.TabIndex = 1
        ' 
        ' txtValue
        ' 
        txtValue.Location = New Point(427, 12)
        txtValue.Margin = New Padding(4)
        txtValue.Name = "txtValue"
        txtValue.Size = New Size(114, 20)
        txtValue.TabIndex = 4
        ' 
        ' errProvider
        ' 
        errProvider.ContainerControl = Me
        ' 
        ' frmValueRule
        ' 
        AcceptButton = btnOK
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(579, 48)
        Controls.Add(pnlValueCheck)
        FormBorderStyle = FormBorderStyle.None
        Name = "frmValueRule"
        StartPosition = FormStartPosition.Manual
        Text = "frmValueRule"
        pnlValueCheck.ResumeLayout(False)
        pnlValueCheck.PerformLayout()
        CType(errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents pnlValueCheck As Panel
    Friend WithEvents btnResize As Button
    Friend WithEvents txtFunction As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents cmbColumn As ComboBox
    Friend WithEvents cmbCondition As ComboBox
    Friend WithEvents cmbFileAlias As ComboBox
    Friend WithEvents txtValue As TextBox
    Friend WithEvents errProvider As ErrorProvider
End Class
