<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DefineFixedWidthFileForm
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
        Me.menuDefineField = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddFieldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstFileFields = New System.Windows.Forms.ListView()
        Me.FieldName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StartAt = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Length = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtFieldName = New System.Windows.Forms.TextBox()
        Me.txtFieldStartAt = New System.Windows.Forms.TextBox()
        Me.txtFieldLength = New System.Windows.Forms.TextBox()
        Me.txtPreview = New System.Windows.Forms.RichTextBox()
        Me.btnAddColumn = New System.Windows.Forms.Button()
        Me.lblColumnName = New System.Windows.Forms.Label()
        Me.lblStartAt = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.menuDefineField.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuDefineField
        '
        Me.menuDefineField.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddFieldToolStripMenuItem})
        Me.menuDefineField.Name = "menuDefineField"
        Me.menuDefineField.Size = New System.Drawing.Size(125, 26)
        '
        'AddFieldToolStripMenuItem
        '
        Me.AddFieldToolStripMenuItem.Name = "AddFieldToolStripMenuItem"
        Me.AddFieldToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.AddFieldToolStripMenuItem.Text = "Add Field"
        '
        'lstFileFields
        '
        Me.lstFileFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstFileFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FieldName, Me.StartAt, Me.Length})
        Me.lstFileFields.Location = New System.Drawing.Point(0, 51)
        Me.lstFileFields.Name = "lstFileFields"
        Me.lstFileFields.Size = New System.Drawing.Size(333, 107)
        Me.lstFileFields.TabIndex = 2
        Me.lstFileFields.UseCompatibleStateImageBehavior = False
        '
        'FieldName
        '
        Me.FieldName.Text = "Column Name"
        Me.FieldName.Width = 200
        '
        'StartAt
        '
        Me.StartAt.Text = "Start At"
        Me.StartAt.Width = 100
        '
        'Length
        '
        Me.Length.Text = "Length"
        Me.Length.Width = 100
        '
        'lblPreview
        '
        Me.lblPreview.AutoSize = True
        Me.lblPreview.Location = New System.Drawing.Point(12, 9)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(322, 13)
        Me.lblPreview.TabIndex = 3
        Me.lblPreview.Text = "To define a field, select it in the file preview below and press ""Add"""
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(272, 330)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(191, 330)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'txtFieldName
        '
        Me.txtFieldName.Location = New System.Drawing.Point(6, 24)
        Me.txtFieldName.Name = "txtFieldName"
        Me.txtFieldName.Size = New System.Drawing.Size(117, 20)
        Me.txtFieldName.TabIndex = 6
        '
        'txtFieldStartAt
        '
        Me.txtFieldStartAt.Location = New System.Drawing.Point(129, 24)
        Me.txtFieldStartAt.Name = "txtFieldStartAt"
        Me.txtFieldStartAt.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldStartAt.TabIndex = 7
        '
        'txtFieldLength
        '
        Me.txtFieldLength.Location = New System.Drawing.Point(195, 24)
        Me.txtFieldLength.Name = "txtFieldLength"
        Me.txtFieldLength.Size = New System.Drawing.Size(47, 20)
        Me.txtFieldLength.TabIndex = 8
        '
        'txtPreview
        '
        Me.txtPreview.BackColor = System.Drawing.Color.White
        Me.txtPreview.DetectUrls = False
        Me.txtPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPreview.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPreview.Location = New System.Drawing.Point(0, 0)
        Me.txtPreview.Name = "txtPreview"
        Me.txtPreview.ReadOnly = True
        Me.txtPreview.Size = New System.Drawing.Size(333, 128)
        Me.txtPreview.TabIndex = 9
        Me.txtPreview.Text = ""
        Me.txtPreview.WordWrap = False
        '
        'btnAddColumn
        '
        Me.btnAddColumn.Location = New System.Drawing.Point(248, 22)
        Me.btnAddColumn.Name = "btnAddColumn"
        Me.btnAddColumn.Size = New System.Drawing.Size(75, 23)
        Me.btnAddColumn.TabIndex = 10
        Me.btnAddColumn.Text = "Add"
        Me.btnAddColumn.UseVisualStyleBackColor = True
        '
        'lblColumnName
        '
        Me.lblColumnName.AutoSize = True
        Me.lblColumnName.Location = New System.Drawing.Point(3, 10)
        Me.lblColumnName.Name = "lblColumnName"
        Me.lblColumnName.Size = New System.Drawing.Size(73, 13)
        Me.lblColumnName.TabIndex = 11
        Me.lblColumnName.Text = "Column Name"
        '
        'lblStartAt
        '
        Me.lblStartAt.AutoSize = True
        Me.lblStartAt.Location = New System.Drawing.Point(126, 10)
        Me.lblStartAt.Name = "lblStartAt"
        Me.lblStartAt.Size = New System.Drawing.Size(42, 13)
        Me.lblStartAt.TabIndex = 12
        Me.lblStartAt.Text = "Start At"
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Location = New System.Drawing.Point(192, 10)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(40, 13)
        Me.lblLength.TabIndex = 13
        Me.lblLength.Text = "Length"
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 29)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtPreview)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstFileFields)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblColumnName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnAddColumn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblLength)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtFieldName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblStartAt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtFieldStartAt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtFieldLength)
        Me.SplitContainer1.Size = New System.Drawing.Size(335, 295)
        Me.SplitContainer1.SplitterDistance = 130
        Me.SplitContainer1.TabIndex = 14
        '
        'DefineFixedWidthFileForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 367)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.btnSave)
        Me.Name = "DefineFixedWidthFileForm"
        Me.Text = "Define fixed width fields"
        Me.menuDefineField.ResumeLayout(False)
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents menuDefineField As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddFieldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstFileFields As System.Windows.Forms.ListView
    Friend WithEvents FieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents StartAt As System.Windows.Forms.ColumnHeader
    Friend WithEvents Length As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtFieldName As System.Windows.Forms.TextBox
    Friend WithEvents txtFieldStartAt As System.Windows.Forms.TextBox
    Friend WithEvents txtFieldLength As System.Windows.Forms.TextBox
    Friend WithEvents txtPreview As System.Windows.Forms.RichTextBox
    Friend WithEvents btnAddColumn As System.Windows.Forms.Button
    Friend WithEvents lblColumnName As System.Windows.Forms.Label
    Friend WithEvents lblStartAt As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
