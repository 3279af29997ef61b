''' <summary>
''' Displays one column's rule collection as a tree and lets the user edit it through drag and drop,
''' context menus and double-click. Assigning Column copies that column's Checks into the Checks
''' property, and each Checks assignment rebuilds the tree from a single root node and repaints.
''' Load also rebuilds it. Most edit handlers follow the same sequence: read the tree's
''' SelectedNode, open a modal rule form placed beside that node through DataRuleLocation, and on OK
''' add or replace the rule through the node before raising RulesChanged. The shared predicates such
''' as CanAddWhere and ShowMenuAction look at how deep a node sits in the rule hierarchy and whether
''' it is inside a where clause. They decide which menu items are shown and which drops are
''' accepted.
''' </summary>
Public Class RulesTreeControl

    ''' <summary>
    ''' Raised after a rule is added, edited, moved or removed, or its row action is set.
    ''' </summary>
    Public Event RulesChanged As EventHandler

    ''' <summary>
    ''' Backing field for Column. Only the Column setter assigns it, and that setter also pushes the
    ''' column's Checks into the Checks property.
    ''' </summary>
    Private _col As FlatFileLibrary.DataSources.DataColumn

    Friend Property Column As FlatFileLibrary.DataSources.DataColumn
        Get
            Return _col
        End Get
        Set(value As FlatFileLibrary.DataSources.DataColumn)
            _col = value
            ' The Column getter returns the _col that was just assigned, so this test checks the
            ' new value. Passing Nothing clears the tree, and any other value rebuilds it from
            ' that column's rules.
            If Column Is Nothing Then
                Checks = Nothing
            Else
                Checks = _col.Checks
            End If
        End Set
    End Property

    Private _checks As FlatFileLibrary.AndChecksCollection

    ''' <summary>
    ''' The setter rebuilds and repaints the tree on every assignment, including when the same
    ''' collection is assigned again.
    ''' </summary>
    Friend Property Checks() As FlatFileLibrary.AndChecksCollection
        Get
            Return _checks
        End Get
        Set(value As FlatFileLibrary.AndChecksCollection)
            _checks = value
            PopulateRulesTree()
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Clears the tree and adds one root RuleTreeNode for the whole collection, then expands every
    ''' level. Any exception goes to the error provider instead of propagating, which can leave the
    ''' tree empty.
    ''' </summary>
    Private Sub PopulateRulesTree()
        Try
            treeChecks.Nodes.Clear()
            If Not Checks Is Nothing Then
                treeChecks.Nodes.Add(New RuleTreeNode(Checks))
                treeChecks.ExpandAll()
            End If
        Catch ex As Exception
            errProvider.SetError(treeChecks, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilding again on Load means a Checks value assigned before the control loads still
    ''' appears in the tree.
    ''' </summary>
    Private Sub RulesTreeControl_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        PopulateRulesTree()
    End Sub

    Private Sub treeChecks_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles treeChecks.DragDrop
        ' Only a RuleTreeNode payload is handled. ItemDrag puts the dragged node itself into the
        ' data object.
        If e.Data.GetData(GetType(RuleTreeNode)) IsNot Nothing Then
            Dim srcNode As RuleTreeNode
            Dim targPoint As Point
            Dim targetTree As TreeView = TryCast(sender, TreeView)
            ' e.X and e.Y are screen coordinates, so they must be converted to the tree's client
            ' coordinates before GetNodeAt can find the node under the cursor.
            targPoint = targetTree.PointToClient(New Point(e.X, e.Y))
            Dim targNode As RuleTreeNode = TryCast(targetTree.GetNodeAt(targPoint), RuleTreeNode)
            srcNode = TryCast(e.Data.GetData(GetType(RuleTreeNode)), RuleTreeNode)
            ' A drop on empty space in the tree does nothing.
            If targNode Is Nothing Then Exit Sub
            ' A drop onto the rule's current parent is skipped. Otherwise the rule is detached
            ' from the model and from the tree before being attached under the target, so it never
            ' sits in two places at once.
            If Not targNode.Check Is srcNode.Check.Parent Then
                Dim chk = srcNode.Check
                chk.Remove()
                srcNode.Remove()
                ' A where collection is re-attached as a where clause of the target. A rule that
                ' is not an AndChecksCollection turns into Nothing through TryCast here.
                If srcNode.IsWhere Then
                    targNode.AddWhere(TryCast(chk, FlatFileLibrary.AndChecksCollection))
                Else
                    targNode.AddCheck(chk)
                End If
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Move cursor is offered only while the dragged data is a RuleTreeNode.
    ''' </summary>
    Private Sub treeChecks_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles treeChecks.DragEnter
        If e.Data.GetData(GetType(RuleTreeNode)) IsNot Nothing Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Sets the cursor effect for the node under the pointer. A where node may be dropped only
    ''' where CanAddWhere allows. An ordinary rule shows Move over And, Or and Not containers and
    ''' Copy over any other rule. The ancestor walk that follows then overrides the effect with None
    ''' when the target is the dragged node or lies inside it.
    ''' </summary>
    Private Sub treeChecks_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles treeChecks.DragOver
        If e.Data.GetData(GetType(RuleTreeNode)) Is Nothing Then
            e.Effect = DragDropEffects.Move
        Else

            Dim srcNode As RuleTreeNode
            Dim targPoint As Point
            Dim targNode As TreeNode
            Dim targNodeCast As RuleTreeNode
            Dim targetTree As TreeView = TryCast(sender, TreeView)
            targPoint = targetTree.PointToClient(New Point(e.X, e.Y))
            targNode = targetTree.GetNodeAt(targPoint)
            targNodeCast = CType(targNode, RuleTreeNode)
            srcNode = CType(e.Data.GetData(GetType(RuleTreeNode)), RuleTreeNode)

            If Not targNode Is Nothing Then
                If srcNode.IsWhere Then
                    If CanAddWhere(targNodeCast) Then
                        e.Effect = DragDropEffects.Move
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                Else
                    Select Case targNodeCast.Check.Type
                        Case FlatFileLibrary.DataRuleType.AndContainer
                            ' Selecting the hovered container highlights it as the current drop
                            ' target while dragging.
                            treeChecks.SelectedNode = targNode
                            e.Effect = DragDropEffects.Move
                        Case FlatFileLibrary.DataRuleType.OrContainer
                            treeChecks.SelectedNode = targNode
                            e.Effect = DragDropEffects.Move
                        Case FlatFileLibrary.DataRuleType.NotContainer
                            treeChecks.SelectedNode = targNode
                            e.Effect = DragDropEffects.Move
                        Case Else
                            ' Leaf rules cannot hold children, so hovering over one shows the Copy
                            ' cursor instead of Move.
                            e.Effect = DragDropEffects.Copy
                    End Select
                End If
            End If

            ' Walks from the target up to the root. If the dragged node is the target or one of
            ' its ancestors, the drop would put a node inside itself, so it is refused.
            Do Until targNode Is Nothing
                'Check if the target is the dragged node or lies below it - if so can't drop
                If targNode Is srcNode Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                targNode = targNode.Parent
            Loop
        End If
    End Sub

    Private Sub treeChecks_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles treeChecks.ItemDrag
        ' The node itself becomes the drag data, which is why the drag handlers query GetData for
        ' the RuleTreeNode type.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' A context menu opens only on a right-click over a node that is already selected. A
    ''' right-click on an unselected node opens nothing. Container nodes get the container menu with
    ''' items toggled by the shared predicates, and other rules get the smaller rules menu.
    ''' </summary>
    Private Sub treeChecks_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles treeChecks.MouseDown
        Dim clickedNode As TreeNode = treeChecks.GetNodeAt(e.Location)
        If Not clickedNode Is Nothing Then
            If clickedNode.IsSelected Then
                If e.Button = MouseButtons.Right Then
                    Dim selectedrule As TreeNode = treeChecks.SelectedNode
                    Dim selectedNode As RuleTreeNode = TryCast(selectedrule, RuleTreeNode)
                    If Not selectedNode Is Nothing Then
                        ' Delete is reset to visible first, and the container branch then
                        ' overrides it with ShowMenuDelete.
                        menuContainerDelete.Visible = True
                        Select Case selectedNode.Check.Type
                            Case FlatFileLibrary.DataRuleType.AndContainer,
                                 FlatFileLibrary.DataRuleType.OrContainer,
                                 FlatFileLibrary.DataRuleType.NotContainer
                                menuContainerDelete.Visible = ShowMenuDelete(selectedNode)
                                menuContainerActions.Visible = ShowMenuAction(selectedNode)
                                menuContainerAddWhere.Visible = CanAddWhere(selectedNode)
                                ' Required and Unique rules act on the whole column, so they are
                                ' hidden inside a where clause.
                                menuContainerAddRequired.Visible = ShowMenuColumnLevel(selectedNode)
                                menuContainerAddUnique.Visible = ShowMenuColumnLevel(selectedNode)
                                menuContainerAddTemplateQuery.Visible = ShowMenuTemplateQuery(selectedNode)
                                menuContainerAddCustomQuery.Visible = ShowMenuCustomQuery(selectedNode)
                                menuRulesContainer.Show(treeChecks, e.Location)

                            Case Else
                                menuRulesActions.Visible = ShowMenuAction(selectedNode)
                                menuRulesAddItem.Visible = CanAddWhere(selectedNode)
                                menuRules.Show(treeChecks, e.Location)
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits the tree's SelectedNode rather than e.Node. Errors from the edit form are shown on the
    ''' error provider.
    ''' </summary>
    Private Sub treeChecks_NodeMouseDoubleClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles treeChecks.NodeMouseDoubleClick
        Try
            ShowEditForm(CType(treeChecks.SelectedNode, RuleTreeNode))
        Catch ex As Exception
            errProvider.SetError(treeChecks, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a point in the tree's client area into screen coordinates. Adding the tree's Left
    ''' and Top moves it into this control's client area, and then PointToScreen is applied. For
    ''' example, node point (10, 20) with the tree at (5, 30) becomes (15, 50) before the screen
    ''' conversion.
    ''' </summary>
    Public Function DataRuleLocation(nodeLocation As Point) As Point
        Dim x As Integer = nodeLocation.X
        Dim y As Integer = nodeLocation.Y
        x = x + treeChecks.Left
        y = y + treeChecks.Top
        Return PointToScreen(New Point(x, y))
    End Function

    ''' <summary>
    ''' Picks an editor form by rule type. Containers, Required, GoogleGeo, Dummy and any unlisted
    ''' type have no editor and return without showing anything. A Query rule opens the template
    ''' form when it has a QueryTemplate and the custom form otherwise. Length and Value rules share
    ''' ValueRuleForm.
    ''' </summary>
    Public Sub ShowEditForm(node As RuleTreeNode)
        If node Is Nothing Then Exit Sub
        Dim rule = node.Check
        Dim form As Form = Nothing
        Dim editItem As FlatFileLibrary.IDataRule = Nothing
        If Not rule Is Nothing Then
            Select Case rule.Type
                Case FlatFileLibrary.DataRuleType.AndContainer, FlatFileLibrary.DataRuleType.OrContainer, FlatFileLibrary.DataRuleType.NotContainer
                    Exit Sub
                Case FlatFileLibrary.DataRuleType.Required
                    Exit Sub
                Case FlatFileLibrary.DataRuleType.Length, FlatFileLibrary.DataRuleType.Value
                    editItem = CType(rule, FlatFileLibrary.ValueCompareChecker)
                    form = New ValueRuleForm(editItem)
                Case FlatFileLibrary.DataRuleType.Query
                    Dim qRule = CType(rule, FlatFileLibrary.QueryChecker)
                    If Not qRule.QueryTemplate Is Nothing Then
                        form = New TemplateQueryForm(qRule)
                    Else
                        form = New CustomQueryForm(qRule)
                    End If
                    editItem = qRule
                Case FlatFileLibrary.DataRuleType.Unique, FlatFileLibrary.DataRuleType.MultipleColumnUnique
                    Dim uRule = CType(rule, FlatFileLibrary.UniqueChecker)
                    form = New UniqueRuleForm(uRule)
                    editItem = uRule
                Case FlatFileLibrary.DataRuleType.Compare
                    Dim compRule = CType(rule, FlatFileLibrary.FieldsCompareChecker)
                    form = New CompareRuleForm(compRule)
                    editItem = compRule
                Case FlatFileLibrary.DataRuleType.Expression
                    Dim vbRule = CType(rule, FlatFileLibrary.VBExpressionChecker)
                    form = New ExpressionRuleForm(vbRule)
                    editItem = vbRule
                Case FlatFileLibrary.DataRuleType.GoogleGeo, FlatFileLibrary.DataRuleType.Dummy
                    Exit Sub
                Case Else
                    Exit Sub
            End Select

            ' Every editor opens next to the node being edited.
            form.Location = DataRuleLocation(node.Bounds.Location)
            form.ShowDialog(Me)

            ' On OK, the edited rule replaces the old one in its column, and the node is pointed
            ' at the returned object, so the tree and the model stay in step. The node is
            ' refreshed even after Cancel.
            If form.DialogResult = DialogResult.OK Then
                Dim returnRule = CType(form, IDataRuleForm).DataRule
                editItem.Column.ReplaceDataRule(editItem, returnRule)
                node.Check = returnRule
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
            node.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' The custom query item is offered for every container.
    ''' </summary>
    Public Shared Function ShowMenuCustomQuery(checkNode As RuleTreeNode) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns False inside a where clause and True everywhere else, so column-level rules cannot
    ''' be added to a filter.
    ''' </summary>
    Public Shared Function ShowMenuColumnLevel(checkNode As RuleTreeNode) As Boolean
        If checkNode.InWhere Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' True only for a rule whose parent has no parent, that is, a direct child of the top
    ''' collection. For example, the root returns False, a rule directly under the root returns
    ''' True, and a rule inside an OR under the root returns False.
    ''' </summary>
    Public Shared Function ShowMenuAction(checkNode As RuleTreeNode) As Boolean
        If (Not checkNode.Check.Parent Is Nothing) AndAlso (checkNode.Check.Parent.Parent Is Nothing) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Delete is hidden only for a node whose text is exactly "Rules". Every other node can be
    ''' deleted.
    ''' </summary>
    Public Shared Function ShowMenuDelete(checkNode As TreeNode) As Boolean
        If checkNode.Text = "Rules" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Requires the rule's column to be a TableColumn, because CType fails for any other type. The
    ''' item is shown only when the table's schema has at least one connection and at least one
    ''' template.
    ''' </summary>
    Public Shared Function ShowMenuTemplateQuery(checkNode As RuleTreeNode) As Boolean
        Dim cons = CType(checkNode.Check.Column, FlatFileLibrary.DataSources.TableColumn).Table.Schema.Connections
        Dim temps = CType(checkNode.Check.Column, FlatFileLibrary.DataSources.TableColumn).Table.Schema.Templates
        If Not cons Is Nothing AndAlso cons.Count > 0 AndAlso Not temps Is Nothing AndAlso temps.Count() > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A where clause can be added only to a rule that is not itself inside a where, has no where
    ''' yet, and is a direct child of the top collection. The depth test is the same as in
    ''' ShowMenuAction.
    ''' </summary>
    Public Shared Function CanAddWhere(checkNode As RuleTreeNode) As Boolean
        If checkNode.InWhere Then Return False
        If checkNode.Check.HasWhere Then Return False
        If (Not checkNode.Check.Parent Is Nothing) AndAlso (checkNode.Check.Parent.Parent Is Nothing) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a ChecksCollection can receive the new rule. The form gets the target collection, the
    ''' column and the Value checker type. The rule is appended only if the user confirms with OK.
    ''' </summary>
    Private Sub menuContainerAddValue_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddValue.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        If TypeOf (selectedRuleTree.Check) Is FlatFileLibrary.ChecksCollection Then
            Dim form = New ValueRuleForm(selectedRuleTree.Check, Column, FlatFileLibrary.ValueCheckerType.Value)
            form.Location = DataRuleLocation(selectedRuleTree.Bounds.Location)
            form.ShowDialog(Me)
            If form.DialogResult = DialogResult.OK Then
                selectedRuleTree.AddCheck(form.DataRule)
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as adding a value rule, using the field comparison form.
    ''' </summary>
    Private Sub CompareFieldsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CompareFieldsToolStripMenuItem.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        If TypeOf (selectedRuleTree.Check) Is FlatFileLibrary.ChecksCollection Then
            Dim form = New CompareRuleForm(selectedRuleTree.Check, Column)
            form.Location = DataRuleLocation(selectedRuleTree.Bounds.Location)
            form.ShowDialog(Me)
            If form.DialogResult = DialogResult.OK Then
                selectedRuleTree.AddCheck(form.DataRule)
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub VBExpressionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VBExpressionToolStripMenuItem.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        If TypeOf (selectedRuleTree.Check) Is FlatFileLibrary.ChecksCollection Then
            Dim form = New ExpressionRuleForm(selectedRuleTree.Check, Column)
            form.Location = DataRuleLocation(selectedRuleTree.Bounds.Location)
            form.ShowDialog(Me)
            If form.DialogResult = DialogResult.OK Then
                selectedRuleTree.AddCheck(form.DataRule)
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the value, compare and expression handlers, this one does not check the selected
    ''' rule's type. The schema comes from casting Column.DataSource to Table. The node is refreshed
    ''' after the query rule is added.
    ''' </summary>
    Private Sub CustomQueryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddCustomQuery.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        Dim form = New CustomQueryForm(CType(Column.DataSource, FlatFileLibrary.DataSources.Table).Schema, selectedRuleTree.Check, Column)
        form.Location = DataRuleLocation(selectedRuleTree.Bounds.Location)
        form.ShowDialog(Me)
        If form.DialogResult = DialogResult.OK Then
            selectedRuleTree.AddCheck(form.DataRule)
            RaiseEvent RulesChanged(Me, EventArgs.Empty)
            selectedRuleTree.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same form as the value rule, with the Length checker type.
    ''' </summary>
    Private Sub menuContainerAddLength_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddLength.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        If TypeOf (selectedRuleTree.Check) Is FlatFileLibrary.ChecksCollection Then
            Dim form = New ValueRuleForm(selectedRuleTree.Check, Column, FlatFileLibrary.ValueCheckerType.Length)
            form.Location = DataRuleLocation(selectedRuleTree.Bounds.Location)
            form.ShowDialog(Me)
            If form.DialogResult = DialogResult.OK Then
                selectedRuleTree.AddCheck(form.DataRule)
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty AND collection owned by the selected rule and hands it to the node's
    ''' AddWhere. Nothing happens if CanAddWhere refuses.
    ''' </summary>
    Private Sub menuRulesAddWhere_Click(sender As System.Object, e As System.EventArgs) Handles menuRulesAddWhere.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        If CanAddWhere(selectedRuleTree) Then
            Dim andCol = New FlatFileLibrary.AndChecksCollection(selectedRuleTree.Check)
            selectedRuleTree.AddWhere(andCol)
            RaiseEvent RulesChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Follows the custom query path, but with the template form, and also refreshes the node after
    ''' adding.
    ''' </summary>
    Private Sub TemplateQueryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddTemplateQuery.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        Dim form = New TemplateQueryForm(CType(Column.DataSource, FlatFileLibrary.DataSources.Table).Schema, selectedRuleTree.Check, Column)
        form.Location = DataRuleLocation(selectedRuleTree.Bounds.Location)
        form.ShowDialog(Me)
        If form.DialogResult = DialogResult.OK Then
            selectedRuleTree.AddCheck(form.DataRule)
            RaiseEvent RulesChanged(Me, EventArgs.Empty)
            selectedRuleTree.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Both delete menu items go through the node's RemoveCheck.
    ''' </summary>
    Private Sub RemoveToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        selectedRuleTree.RemoveCheck()
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub menuContainerDelete_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerDelete.Click
        Dim selectedRuleTree As RuleTreeNode = CType(treeChecks.SelectedNode, RuleTreeNode)
        selectedRuleTree.RemoveCheck()
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Adds an empty nested AND container whose parent is the selected rule. The OR and NOT
    ''' handlers below do the same with their own collection types.
    ''' </summary>
    Private Sub ANDToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ANDToolStripMenuItem.Click
        Dim selectedrule As TreeNode = treeChecks.SelectedNode
        Dim selectedRuleTree As RuleTreeNode = CType(selectedrule, RuleTreeNode)
        Dim cRule As FlatFileLibrary.IDataRule = selectedRuleTree.Check
        selectedRuleTree.AddCheck(New FlatFileLibrary.AndChecksCollection(cRule))
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub ORToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ORToolStripMenuItem.Click
        Dim selectedrule As TreeNode = treeChecks.SelectedNode
        Dim selectedRuleTree As RuleTreeNode = CType(selectedrule, RuleTreeNode)
        Dim cRule As FlatFileLibrary.IDataRule = selectedRuleTree.Check
        selectedRuleTree.AddCheck(New FlatFileLibrary.OrChecksCollection(cRule))
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub NOTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NOTToolStripMenuItem.Click
        Dim selectedrule As TreeNode = treeChecks.SelectedNode
        Dim selectedRuleTree As RuleTreeNode = CType(selectedrule, RuleTreeNode)
        Dim cRule As FlatFileLibrary.IDataRule = selectedRuleTree.Check
        selectedRuleTree.AddCheck(New FlatFileLibrary.NotChecksCollection(cRule))
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The Required rule is built for this control's Column, with Nothing as its second argument.
    ''' </summary>
    Private Sub RequiredToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddRequired.Click
        Dim selectedrule As TreeNode = treeChecks.SelectedNode
        Dim selectedRuleTree As RuleTreeNode = CType(selectedrule, RuleTreeNode)
        selectedRuleTree.AddCheck(New FlatFileLibrary.RequiredChecker(Me.Column, Nothing))
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The Unique rule takes Nothing first and the Column second, the reverse argument order of
    ''' RequiredChecker.
    ''' </summary>
    Private Sub menuContainerAddUnique_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddUnique.Click
        Dim selectedrule As TreeNode = treeChecks.SelectedNode
        Dim selectedRuleTree As RuleTreeNode = CType(selectedrule, RuleTreeNode)
        selectedRuleTree.AddCheck(New FlatFileLibrary.UniqueChecker(Nothing, Me.Column))
        RaiseEvent RulesChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Unlike menuRulesAddWhere, this handler builds the where clause itself. It assigns Where,
    ''' marks the collection as InWhere, and adds the tree node with the where flag. It runs only
    ''' when the rule has no where clause or an empty one.
    ''' </summary>
    Private Sub menuContainerAddWhere_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerAddWhere.Click
        Dim selectedrule As TreeNode = treeChecks.SelectedNode
        Dim selectedRuleTree As RuleTreeNode = CType(selectedrule, RuleTreeNode)
        If selectedRuleTree.Check.Where Is Nothing OrElse selectedRuleTree.Check.Where.Count = 0 Then
            Dim andCol = New FlatFileLibrary.AndChecksCollection(selectedRuleTree.Check)
            selectedRuleTree.Check.Where = andCol
            andCol.InWhere = True
            selectedRuleTree.Nodes.Add(New RuleTreeNode(andCol, True))
            RaiseEvent RulesChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub menuRulesActions_Click(sender As System.Object, e As System.EventArgs) Handles menuRulesActions.Click
        OpenActions(CType(treeChecks.SelectedNode, RuleTreeNode))
    End Sub
    Private Sub menuContainerActions_Click(sender As System.Object, e As System.EventArgs) Handles menuContainerActions.Click
        OpenActions(CType(treeChecks.SelectedNode, RuleTreeNode))
    End Sub

    ''' <summary>
    ''' Actions can be edited only for a node whose tree parent is the root node. The check uses
    ''' tree parents rather than rule parents. An existing action is edited in place, or else a new
    ''' one is started for the rule, and it is saved back only on OK.
    ''' </summary>
    Private Sub OpenActions(node As RuleTreeNode)
        If (Not node.Parent Is Nothing) AndAlso (node.Parent.Parent Is Nothing) Then
            Dim action = node.Check.Action
            Dim form As FormAction
            If action Is Nothing Then
                form = New FormAction(node.Check)
            Else
                form = New FormAction(node.Check.Action)
            End If
            form.ShowDialog()
            If form.DialogResult = DialogResult.OK Then
                node.Check.Action = form.Action
                RaiseEvent RulesChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-applies the rounded outline after each resize, since the shape depends on the current
    ''' size.
    ''' </summary>
    Private Sub treeChecks_Resize(sender As Object, e As System.EventArgs) Handles treeChecks.Resize
        GuiMethods.RoundControl(treeChecks)
    End Sub
End Class
