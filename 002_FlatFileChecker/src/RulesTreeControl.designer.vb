<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RulesTreeControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RulesTreeControl))
        Me.treeChecks = New System.Windows.Forms.TreeView()
        Me.imgListRules = New System.Windows.Forms.ImageList(Me.components)
        Me.menuRules = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuRulesAddItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuRulesAddWhere = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuRulesActions = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuRulesContainer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BracketsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ANDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ORToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NOTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerAddRequired = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerAddUnique = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerAddValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerAddLength = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompareFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VBExpressionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuContainerAddWhere = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuContainerAddTemplateQuery = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerAddCustomQuery = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuContainerActions = New System.Windows.Forms.ToolStripMenuItem()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.menuRules.SuspendLayout()
        Me.menuRulesContainer.SuspendLayout()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'treeChecks
        '
        Me.treeChecks.AllowDrop = True
        Me.treeChecks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeChecks.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.treeChecks.ImageIndex = 0
        Me.treeChecks.ImageList = Me.imgListRules
        Me.treeChecks.Location = New System.Drawing.Point(0, 0)
        Me.treeChecks.Margin = New System.Windows.Forms.Padding(4)
        Me.treeChecks.Name = "treeChecks"
        Me.treeChecks.SelectedImageIndex = 0
        Me.treeChecks.Size = New System.Drawing.Size(303, 246)
        Me.treeChecks.TabIndex = 6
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
        'menuRules
        '
        Me.menuRules.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuRulesAddItem, Me.DeleteToolStripMenuItem, Me.menuRulesActions})
        Me.menuRules.Name = "menuRules"
        Me.menuRules.Size = New System.Drawing.Size(118, 70)
        '
        'menuRulesAddItem
        '
        Me.menuRulesAddItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuRulesAddWhere})
        Me.menuRulesAddItem.Image = CType(resources.GetObject("menuRulesAddItem.Image"), System.Drawing.Image)
        Me.menuRulesAddItem.Name = "menuRulesAddItem"
        Me.menuRulesAddItem.Size = New System.Drawing.Size(117, 22)
        Me.menuRulesAddItem.Text = "Add"
        '
        'menuRulesAddWhere
        '
        Me.menuRulesAddWhere.Name = "menuRulesAddWhere"
        Me.menuRulesAddWhere.Size = New System.Drawing.Size(108, 22)
        Me.menuRulesAddWhere.Text = "Where"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.DeleteToolStripMenuItem.Text = "Remove"
        '
        'menuRulesActions
        '
        Me.menuRulesActions.Image = CType(resources.GetObject("menuRulesActions.Image"), System.Drawing.Image)
        Me.menuRulesActions.Name = "menuRulesActions"
        Me.menuRulesActions.Size = New System.Drawing.Size(117, 22)
        Me.menuRulesActions.Text = "Actions"
        '
        'menuRulesContainer
        '
        Me.menuRulesContainer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.menuContainerDelete, Me.menuContainerActions})
        Me.menuRulesContainer.Name = "menuRules"
        Me.menuRulesContainer.Size = New System.Drawing.Size(118, 70)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BracketsToolStripMenuItem, Me.menuContainerAddRequired, Me.menuContainerAddUnique, Me.menuContainerAddValue, Me.menuContainerAddLength, Me.CompareFieldsToolStripMenuItem, Me.VBExpressionToolStripMenuItem, Me.ToolStripSeparator2, Me.menuContainerAddWhere, Me.ToolStripSeparator1, Me.menuContainerAddTemplateQuery, Me.menuContainerAddCustomQuery})
        Me.AddToolStripMenuItem.Image = CType(resources.GetObject("AddToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'BracketsToolStripMenuItem
        '
        Me.BracketsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ANDToolStripMenuItem, Me.ORToolStripMenuItem, Me.NOTToolStripMenuItem})
        Me.BracketsToolStripMenuItem.Name = "BracketsToolStripMenuItem"
        Me.BracketsToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.BracketsToolStripMenuItem.Text = "Brackets"
        '
        'ANDToolStripMenuItem
        '
        Me.ANDToolStripMenuItem.Name = "ANDToolStripMenuItem"
        Me.ANDToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.ANDToolStripMenuItem.Text = "AND"
        '
        'ORToolStripMenuItem
        '
        Me.ORToolStripMenuItem.Name = "ORToolStripMenuItem"
        Me.ORToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.ORToolStripMenuItem.Text = "OR"
        '
        'NOTToolStripMenuItem
        '
        Me.NOTToolStripMenuItem.Name = "NOTToolStripMenuItem"
        Me.NOTToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.NOTToolStripMenuItem.Text = "NOT"
        '
        'menuContainerAddRequired
        '
        Me.menuContainerAddRequired.Image = CType(resources.GetObject("menuContainerAddRequired.Image"), System.Drawing.Image)
        Me.menuContainerAddRequired.Name = "menuContainerAddRequired"
        Me.menuContainerAddRequired.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddRequired.Text = "Required"
        '
        'menuContainerAddUnique
        '
        Me.menuContainerAddUnique.Image = CType(resources.GetObject("menuContainerAddUnique.Image"), System.Drawing.Image)
        Me.menuContainerAddUnique.Name = "menuContainerAddUnique"
        Me.menuContainerAddUnique.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddUnique.Text = "Unique"
        '
        'menuContainerAddValue
        '
        Me.menuContainerAddValue.Name = "menuContainerAddValue"
        Me.menuContainerAddValue.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddValue.Text = "Value Constraint"
        '
        'menuContainerAddLength
        '
        Me.menuContainerAddLength.Name = "menuContainerAddLength"
        Me.menuContainerAddLength.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddLength.Text = "Length Constraint"
        '
        'CompareFieldsToolStripMenuItem
        '
        Me.CompareFieldsToolStripMenuItem.Image = CType(resources.GetObject("CompareFieldsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CompareFieldsToolStripMenuItem.Name = "CompareFieldsToolStripMenuItem"
        Me.CompareFieldsToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.CompareFieldsToolStripMenuItem.Text = "Compare Fields"
        '
        'VBExpressionToolStripMenuItem
        '
        Me.VBExpressionToolStripMenuItem.Name = "VBExpressionToolStripMenuItem"
        Me.VBExpressionToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.VBExpressionToolStripMenuItem.Text = "VB Expression"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(166, 6)
        '
        'menuContainerAddWhere
        '
        Me.menuContainerAddWhere.Name = "menuContainerAddWhere"
        Me.menuContainerAddWhere.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddWhere.Text = "Where"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(166, 6)
        '
        'menuContainerAddTemplateQuery
        '
        Me.menuContainerAddTemplateQuery.Image = CType(resources.GetObject("menuContainerAddTemplateQuery.Image"), System.Drawing.Image)
        Me.menuContainerAddTemplateQuery.Name = "menuContainerAddTemplateQuery"
        Me.menuContainerAddTemplateQuery.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddTemplateQuery.Text = "Template Query"
        '
        'menuContainerAddCustomQuery
        '
        Me.menuContainerAddCustomQuery.Image = CType(resources.GetObject("menuContainerAddCustomQuery.Image"), System.Drawing.Image)
        Me.menuContainerAddCustomQuery.Name = "menuContainerAddCustomQuery"
        Me.menuContainerAddCustomQuery.Size = New System.Drawing.Size(169, 22)
        Me.menuContainerAddCustomQuery.Text = "Custom Query"
        '
        'menuContainerDelete
        '
        Me.menuContainerDelete.Name = "menuContainerDelete"
        Me.menuContainerDelete.Size = New System.Drawing.Size(117, 22)
        Me.menuContainerDelete.Text = "Remove"
        '
        'menuContainerActions
        '
        Me.menuContainerActions.Image = CType(resources.GetObject("menuContainerActions.Image"), System.Drawing.Image)
        Me.menuContainerActions.Name = "menuContainerActions"
        Me.menuContainerActions.Size = New System.Drawing.Size(117, 22)
        Me.menuContainerActions.Text = "Actions"
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'RulesTreeControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.treeChecks)
        Me.Name = "RulesTreeControl"
        Me.Size = New System.Drawing.Size(303, 246)
        Me.menuRules.ResumeLayout(False)
        Me.menuRulesContainer.ResumeLayout(False)
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents treeChecks As System.Windows.Forms.TreeView
    Friend WithEvents menuRules As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuRulesAddItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuRulesAddWhere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuRulesActions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuRulesContainer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BracketsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ANDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ORToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NOTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerAddRequired As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerAddUnique As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerAddValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerAddLength As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompareFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VBExpressionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuContainerAddWhere As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuContainerAddTemplateQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerAddCustomQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuContainerActions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents imgListRules As System.Windows.Forms.ImageList

End Class
