<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateQueryForm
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TemplateQueryForm))
        Me.lblMapping = New System.Windows.Forms.Label
        Me.pnlDefaults = New System.Windows.Forms.Panel
        Me.pctDatabase = New System.Windows.Forms.PictureBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.lblConnection = New System.Windows.Forms.Label
        Me.cmbConnection = New System.Windows.Forms.ComboBox
        Me.pnlCardinality = New System.Windows.Forms.Panel
        Me.txtCardinality = New System.Windows.Forms.TextBox
        Me.cmbOperator = New System.Windows.Forms.ComboBox
        Me.rbRowCount = New System.Windows.Forms.RadioButton
        Me.rbNotExists = New System.Windows.Forms.RadioButton
        Me.rbExists = New System.Windows.Forms.RadioButton
        Me.pnlAttributes = New System.Windows.Forms.Panel
        Me.lblQueryName = New System.Windows.Forms.Label
        Me.cmbQueryName = New System.Windows.Forms.ComboBox
        Me.lblTemplate = New System.Windows.Forms.Label
        Me.cmbTemplate = New System.Windows.Forms.ComboBox
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.pctDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCardinality.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMapping
        '
        Me.lblMapping.AutoSize = True
        Me.lblMapping.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapping.Location = New System.Drawing.Point(24, 226)
        Me.lblMapping.Name = "lblMapping"
        Me.lblMapping.Size = New System.Drawing.Size(0, 16)
        Me.lblMapping.TabIndex = 52
        '
        'pnlDefaults
        '
        Me.pnlDefaults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDefaults.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlDefaults.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDefaults.Location = New System.Drawing.Point(20, 258)
        Me.pnlDefaults.Name = "pnlDefaults"
        Me.pnlDefaults.Size = New System.Drawing.Size(331, 10)
        Me.pnlDefaults.TabIndex = 51
        Me.pnlDefaults.Visible = False
        '
        'pctDatabase
        '
        Me.pctDatabase.Image = CType(resources.GetObject("pctDatabase.Image"), System.Drawing.Image)
        Me.pctDatabase.Location = New System.Drawing.Point(20, 26)
        Me.pctDatabase.Name = "pctDatabase"
        Me.pctDatabase.Size = New System.Drawing.Size(20, 20)
        Me.pctDatabase.TabIndex = 50
        Me.pctDatabase.TabStop = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(274, 304)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 54
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(198, 304)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(70, 23)
        Me.btnSave.TabIndex = 53
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblConnection
        '
        Me.lblConnection.AutoSize = True
        Me.lblConnection.Location = New System.Drawing.Point(41, 9)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(95, 13)
        Me.lblConnection.TabIndex = 47
        Me.lblConnection.Text = "Connection Name:"
        '
        'cmbConnection
        '
        Me.cmbConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnection.FormattingEnabled = True
        Me.cmbConnection.Location = New System.Drawing.Point(44, 25)
        Me.cmbConnection.Name = "cmbConnection"
        Me.cmbConnection.Size = New System.Drawing.Size(200, 21)
        Me.cmbConnection.TabIndex = 43
        '
        'pnlCardinality
        '
        Me.pnlCardinality.Controls.Add(Me.txtCardinality)
        Me.pnlCardinality.Controls.Add(Me.cmbOperator)
        Me.pnlCardinality.Controls.Add(Me.rbRowCount)
        Me.pnlCardinality.Controls.Add(Me.rbNotExists)
        Me.pnlCardinality.Controls.Add(Me.rbExists)
        Me.pnlCardinality.Location = New System.Drawing.Point(20, 113)
        Me.pnlCardinality.Name = "pnlCardinality"
        Me.pnlCardinality.Size = New System.Drawing.Size(333, 44)
        Me.pnlCardinality.TabIndex = 46
        '
        'txtCardinality
        '
        Me.txtCardinality.Location = New System.Drawing.Point(277, 13)
        Me.txtCardinality.Name = "txtCardinality"
        Me.txtCardinality.Size = New System.Drawing.Size(39, 20)
        Me.txtCardinality.TabIndex = 8
        Me.txtCardinality.Visible = False
        '
        'cmbOperator
        '
        Me.cmbOperator.FormattingEnabled = True
        Me.cmbOperator.Items.AddRange(New Object() {"=", "!=", ">", "<", ">=", "<="})
        Me.cmbOperator.Location = New System.Drawing.Point(226, 13)
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Size = New System.Drawing.Size(45, 21)
        Me.cmbOperator.TabIndex = 7
        Me.cmbOperator.Visible = False
        '
        'rbRowCount
        '
        Me.rbRowCount.AutoSize = True
        Me.rbRowCount.Location = New System.Drawing.Point(145, 14)
        Me.rbRowCount.Name = "rbRowCount"
        Me.rbRowCount.Size = New System.Drawing.Size(75, 17)
        Me.rbRowCount.TabIndex = 6
        Me.rbRowCount.TabStop = True
        Me.rbRowCount.Text = "RowCount"
        Me.rbRowCount.UseVisualStyleBackColor = True
        '
        'rbNotExists
        '
        Me.rbNotExists.AutoSize = True
        Me.rbNotExists.Location = New System.Drawing.Point(67, 14)
        Me.rbNotExists.Name = "rbNotExists"
        Me.rbNotExists.Size = New System.Drawing.Size(72, 17)
        Me.rbNotExists.TabIndex = 5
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
        Me.rbExists.TabIndex = 4
        Me.rbExists.TabStop = True
        Me.rbExists.Text = "Exists"
        Me.rbExists.UseVisualStyleBackColor = True
        '
        'pnlAttributes
        '
        Me.pnlAttributes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAttributes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlAttributes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlAttributes.Location = New System.Drawing.Point(20, 274)
        Me.pnlAttributes.Name = "pnlAttributes"
        Me.pnlAttributes.Size = New System.Drawing.Size(331, 10)
        Me.pnlAttributes.TabIndex = 49
        Me.pnlAttributes.Visible = False
        '
        'lblQueryName
        '
        Me.lblQueryName.AutoSize = True
        Me.lblQueryName.Location = New System.Drawing.Point(17, 173)
        Me.lblQueryName.Name = "lblQueryName"
        Me.lblQueryName.Size = New System.Drawing.Size(66, 13)
        Me.lblQueryName.TabIndex = 45
        Me.lblQueryName.Text = "Query Name"
        '
        'cmbQueryName
        '
        Me.cmbQueryName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQueryName.FormattingEnabled = True
        Me.cmbQueryName.Location = New System.Drawing.Point(20, 189)
        Me.cmbQueryName.Name = "cmbQueryName"
        Me.cmbQueryName.Size = New System.Drawing.Size(200, 21)
        Me.cmbQueryName.TabIndex = 48
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(41, 59)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(85, 13)
        Me.lblTemplate.TabIndex = 42
        Me.lblTemplate.Text = "Template Name:"
        '
        'cmbTemplate
        '
        Me.cmbTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTemplate.FormattingEnabled = True
        Me.cmbTemplate.Location = New System.Drawing.Point(44, 75)
        Me.cmbTemplate.Name = "cmbTemplate"
        Me.cmbTemplate.Size = New System.Drawing.Size(200, 21)
        Me.cmbTemplate.TabIndex = 44
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'frmTemplateQuery
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 345)
        Me.Controls.Add(Me.lblMapping)
        Me.Controls.Add(Me.pnlDefaults)
        Me.Controls.Add(Me.pctDatabase)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.cmbConnection)
        Me.Controls.Add(Me.pnlCardinality)
        Me.Controls.Add(Me.pnlAttributes)
        Me.Controls.Add(Me.lblQueryName)
        Me.Controls.Add(Me.cmbQueryName)
        Me.Controls.Add(Me.lblTemplate)
        Me.Controls.Add(Me.cmbTemplate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(500, 1000)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmTemplateQuery"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Template query to database"
        CType(Me.pctDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCardinality.ResumeLayout(False)
        Me.pnlCardinality.PerformLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMapping As System.Windows.Forms.Label
    Friend WithEvents pnlDefaults As System.Windows.Forms.Panel
    Friend WithEvents pctDatabase As System.Windows.Forms.PictureBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents cmbConnection As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCardinality As System.Windows.Forms.Panel
    Friend WithEvents txtCardinality As System.Windows.Forms.TextBox
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents rbRowCount As System.Windows.Forms.RadioButton
    Friend WithEvents rbNotExists As System.Windows.Forms.RadioButton
    Friend WithEvents rbExists As System.Windows.Forms.RadioButton
    Friend WithEvents pnlAttributes As System.Windows.Forms.Panel
    Friend WithEvents lblQueryName As System.Windows.Forms.Label
    Friend WithEvents cmbQueryName As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents cmbTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
End Class
