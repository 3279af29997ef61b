<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreviewDataForm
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
        Me.grdDataPreview = New System.Windows.Forms.DataGridView()
        Me.txtErrorMessage = New System.Windows.Forms.TextBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.menuColumnHeader = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuColumnHeaderDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblNumberOfRecordsMessage = New System.Windows.Forms.Label()
        Me.lnkLoadAll = New System.Windows.Forms.LinkLabel()
        Me.menuGridViewClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuGridViewClickDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuGridViewClickUnDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnApplyCorrections = New System.Windows.Forms.Button()
        Me.lnkShowErrors = New System.Windows.Forms.LinkLabel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblShowFilters = New System.Windows.Forms.Label()
        Me.lnkShowAll = New System.Windows.Forms.LinkLabel()
        Me.lnkShowValid = New System.Windows.Forms.LinkLabel()
        Me.barViewChanging = New System.Windows.Forms.ProgressBar()
        Me.btnCloseMessage = New System.Windows.Forms.Button()
        CType(Me.grdDataPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menuColumnHeader.SuspendLayout()
        Me.menuGridViewClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdDataPreview
        '
        Me.grdDataPreview.AllowUserToAddRows = False
        Me.grdDataPreview.AllowUserToDeleteRows = False
        Me.grdDataPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdDataPreview.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdDataPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdDataPreview.EnableHeadersVisualStyles = False
        Me.grdDataPreview.Location = New System.Drawing.Point(0, 0)
        Me.grdDataPreview.Name = "grdDataPreview"
        Me.grdDataPreview.Size = New System.Drawing.Size(647, 201)
        Me.grdDataPreview.TabIndex = 0
        '
        'txtErrorMessage
        '
        Me.txtErrorMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrorMessage.BackColor = System.Drawing.SystemColors.Info
        Me.txtErrorMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtErrorMessage.Location = New System.Drawing.Point(0, 155)
        Me.txtErrorMessage.Multiline = True
        Me.txtErrorMessage.Name = "txtErrorMessage"
        Me.txtErrorMessage.Size = New System.Drawing.Size(647, 46)
        Me.txtErrorMessage.TabIndex = 1
        Me.txtErrorMessage.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(571, 239)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 25)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'menuColumnHeader
        '
        Me.menuColumnHeader.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuColumnHeaderDelete})
        Me.menuColumnHeader.Name = "menuColumnHeader"
        Me.menuColumnHeader.Size = New System.Drawing.Size(154, 26)
        '
        'menuColumnHeaderDelete
        '
        Me.menuColumnHeaderDelete.Name = "menuColumnHeaderDelete"
        Me.menuColumnHeaderDelete.Size = New System.Drawing.Size(153, 22)
        Me.menuColumnHeaderDelete.Text = "Delete Column"
        '
        'lblNumberOfRecordsMessage
        '
        Me.lblNumberOfRecordsMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNumberOfRecordsMessage.AutoSize = True
        Me.lblNumberOfRecordsMessage.Location = New System.Drawing.Point(12, 245)
        Me.lblNumberOfRecordsMessage.Name = "lblNumberOfRecordsMessage"
        Me.lblNumberOfRecordsMessage.Size = New System.Drawing.Size(128, 13)
        Me.lblNumberOfRecordsMessage.TabIndex = 3
        Me.lblNumberOfRecordsMessage.Text = "Showing <first> N records"
        Me.lblNumberOfRecordsMessage.Visible = False
        '
        'lnkLoadAll
        '
        Me.lnkLoadAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkLoadAll.AutoSize = True
        Me.lnkLoadAll.Location = New System.Drawing.Point(146, 245)
        Me.lnkLoadAll.Name = "lnkLoadAll"
        Me.lnkLoadAll.Size = New System.Drawing.Size(82, 13)
        Me.lnkLoadAll.TabIndex = 4
        Me.lnkLoadAll.TabStop = True
        Me.lnkLoadAll.Text = "Load all records"
        Me.lnkLoadAll.Visible = False
        '
        'menuGridViewClick
        '
        Me.menuGridViewClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuGridViewClickDelete, Me.menuGridViewClickUnDelete})
        Me.menuGridViewClick.Name = "menuGridViewClick"
        Me.menuGridViewClick.Size = New System.Drawing.Size(162, 70)
        '
        'menuGridViewClickDelete
        '
        Me.menuGridViewClickDelete.Name = "menuGridViewClickDelete"
        Me.menuGridViewClickDelete.Size = New System.Drawing.Size(161, 22)
        Me.menuGridViewClickDelete.Text = "Delete Record(s)"
        '
        'menuGridViewClickUnDelete
        '
        Me.menuGridViewClickUnDelete.Name = "menuGridViewClickUnDelete"
        Me.menuGridViewClickUnDelete.Size = New System.Drawing.Size(161, 22)
        Me.menuGridViewClickUnDelete.Text = "Reverse Deletion"
        '
        'btnApplyCorrections
        '
        Me.btnApplyCorrections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyCorrections.Enabled = False
        Me.btnApplyCorrections.Location = New System.Drawing.Point(535, 206)
        Me.btnApplyCorrections.Name = "btnApplyCorrections"
        Me.btnApplyCorrections.Size = New System.Drawing.Size(100, 25)
        Me.btnApplyCorrections.TabIndex = 14
        Me.btnApplyCorrections.Text = "Apply Changes"
        Me.btnApplyCorrections.UseVisualStyleBackColor = True
        '
        'lnkShowErrors
        '
        Me.lnkShowErrors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkShowErrors.AutoSize = True
        Me.lnkShowErrors.Location = New System.Drawing.Point(79, 212)
        Me.lnkShowErrors.Name = "lnkShowErrors"
        Me.lnkShowErrors.Size = New System.Drawing.Size(56, 13)
        Me.lnkShowErrors.TabIndex = 17
        Me.lnkShowErrors.TabStop = True
        Me.lnkShowErrors.Text = "Errors only"
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(348, 212)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(162, 13)
        Me.lblMessage.TabIndex = 19
        Me.lblMessage.Text = "Number of rows with changes:  0"
        Me.lblMessage.Visible = False
        '
        'lblShowFilters
        '
        Me.lblShowFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblShowFilters.AutoSize = True
        Me.lblShowFilters.Location = New System.Drawing.Point(12, 212)
        Me.lblShowFilters.Name = "lblShowFilters"
        Me.lblShowFilters.Size = New System.Drawing.Size(37, 13)
        Me.lblShowFilters.TabIndex = 20
        Me.lblShowFilters.Text = "Show:"
        '
        'lnkShowAll
        '
        Me.lnkShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkShowAll.AutoSize = True
        Me.lnkShowAll.Location = New System.Drawing.Point(55, 212)
        Me.lnkShowAll.Name = "lnkShowAll"
        Me.lnkShowAll.Size = New System.Drawing.Size(18, 13)
        Me.lnkShowAll.TabIndex = 21
        Me.lnkShowAll.TabStop = True
        Me.lnkShowAll.Text = "All"
        '
        'lnkShowValid
        '
        Me.lnkShowValid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkShowValid.AutoSize = True
        Me.lnkShowValid.Location = New System.Drawing.Point(141, 212)
        Me.lnkShowValid.Name = "lnkShowValid"
        Me.lnkShowValid.Size = New System.Drawing.Size(30, 13)
        Me.lnkShowValid.TabIndex = 22
        Me.lnkShowValid.TabStop = True
        Me.lnkShowValid.Text = "Valid"
        '
        'barViewChanging
        '
        Me.barViewChanging.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.barViewChanging.Location = New System.Drawing.Point(177, 212)
        Me.barViewChanging.Name = "barViewChanging"
        Me.barViewChanging.Size = New System.Drawing.Size(100, 13)
        Me.barViewChanging.Step = 50
        Me.barViewChanging.TabIndex = 23
        Me.barViewChanging.Visible = False
        '
        'btnCloseMessage
        '
        Me.btnCloseMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseMessage.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btnCloseMessage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCloseMessage.Image = My.Resources.Resources.close
        Me.btnCloseMessage.Location = New System.Drawing.Point(627, 155)
        Me.btnCloseMessage.Name = "btnCloseMessage"
        Me.btnCloseMessage.Size = New System.Drawing.Size(20, 18)
        Me.btnCloseMessage.TabIndex = 45
        Me.btnCloseMessage.UseVisualStyleBackColor = True
        Me.btnCloseMessage.Visible = False
        '
        'PreviewDataForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(647, 271)
        Me.Controls.Add(Me.btnCloseMessage)
        Me.Controls.Add(Me.barViewChanging)
        Me.Controls.Add(Me.lnkShowValid)
        Me.Controls.Add(Me.lnkShowAll)
        Me.Controls.Add(Me.lblShowFilters)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.txtErrorMessage)
        Me.Controls.Add(Me.btnApplyCorrections)
        Me.Controls.Add(Me.lnkShowErrors)
        Me.Controls.Add(Me.lnkLoadAll)
        Me.Controls.Add(Me.lblNumberOfRecordsMessage)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grdDataPreview)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimumSize = New System.Drawing.Size(600, 100)
        Me.Name = "PreviewDataForm"
        Me.Text = "Preview Data Source"
        CType(Me.grdDataPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menuColumnHeader.ResumeLayout(False)
        Me.menuGridViewClick.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdDataPreview As System.Windows.Forms.DataGridView
    Friend WithEvents txtErrorMessage As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents menuColumnHeader As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuColumnHeaderDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNumberOfRecordsMessage As System.Windows.Forms.Label
    Friend WithEvents lnkLoadAll As System.Windows.Forms.LinkLabel
    Friend WithEvents menuGridViewClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuGridViewClickDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuGridViewClickUnDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnApplyCorrections As System.Windows.Forms.Button
    Friend WithEvents lnkShowErrors As System.Windows.Forms.LinkLabel
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblShowFilters As System.Windows.Forms.Label
    Friend WithEvents lnkShowAll As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkShowValid As System.Windows.Forms.LinkLabel
    Friend WithEvents barViewChanging As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCloseMessage As System.Windows.Forms.Button
End Class
