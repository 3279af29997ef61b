Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Represets collection of checks.
''' </summary>
Partial Public MustInherit Class ChecksCollection

    Inherits GeneralChecker

    Implements System.Collections.Generic.IEnumerable(Of IDataRule)

    ''' <summary>
    ''' Walks a fixed list given at construction. The last index is taken once, so items added to
    ''' that list later are not visited. Current is only valid after MoveNext has returned True.
    ''' </summary>
    Private Class MyEnumerator

        Implements System.Collections.IEnumerator

        Public Sub New(ByVal checks As List(Of IDataRule))
            _checks = checks

            ' Last valid index. An empty list gives -1, so the first MoveNext returns False.
            iCount = _checks.Count - 1
        End Sub
        Private _checks As List(Of IDataRule)
        Private iIndex As Integer = -1
        Private iCount As Integer

        ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return _checks(iIndex)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If iIndex < iCount Then
                iIndex += 1
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            iIndex = -1
        End Sub
    End Class

    ''' <summary>
    ''' The delegated constructor runs first and creates an empty list, which the given list then
    ''' replaces.
    ''' </summary>
    Protected Sub New(ByVal checks As System.Collections.Generic.IList(Of IDataRule), ByVal parent As IDataRule)
        Me.New(parent)
        Me._checks = checks
    End Sub
    Protected Sub New(ByVal parent As IDataRule)
        Me.Parent = parent

        ' A root container has no parent, so it is forced out of WHERE mode instead of taking the
        ' parent's column.
        If Not parent Is Nothing Then 'if Container is a root then its parent is null
            Me.Column = parent.Column
        Else
            Me.InWhere = False
            Me.SetInWhereInChildren(InWhere)
        End If

        ' Makes sure a list exists so Add works on a container built only from a parent.
        If (Me.Checks Is Nothing) Then
            Me._checks = New System.Collections.Generic.List(Of IDataRule)
        End If

    End Sub

    Friend Overrides Sub Initiate()

        ' Children are initiated in sorted order, and the Where clause after them. Where must be a
        ' ChecksCollection here.
        For Each check As GeneralChecker In Me
            check.Initiate()
        Next

        If Not Me.Where Is Nothing Then DirectCast(Me.Where, ChecksCollection).Initiate()

    End Sub
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()
        For Each check As GeneralChecker In Me
            check.InitiateMyColumns()
        Next

    End Sub
    ''' <summary>
    ''' Get checks collection
    ''' </summary>
    Public ReadOnly Property Checks() As System.Collections.Generic.ICollection(Of IDataRule)
        Get
            Return Me._checks
        End Get
    End Property

    ''' <summary>
    ''' Base run first, then Initiate, then Evaluate, so children are prepared before any row is
    ''' evaluated.
    ''' </summary>
    Public Overrides Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent)
        MyBase.RunChecks(wait)
        Me.Initiate()
        Evaluate()

    End Sub
    ''' <summary>
    ''' Returns checks collection count
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property Count() As Integer
        Get
            If Me._checks Is Nothing Then
                Return 0
            End If
            Return Me._checks.Count
        End Get
    End Property

    ''' <summary>
    ''' Adds check to the checks collection
    ''' </summary>
    ''' <param name="check">check to be added</param>
    Public Overridable Sub Add(ByVal check As IDataRule)
        ' Nothing is ignored. Duplicates are allowed. The added check is re-parented to this
        ' container, but its InWhere flag is not changed.
        If check Is Nothing Then
            Return
        End If

        Me._checks.Add(check)
        check.Parent = Me
    End Sub

    ''' <summary>
    ''' Creates copy of the object
    ''' </summary>
    ''' <returns>Copied object</returns>
    Public Overrides Function Clone() As Object
        ' Returns Nothing when there is no list. A root AND container is rebuilt from its column
        ' because it has no parent to pass.
        If Me._checks Is Nothing Then Return Nothing
        Dim newcollection As ChecksCollection = Nothing
        Dim newcheck As GeneralChecker

        Select Case Me.Type
            Case DataRuleType.AndContainer
                If Me.Parent Is Nothing Then
                    newcollection = New AndChecksCollection(Me.Column)
                Else
                    newcollection = New AndChecksCollection(Me.Parent)
                End If
            Case DataRuleType.OrContainer
                newcollection = New OrChecksCollection(Me.Parent)
            Case DataRuleType.NotContainer
                newcollection = New NotChecksCollection(Me.Parent)
        End Select

        ' Children are deep-cloned and re-parented to the copy, so the copy and the source share
        ' no checks.
        For Each check As GeneralChecker In Me._checks
            newcheck = DirectCast(check.Clone(), GeneralChecker)
            newcheck.Parent = newcollection
            newcollection.Checks.Add(newcheck)
        Next

        ' The Where clause is cloned against the new collection so its owner is the copy.
        newcollection.Where = WhereClone(newcollection)

        ' The column is copied last and overrides whatever the constructor took from the parent.
        newcollection.Column = Me.Column

        Return newcollection
    End Function
    ''' <summary>
    ''' Returns collection chech by its index
    ''' </summary>
    ''' <value>The index.</value>
    Default Public Property Item(ByVal index As Integer) As IDataRule
        Get
            Return Me._checks(index)
        End Get
        Set(ByVal value As IDataRule)
            Me._checks(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Generates Data Rule Message
    ''' </summary>
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            ' Child messages are joined with the operator text in insertion order, not the sorted
            ' order used by Evaluate. With children "a" and "b" and operator text "AND", a NOT
            ' container gives "NOT (a AND b)". A single child is not wrapped in brackets.
            Dim message As String = ""

            If Me._checks Is Nothing Then
                Return Nothing
            End If
            Dim flag As Boolean = True

            For Each check As GeneralChecker In Me._checks
                If Not flag Then
                    message &= " " & _oper_txt & " "
                End If

                message &= check.DataRuleMessage

                flag = False
            Next

            If Not Me._checks Is Nothing AndAlso Me._checks.Count > 1 Then
                message = "(" & message & ")"
            End If

            If TypeOf Me Is NotChecksCollection Then message = "NOT " & message

            Return message
        End Get
    End Property
    ''' <summary>
    ''' Call for object to set column indexes
    ''' </summary>
    Public Overrides Function SetIndexes() As Boolean

        ' The base indexes must succeed before children are asked. Stops at the first child that
        ' fails.
        If MyBase.SetIndexes() Then

            For Each check As GeneralChecker In Me

                If Not check.SetIndexes() Then
                    Return False
                End If
            Next

            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Creates check or checks collection from XML node
    ''' </summary>
    ''' <returns>Check or checks collection</returns>
    Public Overloads Shared Function CreateRuleCollection(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn, ByVal inWhere As Boolean) As ChecksCollection
        ' The element name picks the container type. Any non-container name throws.
        Dim nav As XPathNavigator = definition.CreateNavigator
        Dim newCheck As ChecksCollection = Nothing

        Dim checktype As DataRuleType = GeneralChecker.GetCheckType(nav.Name)
        Dim checks As New System.Collections.Generic.List(Of IDataRule)

        Select Case checktype
            Case DataRuleType.AndContainer
                newCheck = New AndChecksCollection(checks, parent)
            Case DataRuleType.NotContainer
                newCheck = New NotChecksCollection(checks, parent)
            Case DataRuleType.OrContainer
                newCheck = New OrChecksCollection(checks, parent)
            Case Else
                Throw New System.NotImplementedException("CreateContainerCheck can only except Container types of checks")

        End Select

        ' Set before children are created. Each child also receives inWhere through Create.
        newCheck.InWhere = inWhere


        If nav.MoveToFirstChild Then


            Do

                ' Where and Action elements are not rules, so they are not added as children. An
                ' element with no children gives an empty collection.
                If nav.LocalName = "Where" Then
                    Continue Do
                End If

                If nav.LocalName = "Action" Then
                    Continue Do
                End If

                newCheck.Add(GeneralChecker.Create(nav, newCheck, column, inWhere))

            Loop While nav.MoveToNext
        End If

        Return newCheck

    End Function
    ''' <summary>
    ''' Indicates to check collection and to each of the collections object if the owner is run in WHERE or not.
    ''' Than based on this indicator elements would be identified that were 
    ''' created inline insied of WHERE clause of the owner column/check
    ''' </summary>
    Public Overrides Property InWhere() As Boolean
        Get
            Return MyBase.InWhere
        End Get
        Set(ByVal value As Boolean)
            ' Pushes the flag to children present now. Checks added later through Add keep their
            ' own value.
            MyBase.InWhere = value
            Me.SetInWhereInChildren(value)

        End Set
    End Property
    Private Sub SetInWhereInChildren(ByVal value As Boolean)
        If Not Checks Is Nothing Then
            For Each check As GeneralChecker In Checks
                check.InWhere = value
            Next
        End If
    End Sub
    ''' <summary>
    ''' Generates XML node with check collection definition
    ''' </summary>
    Friend Overrides Function GetNode() As System.Xml.XmlNode

        ' The element name comes from the container type. Children are written in sorted order,
        ' then Where, then Action.
        Dim node As XmlNode = Me.Document.CreateElement("", GeneralChecker.GetCheckType(Me.Type), "")

        For Each check As GeneralChecker In Me
            node.AppendChild(check.GetNode)
        Next
        AppendWhereXml(node.CreateNavigator)
        AppendActionXml(node.CreateNavigator)
        Return node
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates a sorted copy, so changing the collection inside a For Each does not break
        ' the loop. Sort needs the items to be comparable and throws otherwise.
        Dim coll As New List(Of IDataRule)
        For Each check As GeneralChecker In Me._checks
            coll.Add(check)
        Next
        coll.Sort()
        Return New MyEnumerator(coll)
    End Function


    ''' <summary>
    ''' Same sorted snapshot as the non-generic enumerator, so both kinds of loop see the same
    ''' order.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of IDataRule) Implements System.Collections.Generic.IEnumerable(Of IDataRule).GetEnumerator
        Dim coll As New List(Of IDataRule)
        For Each check As GeneralChecker In Me._checks
            coll.Add(check)
        Next
        coll.Sort()
        Return coll.GetEnumerator
    End Function
End Class

''' <summary>
''' Represets NOT collection of checks.
''' </summary>
Public Class NotChecksCollection

    Inherits ChecksCollection

    ''' <summary>
    ''' Creates new NotChecksCollectionObject
    ''' </summary>
    ''' <param name="Parent">Parent for the object. Maybe Column or Check</param>
    Public Sub New(ByVal Parent As IDataRule)
        MyBase.New(New List(Of IDataRule), Parent)
    End Sub
    Public Sub New(ByVal checks As System.Collections.Generic.IList(Of IDataRule), ByVal parent As IDataRule)
        MyBase.New(checks, parent)
    End Sub
    ''' <summary>
    ''' Performs check
    ''' </summary>
    ''' <param name="row">Row number where the check should be performed</param>
    ''' <returns>Return True is all checks related to the collection return true</returns>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean

        ' True as soon as any child fails. False when all pass, including for an empty collection.
        For Each check As GeneralChecker In Me
            If check.Evaluate(row) = False Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Indicates type of check
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.NotContainer
        End Get
    End Property

    ''' <summary>
    ''' Returns Rule Name 
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Not"
        End Get
    End Property


End Class
''' <summary>
''' Represets AND collection of checks.
''' </summary>
Public Class AndChecksCollection

    Inherits ChecksCollection

    ''' <summary>
    ''' Creates new AndChecksCollection object
    ''' </summary>
    ''' <param name="checks">Checks to be added to collection</param>
    ''' <param name="parent">Parent for the object. Maybe Column or Check</param>
    Public Sub New(ByVal checks As System.Collections.Generic.IList(Of IDataRule), ByVal parent As IDataRule)
        MyBase.New(checks, parent)
    End Sub
    ''' <summary>
    ''' Creates new AndChecksCollection object
    ''' </summary>
    ''' <param name="parent">Parent for the object. Maybe Column or Check</param>
    Public Sub New(ByVal parent As IDataRule)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' Creates new AndChecksCollection object. Used as wrapper for new added rules
    ''' </summary>
    ''' <param name="column">Column Object</param>
    Public Sub New(ByVal column As DataColumn)

        ' Root AND container with no parent. The column is set after the base constructor has
        ' cleared WHERE mode.
        MyBase.New(DirectCast(Nothing, IDataRule))

        Me.Column = column


    End Sub
    ''' <summary>
    ''' Performs check
    ''' </summary>
    ''' <param name="row">Row number where the check should be performed</param>
    ''' <returns>Return True is all checks related to the collection return true</returns>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        ' Stops at the first failing child in sorted order. An empty collection returns True.
        For Each check As GeneralChecker In Me
            If check.Evaluate(row) = False Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Indicates type of check
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.AndContainer
        End Get
    End Property
    ''' <summary>
    ''' Returns Rule Name 
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "And"
        End Get
    End Property

End Class
''' <summary>
''' Represets OR collection of checks.
''' </summary>
Public Class OrChecksCollection

    Inherits ChecksCollection

    ''' <summary>
    ''' Creates empty new OrChecksCollection object
    ''' </summary>
    ''' <param name="parent">Parent for the object. Maybe Column or Check</param>
    Public Sub New(ByVal parent As IDataRule)
        MyBase.New(New System.Collections.Generic.List(Of IDataRule), parent)
    End Sub
    ''' <summary>
    ''' Creates new OrChecksCollection object
    ''' </summary>
    ''' <param name="checks">Container with checks to be added. XML</param>
    ''' <param name="parent">Parent for the object. Maybe Column or Check</param>
    Public Sub New(ByVal checks As System.Collections.Generic.IList(Of IDataRule), ByVal parent As IDataRule)
        MyBase.New(checks, parent)
    End Sub
    ''' <summary>
    ''' Performs check
    ''' </summary>
    ''' <param name="row">Row number where the check should be performed</param>
    ''' <returns>Return True is all checks related to the collection return true</returns>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        ' Stops at the first passing child. An empty collection returns False.
        For Each check As GeneralChecker In Me
            If check.Evaluate(row) = True Then Return True
        Next

        Return False

    End Function
    ''' <summary>
    ''' Indicates type of the object
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.OrContainer
        End Get
    End Property
    ''' <summary>
    ''' Returns Rule Name 
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Or"
        End Get
    End Property

End Class
