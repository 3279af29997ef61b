' Mirrors a tree of data rules as TreeView nodes, one node per rule. Create looks at the rule's
' Type and calls the matching constructor. The container constructor calls Create for each child,
' so building a node from the root collection builds the whole tree. A non-empty Where collection
' becomes an extra child node flagged IsWhere. Displayed text is worked out from the rule by the
' shadowing Text property rather than stored freely. AddCheck, AddWhere and RemoveCheck change the
' rule model and the node list together so the two stay matched.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class RuleTreeNode
    Inherits TreeNode

    Private _check As IDataRule
    Private _isWhere As Boolean

    Public Property Check() As IDataRule
        Get
            Return _check
        End Get
        Set(ByVal value As IDataRule)
            _check = value
        End Set
    End Property

    Public ReadOnly Property InWhere() As Boolean
        Get
            Return _check.InWhere
        End Get
    End Property

    Public ReadOnly Property IsWhere() As Boolean
        Get
            Return _isWhere
        End Get
    End Property

    Public Shared Function Create(ByVal check As IDataRule) As RuleTreeNode
        Dim node As RuleTreeNode = Nothing
        ' Unknown rule types throw, naming the enum member, so a new DataRuleType needs its own
        ' case here.
        Select Case check.Type
            Case DataRuleType.Value, DataRuleType.Length
                node = New RuleTreeNode(CType(check, ValueCompareChecker))
            Case DataRuleType.Required
                node = New RuleTreeNode(CType(check, RequiredChecker))
            Case DataRuleType.Unique, DataRuleType.MultipleColumnUnique
                node = New RuleTreeNode(CType(check, UniqueChecker))
            Case DataRuleType.AndContainer, DataRuleType.OrContainer, DataRuleType.NotContainer
                node = New RuleTreeNode(CType(check, ChecksCollection))
            Case DataRuleType.Compare
                node = New RuleTreeNode(CType(check, FieldsCompareChecker))
            Case DataRuleType.Query
                node = New RuleTreeNode(CType(check, QueryChecker))
            Case DataRuleType.Expression
                node = New RuleTreeNode(CType(check, VBExpressionChecker))
            Case Else
                Throw New System.NotImplementedException("Node can not be created for this rule type: " & [Enum].GetName(GetType(DataRuleType), check.Type) & ".")
        End Select
        ' The Where node is added after the typed constructor has built the rule's own children,
        ' so it ends up last among them.
        If check.Where IsNot Nothing AndAlso CType(check.Where, ChecksCollection).Count > 0 Then
            node.Nodes.Add(New RuleTreeNode(CType(check.Where, ChecksCollection), True))
        End If
        Return node
    End Function

    Public Sub New(ByVal text As String)
        MyBase.New(text)
    End Sub

    Public Sub New(ByVal check As FieldsCompareChecker)
        _check = check
        ' When the rule has no column, the constructor returns before setting text and icon, so
        ' the node keeps the defaults.
        If _check.Column Is Nothing Then Exit Sub
        MyBase.Text = Text
        SelectedImageIndex = 7
        ImageIndex = 7
    End Sub
    Public Sub New(ByVal check As QueryChecker)
        _check = check
        If _check.Column Is Nothing Then Exit Sub
        MyBase.Text = Text
        ImageIndex = 2
        SelectedImageIndex = 2
    End Sub

    Public Sub New(ByVal check As ChecksCollection)
        Me.New(check, False)
    End Sub

    Public Sub New(ByVal check As ChecksCollection, ByVal isWhere As Boolean)
        _check = check

        ' Only the three container types get an icon; any other type keeps the default image
        ' index.
        Select Case CType(check, GeneralChecker).Type
            Case DataRuleType.OrContainer
                ImageIndex = 1
                SelectedImageIndex = 1
            Case DataRuleType.NotContainer
                ImageIndex = 5
                SelectedImageIndex = 5
            Case DataRuleType.AndContainer
                ImageIndex = 4
                SelectedImageIndex = 4
        End Select

        ' _isWhere is set before Text is assigned, because the Text getter reads it to produce
        ' "Where" for a container that has a parent.
        If isWhere Then
            _isWhere = True
            Text = "Where"
            ForeColor = Color.DarkBlue
            NodeFont = New Font("Courier New", 10, FontStyle.Bold, GraphicsUnit.Point, 5)
        Else
            ' A container with no parent is the root. The Text setter ignores the assigned "Rules"
            ' and stores the getter's "Rules for " plus the column's FullName instead.
            If CType(check, GeneralChecker).Parent Is Nothing Then
                ForeColor = Color.DarkGray
                Text = "Rules"
            Else
                Text = CType(check, GeneralChecker).RuleName
            End If
        End If

        ' Each child goes through Create, which recurses back into this constructor for nested
        ' containers.
        For Each checkItem As IDataRule In check
            Nodes.Add(Create(checkItem))
        Next
    End Sub

    Public Sub New(ByVal check As ValueCompareChecker)
        _check = check
        If CType(_check, GeneralChecker).Column Is Nothing Then Exit Sub
        MyBase.Text = Text
        ImageIndex = 6
        SelectedImageIndex = 6
    End Sub

    Public Sub New(ByVal check As VBExpressionChecker)
        _check = check
        If CType(_check, GeneralChecker).Column Is Nothing Then Exit Sub
        MyBase.Text = Text
        ImageIndex = 9
        SelectedImageIndex = 9
    End Sub

    ''' <summary>
    ''' Shadows TreeNode.Text. The setter discards value and writes the computed getter result into
    ''' the base text, so every assignment in this class refreshes the label from the rule.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            If _check.Parent Is Nothing Then
                Return "Rules for " & CType(Check.Column, TableColumn).FullName
            End If
            Select Case _check.Type
                Case DataRuleType.OrContainer, DataRuleType.NotContainer, DataRuleType.AndContainer
                    If _isWhere Then
                        Return "Where"
                    End If
                    Return _check.RuleName
                Case Else
                    Return _check.DataRuleMessage
            End Select
        End Get
        Set(ByVal value As String)
            MyBase.Text = Text
        End Set
    End Property


    Public Sub New(ByVal check As RequiredChecker)
        _check = check
        Text = "Required"
        ImageIndex = 8
        SelectedImageIndex = 8
    End Sub

    Public Sub New(ByVal check As UniqueChecker)
        _check = check
        Text = "Unique"
        ImageIndex = 3
        SelectedImageIndex = 3
    End Sub

    ''' <summary>
    ''' The assigned message is ignored by the setter; this just re-stores the getter's current
    ''' result, for example after the rule was edited.
    ''' </summary>
    Public Sub Refresh()
        Text = Check.DataRuleMessage
    End Sub

    Public Sub AddWhere(ByVal where As AndChecksCollection)
        Check.Where = where
        Dim whereNode As New RuleTreeNode(CType(where, ChecksCollection), True)
        Nodes.Add(whereNode)
    End Sub

    ''' <summary>
    ''' A container takes the new rule as a member. A plain rule instead becomes the new rule's
    ''' Parent.
    ''' </summary>
    Public Sub AddCheck(ByVal check As IDataRule)
        If TypeOf Me._check Is ChecksCollection Then
            CType(Me._check, ChecksCollection).Add(check)
        Else
            check.Parent = Me._check
        End If

        Dim checkNode As RuleTreeNode = Create(check)
        Dim index As Integer = -1
        ' Finds the Where node so new checks go in front of it, e.g. [A, B, Where] gives index 2
        ' and [A, B, new, Where]. If there are several, the last one's index wins.
        For Each node As RuleTreeNode In Nodes
            If node.Text = "Where" Then
                index = node.Index
            End If
        Next
        If index >= 0 Then
            Nodes.Insert(index, checkNode)
        Else
            Nodes.Add(checkNode)
        End If
        Refresh()
        ExpandAll()
    End Sub

    Public Sub RemoveCheck()
        ' For a Where node only the parent rule's Where checks are emptied; the collection object
        ' stays attached to that rule.
        If Text = "Where" Then
            If TypeOf Parent Is RuleTreeNode Then
                CType(CType(Parent, RuleTreeNode).Check.Where, ChecksCollection).Checks.Clear()
            End If
        Else
            _check.Remove()
        End If
        ' The node leaves the tree in both cases, after the model has been updated.
        Remove()
    End Sub
End Class
