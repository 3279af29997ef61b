' ChecksCollection is a rule that holds child rules, and each subclass decides in Evaluate how
' their results combine. CreateRuleCollection builds a collection from an XML element. The
' element's name picks the subclass, and each child element other than Where and Action becomes a
' rule through DataRuleCreator. Initiate, InitiateMyColumns and SetIndexes pass down to every
' child. Setting InWhere pushes the value to the current children. Enumeration yields a sorted
' copy of the children, while the indexer and DataRuleMessage use insertion order.
Imports System.Xml
Imports System.Xml.XPath

Public Enum ChecksCollectionType
    NotCollection
    OrCollection
    AndCollection
End Enum
''' <summary>
''' When [or] is used several consequent Checker
''' need to be combined. This class will handle this situation
''' </summary>
Public MustInherit Class ChecksCollection
    Inherits GeneralChecker
    Implements System.Collections.Generic.IEnumerable(Of IDataRule)

    ''' <summary>
    ''' The chained constructor first creates an empty list, and the given list then replaces it. If
    ''' checks is Nothing, _checks ends up Nothing, which Count and DataRuleMessage guard against.
    ''' </summary>
    Protected Sub New(ByVal checks As IList(Of IDataRule), ByVal parent As IDataRule)
        Me.New(parent)
        _checks = checks
    End Sub
    ''' <summary>
    ''' A child collection takes its parent's column. A root collection gets InWhere forced to
    ''' False; SetInWhereInChildren finds no list yet at this point, so only the own flag changes.
    ''' </summary>
    Protected Sub New(ByVal parent As IDataRule)
        Me.Parent = parent
        If Not parent Is Nothing Then
            Column = parent.Column
        Else
            MyBase.InWhere = False
            Me.SetInWhereInChildren(False)
        End If
        If Me.Checks Is Nothing Then
            _checks = New List(Of IDataRule)
        End If
    End Sub

    ''' <summary>
    ''' Children are initiated in sorted enumeration order, and then the Where collection. Where
    ''' must be a ChecksCollection, or the cast throws.
    ''' </summary>
    Friend Overrides Sub Initiate()
        For Each check As IDataRule In Me
            check.Initiate()
        Next
        If Not Me.Where Is Nothing Then
            CType(Me.Where, ChecksCollection).Initiate()
        End If
    End Sub

    ''' <summary>
    ''' Runs the base step first and then each child's step. Every child must be a GeneralChecker,
    ''' or the loop's conversion throws InvalidCastException.
    ''' </summary>
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()
        For Each gen As GeneralChecker In Me
            gen.InitiateMyColumns()
        Next
    End Sub

    ''' <summary>
    ''' Child rules in insertion order. This may be the list passed to the constructor rather than
    ''' one created here.
    ''' </summary>
    Private _checks As IList(Of IDataRule)

    ''' <summary>
    ''' Word that joins the children's messages: OR in an Or collection, AND otherwise.
    ''' </summary>
    Private ReadOnly Property _oper_txt() As String
        Get
            ' Only an Or collection joins with OR, so a Not collection joins its children with AND
            ' before NOT is prefixed.
            If Type = DataRuleType.OrContainer Then Return "OR"
            Return "AND"
        End Get
    End Property
    ''' <summary>
    ''' Returns the backing list itself. Items added through it do not get Parent set the way Add
    ''' does.
    ''' </summary>
    Public ReadOnly Property Checks() As System.Collections.Generic.ICollection(Of IDataRule)
        Get
            Return _checks
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            If _checks Is Nothing Then Return 0
            Return _checks.Count
        End Get
    End Property

    ''' <summary>
    ''' A Nothing check is ignored. Every added check gets this collection as its Parent, but its
    ''' InWhere flag is left as it was.
    ''' </summary>
    Public Overridable Sub Add(ByVal check As IDataRule)
        If check Is Nothing Then Return
        _checks.Add(check)
        check.Parent = Me
    End Sub

    ''' <summary>
    ''' The index follows insertion order, which can differ from the sorted order of For Each.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As IDataRule
        Get
            Return _checks.Item(index)
        End Get
        Set(ByVal value As IDataRule)
            _checks.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Joins the child messages in insertion order and wraps them in parentheses only when there
    ''' are two or more. For example, "x" and "y" in an Or collection give "(x " + newline + "OR
    ''' y)", and the same children in a Not collection give "NOT (x " + newline + "AND y)".
    ''' </summary>
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Dim str As String = ""
            ' An unset list yields Nothing. An empty list yields "" (or "NOT " for a Not
            ' collection).
            If _checks Is Nothing Then Return Nothing
            Dim b As Boolean = True
            For Each check As IDataRule In _checks
                If Not b Then
                    '---Take care if the 'or' or 'and'
                    str &= " " & vbNewLine & _oper_txt & " "
                End If
                str &= check.DataRuleMessage
                b = False
            Next
            If Not _checks Is Nothing AndAlso _checks.Count > 1 Then
                str = "(" & str & ")"
            End If
            If TypeOf Me Is NotChecksCollection Then str = "NOT " & str
            Return str
        End Get
    End Property

    ''' <summary>
    ''' Same order as InitiateMyColumns: the base first, then each child, and each child must be a
    ''' GeneralChecker.
    ''' </summary>
    Public Overrides Sub SetIndexes()
        MyBase.SetIndexes()
        For Each gen As GeneralChecker In Me
            gen.SetIndexes()
        Next
    End Sub

    ''' <summary>
    ''' The element name picks And, Not or Or. Any other rule type throws NotImplementedException.
    ''' Column and InWhere are set after construction, so they override what the constructor took
    ''' from the parent. Each child rule gets this collection as parent and receives the same column
    ''' and inWhere flag.
    ''' </summary>
    Public Shared Function CreateRuleCollection(ByVal definition As System.Xml.XPath.IXPathNavigable, _
                                  ByVal parent As IDataRule, _
                                  ByVal column As DataSources.DataColumn, _
                                  ByVal inWhere As Boolean) As ChecksCollection
        Dim _
            reader As XPathNavigator = _
                definition.CreateNavigator
        Dim col As ChecksCollection
        Dim colNX As DataRuleType = _
            GetCheckType(reader.Name)
        ' This list becomes the collection's backing list through the constructor.
        Dim iList As New List(Of IDataRule)
        Select Case colNX
            Case DataRuleType.AndContainer
                col = New AndChecksCollection(iList, parent)

            Case DataRuleType.NotContainer
                col = New NotChecksCollection(iList, parent)

            Case DataRuleType.OrContainer
                col = New OrChecksCollection(iList, parent)

            Case Else
                Throw New NotImplementedException _
                    ("CreateContainerCheck can only except Container types of checks")
        End Select
        col.Column = column
        col.InWhere = inWhere
        ' Walks the sibling elements under the definition. Where and Action elements are passed
        ' over, and Add drops any Nothing result from DataRuleCreator.
        If reader.MoveToChild(XPathNodeType.Element) Then
            Do
                If reader.LocalName = "Where" Then 'I AM AND REMAIN IN WHERE
                ElseIf reader.LocalName = "Action" Then
                Else
                    col.Add(DataRuleCreator.Create(reader, col, column, inWhere))
                End If
            Loop While reader.MoveToNext(XPathNodeType.Element)
        End If
        Return col
    End Function

#Region "IManageWhere Members"

    ''' <summary>
    ''' Setting the value also pushes it to every child present now; children added later keep their
    ''' own value.
    ''' </summary>
    Public Overrides Property InWhere() As Boolean
        Get
            Return MyBase.InWhere
        End Get
        Set(ByVal value As Boolean)
            MyBase.InWhere = value
            Me.SetInWhereInChildren(value)
        End Set
    End Property

    ''' <summary>
    ''' Guarded because the constructor calls this before the list exists.
    ''' </summary>
    Private Sub SetInWhereInChildren(ByVal value As Boolean)
        If Not Me.Checks Is Nothing Then
            For Each chk As IDataRule In Me.Checks
                chk.InWhere = value
            Next
        End If
    End Sub

#End Region

#Region "IXMLManageable Members"

    ''' <summary>
    ''' The element is named after the container type. Children are appended in sorted order and
    ''' must implement IHasXmlNode; the Where and Action XML come after them.
    ''' </summary>
    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim elem As System.Xml.XmlNode = _
            Document.CreateElement("", GetCheckType(Me.Type), "")
        For Each ixml As IHasXmlNode In Me
            elem.AppendChild(ixml.GetNode)
        Next
        Me.AppendWhereXml(elem.CreateNavigator)
        Me.AppendActionXml(elem.CreateNavigator)
        Return elem
    End Function

#End Region

#Region "IEnumerable(Of iCheck) Members"

    ''' <summary>
    ''' Sorts a copy of the children, so order follows the rules' own comparison, and changing the
    ''' list during enumeration does not affect the pass. The items must be comparable, or List.Sort
    ''' throws InvalidOperationException.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Dim items As New Generic.List(Of IDataRule)
        For Each itm As IDataRule In _checks
            items.Add(itm)
        Next
        items.Sort()
        Return New MyEnumerator(items)
    End Function

    ''' <summary>
    ''' Same sorted copy as the non-generic version, handed out through the list's own enumerator.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of IDataRule) Implements System.Collections.Generic.IEnumerable(Of IDataRule).GetEnumerator
        Dim items As New Generic.List(Of IDataRule)
        For Each itm As IDataRule In _checks
            items.Add(itm)
        Next
        items.Sort()
        Return CType(items.GetEnumerator(), System.Collections.Generic.IEnumerator(Of IDataRule))
    End Function

#End Region

#Region "MyEnumerator"

    ''' <summary>
    ''' Index-based walk over the sorted copy. Reading Current before the first MoveNext throws,
    ''' because the index is -1. After the end, Current keeps returning the last item.
    ''' </summary>
    Private Class MyEnumerator
        Implements System.Collections.IEnumerator

        Public Sub New(ByVal checks As List(Of IDataRule))
            _checks = checks
            ' For example, three items give iCount 2, so MoveNext succeeds three times. An empty
            ' list gives -1, so the first MoveNext returns False.
            iCount = _checks.Count - 1
        End Sub

        Private _checks As List(Of IDataRule)
        Private iIndex As Integer = -1
        Private iCount As Integer

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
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

#End Region
End Class
