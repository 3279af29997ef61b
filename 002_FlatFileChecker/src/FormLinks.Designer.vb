<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLinks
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLinks))
        Me.grdLinks = New System.Windows.Forms.DataGridView()
        Me.File = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ForeignKey = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Lookup = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PrimaryKey = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colEnforceLink = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colCaseSensitive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cmbFile = New System.Windows.Forms.ComboBox()
        Me.cmbFK = New System.Windows.Forms.ComboBox()
        Me.cmbLookUp = New System.Windows.Forms.ComboBox()
        Me.cmbPK = New System.Windows.Forms.ComboBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkEnforce = New System.Windows.Forms.CheckBox()
        Me.pnlBellowControls = New System.Windows.Forms.Panel()
        Me.ckbCaseSensitive = New System.Windows.Forms.CheckBox()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.imgListRules = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.grdLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBellowControls.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdLinks
        '
        Me.grdLinks.AllowUserToAddRows = False
        Me.grdLinks.AllowUserToDeleteRows = False
        Me.grdLinks.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdLinks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdLinks.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.File, Me.ForeignKey, Me.Lookup, Me.PrimaryKey, Me.colEnforceLink, Me.colCaseSensitive})
        Me.grdLinks.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grdLinks.Location = New System.Drawing.Point(5, 8)
        Me.grdLinks.Name = "grdLinks"
        Me.grdLinks.Size = New System.Drawing.Size(795, 51)
        Me.grdLinks.TabIndex = 0
        '
        'File
        '
        Me.File.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.File.HeaderText = "File"
        Me.File.Name = "File"
        '
        'ForeignKey
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ForeignKey.DefaultCellStyle = DataGridViewCellStyle2
        Me.ForeignKey.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ForeignKey.HeaderText = "Foreign Key"
        Me.ForeignKey.Name = "ForeignKey"
        '
        'Lookup
        '
        Me.Lookup.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.Lookup.HeaderText = "Lookup"
        Me.Lookup.Name = "Lookup"
        '
        'PrimaryKey
        '
        Me.PrimaryKey.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrimaryKey.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.PrimaryKey.HeaderText = "Primary Key"
        Me.PrimaryKey.Name = "PrimaryKey"
        '
        'colEnforceLink
        '
        Me.colEnforceLink.HeaderText = "Enforce"
        Me.colEnforceLink.Name = "colEnforceLink"
        '
        'colCaseSensitive
        '
        Me.colCaseSensitive.HeaderText = "Case Sensitive"
        Me.colCaseSensitive.Name = "colCaseSensitive"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(237, 48)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 25)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(626, 48)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cmbFile
        '
        Me.cmbFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFile.FormattingEnabled = True
        Me.cmbFile.Location = New System.Drawing.Point(43, 3)
        Me.cmbFile.Name = "cmbFile"
        Me.cmbFile.Size = New System.Drawing.Size(126, 21)
        Me.cmbFile.TabIndex = 3
        '
        'cmbFK
        '
        Me.cmbFK.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbFK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFK.FormattingEnabled = True
        Me.cmbFK.Location = New System.Drawing.Point(175, 3)
        Me.cmbFK.Name = "cmbFK"
        Me.cmbFK.Size = New System.Drawing.Size(120, 21)
        Me.cmbFK.TabIndex = 4
        '
        'cmbLookUp
        '
        Me.cmbLookUp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLookUp.FormattingEnabled = True
        Me.cmbLookUp.Location = New System.Drawing.Point(301, 3)
        Me.cmbLookUp.Name = "cmbLookUp"
        Me.cmbLookUp.Size = New System.Drawing.Size(122, 21)
        Me.cmbLookUp.TabIndex = 5
        '
        'cmbPK
        '
        Me.cmbPK.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbPK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPK.FormattingEnabled = True
        Me.cmbPK.Location = New System.Drawing.Point(429, 3)
        Me.cmbPK.Name = "cmbPK"
        Me.cmbPK.Size = New System.Drawing.Size(115, 21)
        Me.cmbPK.TabIndex = 6
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(399, 48)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(318, 48)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 25)
        Me.btnUpdate.TabIndex = 8
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(707, 48)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkEnforce
        '
        Me.chkEnforce.AutoSize = True
        Me.chkEnforce.Location = New System.Drawing.Point(600, 6)
        Me.chkEnforce.Name = "chkEnforce"
        Me.chkEnforce.Size = New System.Drawing.Size(15, 14)
        Me.chkEnforce.TabIndex = 10
        Me.chkEnforce.UseVisualStyleBackColor = True
        '
        'pnlBellowControls
        '
        Me.pnlBellowControls.Controls.Add(Me.ckbCaseSensitive)
        Me.pnlBellowControls.Controls.Add(Me.chkEnforce)
        Me.pnlBellowControls.Controls.Add(Me.btnCancel)
        Me.pnlBellowControls.Controls.Add(Me.btnUpdate)
        Me.pnlBellowControls.Controls.Add(Me.btnDelete)
        Me.pnlBellowControls.Controls.Add(Me.cmbPK)
        Me.pnlBellowControls.Controls.Add(Me.cmbLookUp)
        Me.pnlBellowControls.Controls.Add(Me.cmbFK)
        Me.pnlBellowControls.Controls.Add(Me.cmbFile)
        Me.pnlBellowControls.Controls.Add(Me.btnSave)
        Me.pnlBellowControls.Controls.Add(Me.btnAdd)
        Me.pnlBellowControls.Location = New System.Drawing.Point(5, 65)
        Me.pnlBellowControls.Name = "pnlBellowControls"
        Me.pnlBellowControls.Size = New System.Drawing.Size(795, 91)
        Me.pnlBellowControls.TabIndex = 11
        '
        'ckbCaseSensitive
        '
        Me.ckbCaseSensitive.AutoSize = True
        Me.ckbCaseSensitive.Location = New System.Drawing.Point(725, 6)
        Me.ckbCaseSensitive.Name = "ckbCaseSensitive"
        Me.ckbCaseSensitive.Size = New System.Drawing.Size(15, 14)
        Me.ckbCaseSensitive.TabIndex = 11
        Me.ckbCaseSensitive.UseVisualStyleBackColor = True
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'imgListRules
        '
        Me.imgListRules.ImageStream = CType(resources.GetObject("imgListRules.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListRules.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListRules.Images.SetKeyName(0, "blank-20.gif")
        Me.imgListRules.Images.SetKeyName(1, "ampersand.jpg")
        Me.imgListRules.Images.SetKeyName(2, "database-simple.ico")
        Me.imgListRules.Images.SetKeyName(3, "key-t.ico")
        Me.imgListRules.Images.SetKeyName(4, "not-equal.gif")
        Me.imgListRules.Images.SetKeyName(5, "or.gif")
        Me.imgListRules.Images.SetKeyName(6, "Check.gif")
        Me.imgListRules.Images.SetKeyName(7, "Copy.gif")
        Me.imgListRules.Images.SetKeyName(8, "Lock.gif")
        Me.imgListRules.Images.SetKeyName(9, "GreyCircle.gif")
        '
        'FormLinks
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(804, 164)
        Me.Controls.Add(Me.pnlBellowControls)
        Me.Controls.Add(Me.grdLinks)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormLinks"
        Me.Text = "File Links"
        CType(Me.grdLinks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBellowControls.ResumeLayout(False)
        Me.pnlBellowControls.PerformLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdLinks As System.Windows.Forms.DataGridView
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cmbFile As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFK As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLookUp As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPK As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkEnforce As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBellowControls As System.Windows.Forms.Panel
    Friend WithEvents File As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ForeignKey As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Lookup As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents PrimaryKey As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colEnforceLink As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colCaseSensitive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ckbCaseSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents imgListRules As System.Windows.Forms.ImageList
End Class
