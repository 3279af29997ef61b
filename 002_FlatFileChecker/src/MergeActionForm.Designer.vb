<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MergeActionForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmbDestinationColumn = New System.Windows.Forms.ComboBox()
        Me.lblDestinationColumn = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tbpConcatenate = New System.Windows.Forms.TabPage()
        Me.pnlSourceColumn = New System.Windows.Forms.Panel()
        Me.lblSourceColumn = New System.Windows.Forms.Label()
        Me.cmbSourceColumn = New System.Windows.Forms.ComboBox()
        Me.txtJoinWith = New System.Windows.Forms.TextBox()
        Me.lblJoinWith = New System.Windows.Forms.Label()
        Me.lblEndWith = New System.Windows.Forms.Label()
        Me.cmbEndWith = New System.Windows.Forms.ComboBox()
        Me.lblStartWith = New System.Windows.Forms.Label()
        Me.cmbStartWith = New System.Windows.Forms.ComboBox()
        Me.tbOperations = New System.Windows.Forms.TabControl()
        Me.helpProvider = New System.Windows.Forms.HelpProvider()
        Me.errorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbpConcatenate.SuspendLayout()
        Me.pnlSourceColumn.SuspendLayout()
        Me.tbOperations.SuspendLayout()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbDestinationColumn
        '
        Me.cmbDestinationColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDestinationColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDestinationColumn.FormattingEnabled = True
        Me.helpProvider.SetHelpString(Me.cmbDestinationColumn, "Value of master record in this column will be replaced with result of aggregation" & _
                " defined by the form.")
        Me.cmbDestinationColumn.Location = New System.Drawing.Point(15, 36)
        Me.cmbDestinationColumn.Name = "cmbDestinationColumn"
        Me.helpProvider.SetShowHelp(Me.cmbDestinationColumn, True)
        Me.cmbDestinationColumn.Size = New System.Drawing.Size(247, 21)
        Me.cmbDestinationColumn.TabIndex = 1
        '
        'lblDestinationColumn
        '
        Me.lblDestinationColumn.AutoSize = True
        Me.lblDestinationColumn.Location = New System.Drawing.Point(12, 20)
        Me.lblDestinationColumn.Name = "lblDestinationColumn"
        Me.lblDestinationColumn.Size = New System.Drawing.Size(98, 13)
        Me.lblDestinationColumn.TabIndex = 1
        Me.lblDestinationColumn.Text = "Destination Column"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(104, 327)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 25)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(186, 327)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 25)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tbpConcatenate
        '
        Me.tbpConcatenate.Controls.Add(Me.pnlSourceColumn)
        Me.tbpConcatenate.Controls.Add(Me.lblEndWith)
        Me.tbpConcatenate.Controls.Add(Me.cmbEndWith)
        Me.tbpConcatenate.Controls.Add(Me.lblStartWith)
        Me.tbpConcatenate.Controls.Add(Me.cmbStartWith)
        Me.tbpConcatenate.Location = New System.Drawing.Point(4, 22)
        Me.tbpConcatenate.Name = "tbpConcatenate"
        Me.tbpConcatenate.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpConcatenate.Size = New System.Drawing.Size(240, 220)
        Me.tbpConcatenate.TabIndex = 0
        Me.tbpConcatenate.Text = "Concatenate"
        Me.tbpConcatenate.UseVisualStyleBackColor = True
        '
        'pnlSourceColumn
        '
        Me.pnlSourceColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSourceColumn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSourceColumn.Controls.Add(Me.lblSourceColumn)
        Me.pnlSourceColumn.Controls.Add(Me.cmbSourceColumn)
        Me.pnlSourceColumn.Controls.Add(Me.txtJoinWith)
        Me.pnlSourceColumn.Controls.Add(Me.lblJoinWith)
        Me.pnlSourceColumn.Location = New System.Drawing.Point(24, 54)
        Me.pnlSourceColumn.Name = "pnlSourceColumn"
        Me.pnlSourceColumn.Size = New System.Drawing.Size(194, 98)
        Me.pnlSourceColumn.TabIndex = 4
        '
        'lblSourceColumn
        '
        Me.lblSourceColumn.AutoSize = True
        Me.lblSourceColumn.Location = New System.Drawing.Point(14, 7)
        Me.lblSourceColumn.Name = "lblSourceColumn"
        Me.lblSourceColumn.Size = New System.Drawing.Size(82, 13)
        Me.lblSourceColumn.TabIndex = 7
        Me.lblSourceColumn.Text = "Source Column:"
        '
        'cmbSourceColumn
        '
        Me.cmbSourceColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSourceColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSourceColumn.FormattingEnabled = True
        Me.helpProvider.SetHelpString(Me.cmbSourceColumn, "Values of duplicate record will be taken from this column and concatenated accord" & _
                "ing to merge parameters in the form.")
        Me.cmbSourceColumn.Location = New System.Drawing.Point(17, 23)
        Me.cmbSourceColumn.Name = "cmbSourceColumn"
        Me.helpProvider.SetShowHelp(Me.cmbSourceColumn, True)
        Me.cmbSourceColumn.Size = New System.Drawing.Size(162, 21)
        Me.cmbSourceColumn.TabIndex = 5
        '
        'txtJoinWith
        '
        Me.txtJoinWith.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.helpProvider.SetHelpString(Me.txtJoinWith, "Value from this field will be used as delimiter between source column values.")
        Me.txtJoinWith.Location = New System.Drawing.Point(40, 63)
        Me.txtJoinWith.Name = "txtJoinWith"
        Me.helpProvider.SetShowHelp(Me.txtJoinWith, True)
        Me.txtJoinWith.Size = New System.Drawing.Size(139, 20)
        Me.txtJoinWith.TabIndex = 6
        '
        'lblJoinWith
        '
        Me.lblJoinWith.AutoSize = True
        Me.lblJoinWith.Location = New System.Drawing.Point(37, 47)
        Me.lblJoinWith.Name = "lblJoinWith"
        Me.lblJoinWith.Size = New System.Drawing.Size(51, 13)
        Me.lblJoinWith.TabIndex = 2
        Me.lblJoinWith.Text = "Join with:"
        '
        'lblEndWith
        '
        Me.lblEndWith.AutoSize = True
        Me.lblEndWith.Location = New System.Drawing.Point(21, 165)
        Me.lblEndWith.Name = "lblEndWith"
        Me.lblEndWith.Size = New System.Drawing.Size(51, 13)
        Me.lblEndWith.TabIndex = 5
        Me.lblEndWith.Text = "End with:"
        '
        'cmbEndWith
        '
        Me.cmbEndWith.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEndWith.FormattingEnabled = True
        Me.cmbEndWith.Location = New System.Drawing.Point(24, 181)
        Me.cmbEndWith.Name = "cmbEndWith"
        Me.cmbEndWith.Size = New System.Drawing.Size(194, 21)
        Me.cmbEndWith.TabIndex = 7
        '
        'lblStartWith
        '
        Me.lblStartWith.AutoSize = True
        Me.lblStartWith.Location = New System.Drawing.Point(21, 11)
        Me.lblStartWith.Name = "lblStartWith"
        Me.lblStartWith.Size = New System.Drawing.Size(54, 13)
        Me.lblStartWith.TabIndex = 1
        Me.lblStartWith.Text = "Start with:"
        '
        'cmbStartWith
        '
        Me.cmbStartWith.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStartWith.FormattingEnabled = True
        Me.cmbStartWith.Location = New System.Drawing.Point(24, 27)
        Me.cmbStartWith.Name = "cmbStartWith"
        Me.cmbStartWith.Size = New System.Drawing.Size(194, 21)
        Me.cmbStartWith.TabIndex = 3
        '
        'tbOperations
        '
        Me.tbOperations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbOperations.Controls.Add(Me.tbpConcatenate)
        Me.tbOperations.Location = New System.Drawing.Point(15, 75)
        Me.tbOperations.Name = "tbOperations"
        Me.tbOperations.SelectedIndex = 0
        Me.tbOperations.Size = New System.Drawing.Size(248, 246)
        Me.tbOperations.TabIndex = 2
        '
        'errorProvider
        '
        Me.errorProvider.ContainerControl = Me
        '
        'frmMergeAction
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 364)
        Me.Controls.Add(Me.tbOperations)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblDestinationColumn)
        Me.Controls.Add(Me.cmbDestinationColumn)
        Me.MaximumSize = New System.Drawing.Size(450, 400)
        Me.MinimumSize = New System.Drawing.Size(300, 400)
        Me.Name = "frmMergeAction"
        Me.Text = "Merge Fields Action"
        Me.tbpConcatenate.ResumeLayout(False)
        Me.tbpConcatenate.PerformLayout()
        Me.pnlSourceColumn.ResumeLayout(False)
        Me.pnlSourceColumn.PerformLayout()
        Me.tbOperations.ResumeLayout(False)
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbDestinationColumn As System.Windows.Forms.ComboBox
    Friend WithEvents lblDestinationColumn As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tbpConcatenate As System.Windows.Forms.TabPage
    Friend WithEvents lblStartWith As System.Windows.Forms.Label
    Friend WithEvents cmbStartWith As System.Windows.Forms.ComboBox
    Friend WithEvents tbOperations As System.Windows.Forms.TabControl
    Friend WithEvents lblEndWith As System.Windows.Forms.Label
    Friend WithEvents cmbEndWith As System.Windows.Forms.ComboBox
    Friend WithEvents txtJoinWith As System.Windows.Forms.TextBox
    Friend WithEvents lblJoinWith As System.Windows.Forms.Label
    Friend WithEvents lblSourceColumn As System.Windows.Forms.Label
    Friend WithEvents cmbSourceColumn As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSourceColumn As System.Windows.Forms.Panel
    Friend WithEvents helpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents errorProvider As System.Windows.Forms.ErrorProvider
End Class
