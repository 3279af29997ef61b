' Defines two column rules: an Empty rule that reuses the required-value logic under its own node
' name, and a rule that compares two columns with an operator. The compare rule is built either
' from a Compare XML element or from two columns and an operator string, and GetNode writes the
' same shapes back out. InitiateMyColumns registers both compared columns for loading, and
' Initiate prepares the operator and any Where clause. Evaluate then fills the condition's two
' values for a row, reading directly when a column shares the rule column's table and through a
' row link otherwise.
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Represects Empty check class
''' </summary>
Public Class EmptyChecker
    Inherits RequiredChecker

    ''' <summary>
    ''' Creates new object of EmptyCheck class
    ''' </summary>
    ''' <param name="parent">Parent for the object. Maybe Column or Check</param>
    ''' <param name="column">Column to be checked. If not provided parent.Column is used instead</param>
    Public Sub New(ByVal parent As IDataRule, ByVal column As DataColumn)
        ' The base constructor takes the column first and the parent second, the reverse of this
        ' constructor's order.
        MyBase.New(column, parent)
    End Sub

    ''' <summary>
    ''' Indicates type of the check
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Empty
        End Get
    End Property

    ''' <summary>
    ''' Generates XML node with check definition
    ''' </summary>

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        ' The element has no namespace and gets only the Where and Action parts, since this rule
        ' writes no attributes of its own.
        Dim node As XmlElement = Me.Document.CreateElement("Empty", "")

        AppendWhereXml(node.CreateNavigator)

        AppendActionXml(node.CreateNavigator)

        Return node
    End Function
    ''' <summary>
    ''' Returns Rule Name 
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Empty"
        End Get
    End Property
End Class

Public Class FieldsCompareChecker

    Inherits CompareChecker

#Region " Fields "
    Private _my_column As ColumnOrName ' Column in table where rule cheked
    Private _ref_column As ColumnOrName 'Column that we would look in for the value to compare
    ''' <summary>
    ''' Row links to other tables are built on first use in Evaluate and then reused for every later
    ''' row.
    ''' </summary>
    Private _ref_link As DataLink 'Xr connection with column we would lookup for reference value 
    Private _my_link As DataLink

#End Region

    ''' <summary>
    ''' Reads and writes go through Condition, so Condition must be assigned first; the XML
    ''' constructor assigns it just before setting this.
    ''' </summary>
    Public Property TwoNullsAreEqual() As Boolean
        Get
            Return Me.Condition.TwoNullsAreEqual
        End Get
        Set(ByVal value As Boolean)
            Me.Condition.TwoNullsAreEqual = value
        End Set
    End Property

#Region " XML constructor and deserialisation "

    Friend Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)

        MyBase.New(column, parent)

        If definition Is Nothing Then Throw New ArgumentException( _
            "Definition is not provided for FieldsCompareChecker initialiser.", _
            "definition")

        Dim nav As XPathNavigator = definition.CreateNavigator
        ' The Column attribute is first taken as a name; an Index attribute or child Column
        ' elements may later replace this reference.
        Me._ref_column = New ColumnOrName(nav.GetAttribute("Column", ""), parent)

        Dim index_val As Integer = -1

        ' A parseable Index overrides the name: Index="3" selects by position 3, while "0" or "-1"
        ' throws; a missing or non-numeric Index is ignored.
        If Integer.TryParse(nav.GetAttribute("Index", ""), index_val) Then
            If index_val > 0 Then
                Me._ref_column = New ColumnOrName(CInt(nav.GetAttribute("Index", "")), parent)
            Else
                Throw New XmlException("Index in Compare rule should be greater then zero")
            End If
        End If

        Me.OperatorString = nav.GetAttribute("Condition", "")

        If String.IsNullOrEmpty(Me.OperatorString) Then
            Throw New XmlException("Compare rule is missing Condition attribute")
        End If

        ' Two XML shapes are accepted: a Column attribute compares the checked column with the
        ' named one, while child Column elements give the left side (first child) and the right
        ' side (next element sibling); if the first child is not a Column element, the left side
        ' stays the rule's own column.
        If Not String.IsNullOrEmpty(nav.GetAttribute("Column", "")) Then
            If Me._ref_column Is Nothing Then
                Throw New XmlException("Either Index or Name attribute should be provided in Column node")
            End If

            Me._my_column = New ColumnOrName(column)
        Else
            Me._my_column = New ColumnOrName(Me.Column)
            If nav.MoveToFirstChild Then
                If nav.Name = "Column" Then
                    Me._my_column = New ColumnOrName(nav, parent)
                End If
            Else
                ' A Compare element with neither a Column attribute nor any child node is
                ' rejected.
                Throw New XmlException("Compare rule should have at list one column definition")
            End If

            If nav.MoveToNext(XPathNodeType.Element) Then
                If nav.Name = "Column" Then
                    Me._ref_column = New ColumnOrName(nav, parent)
                End If
            End If
        End If

        Try

        Catch ex As System.NullReferenceException
            Throw New XmlException("Condition attribute is missing in the compare rule", ex)
        End Try
        ' The Condition object must exist before TwoNullsAreEqual is set below, because that
        ' property stores into it.
        Me.Condition = Condition.Create(Me.OperatorString)

        Dim twoNullsEqual As String = nav.GetAttribute("NullsEqual", "")

        ' Only the text True enables equal nulls; any other value, including an empty attribute,
        ' leaves it False.
        Me.TwoNullsAreEqual = (twoNullsEqual = "True")
    End Sub

#End Region

    Public Sub New(ByVal parent As IDataRule, ByVal column1 As DataColumn, ByVal column2 As DataColumn, _
       ByVal condition As String, ByVal nullsEqual As Boolean)
        ' The rule's own column is taken from parent.Column, so parent must not be Nothing; the
        ' two compared columns need not equal it.
        MyBase.New(parent.Column, parent)

        Me.MyColumn = column1
        Me.RefColumn = column2
        Me.OperatorString = condition
        Me.Condition = FlatFileLibrary.Condition.Create(Me.OperatorString)
        Me.Condition.TwoNullsAreEqual = nullsEqual
    End Sub

    Friend Overrides Sub Initiate()
        MyBase.Initiate()
        ' The Where clause is cast to ChecksCollection, so any non-empty Where reaching here must
        ' be a collection; an empty one is skipped.
        If Not Me.Where Is Nothing AndAlso Me.Where.Count > 0 Then
            If GlobalErr.DefaultSwitch.TraceInfo Then _
            Trace.WriteLine("Initiating rules <Where> clause", "Rule Details")


            DirectCast(Me.Where, ChecksCollection).Initiate()
        End If
    End Sub


    Public Property RefColumn() As DataColumn
        Get
            Return Me._ref_column.Column
        End Get
        Set(ByVal value As DataColumn)
            Me._ref_column = New ColumnOrName(value)
        End Set
    End Property

    Public Property MyColumn() As DataColumn
        Get
            Return Me._my_column.Column
        End Get
        Set(ByVal value As DataColumn)
            Me._my_column = New ColumnOrName(value)
        End Set
    End Property
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()


        ' The reference column's table must load that column; if it is already listed for loading,
        ' Initiate is called on the wrapper instead.
        Dim dt As DataTable = Me.RefColumn.DataSource

        If Not dt.ColumnForLoadExists(Me.RefColumn.Name) Then
            dt.AddColumnToLoad(Me.RefColumn)
        Else
            Me._ref_column.Initiate()
        End If
        dt = Me.MyColumn.DataSource

        ' When the left side is the rule's own column, it is not registered again, only re-wrapped
        ' from Me.Column.
        If Not Me.MyColumn Is Me.Column Then
            If Not dt.ColumnForLoadExists(Me._my_column.Name) Then
                dt.AddColumnToLoad(Me._my_column.Column)
            Else
                Me._my_column.Initiate()
            End If
        Else
            Me._my_column = New ColumnOrName(Me.Column)
        End If

    End Sub
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            ' Example: with OperatorString "=" and the left side being the rule's column, the
            ' message is "value = " followed by the reference column's full name.
            If Me._my_column = Me.Column Then
                Return "value " & Me.OperatorString & " " & Me._ref_column.Column.FullName
            Else
                Return Me._my_column.Column.FullName & " " & Me.OperatorString & " " & Me._ref_column.Column.FullName
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Compare
        End Get
    End Property

    Friend Overrides Function GetNode() As System.Xml.XmlNode

        Dim node As XmlElement = Me.Document.CreateElement("", "Compare", "")

        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Condition", Me.OperatorString)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "NullsEqual", Me.TwoNullsAreEqual.ToString)

        ' Mirrors the XML constructor: a differing left side is written as two child Column
        ' elements, otherwise the reference goes in a Column attribute; each name is short when
        ' its column is in the rule column's table and full otherwise.
        If Me._my_column <> Me.Column Then


            Dim columnNode As XmlNode = Me.Document.CreateElement("", "Column", "")

            If Me._my_column.Column.DataSource Is Me.Column.DataSource Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(columnNode, "Name", Me._my_column.Name)
            Else
                CustomGeneralFunctions.XmlNodeAppendAttribute(columnNode, "Name", Me._my_column.Column.FullName)
            End If

            node.AppendChild(columnNode)

            columnNode = Me.Document.CreateElement("", "Column", "")

            If Me._ref_column.Column.DataSource Is Me.Column.DataSource Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(columnNode, "Name", Me._ref_column.Name)
            Else
                CustomGeneralFunctions.XmlNodeAppendAttribute(columnNode, "Name", Me._ref_column.Column.FullName)
            End If

            node.AppendChild(columnNode)

        Else
            If Me._ref_column.Column.DataSource Is Me.Column.DataSource Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Column", Me._ref_column.Column.Name)
            Else
                CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Column", Me._ref_column.Column.FullName)
            End If

        End If

        AppendWhereXml(node.CreateNavigator)

        AppendActionXml(node.CreateNavigator)

        Return node


    End Function

    ''' <summary>
    ''' Does actual check.
    ''' </summary>
    ''' <param name="row">Row in data table where rule is tested</param>
    ''' <returns>True if rule is satsfied. False otherwise</returns>
    ''' The method will get Compaired attribute value and reference attribute value
    ''' if they satisfied condition - function will return True
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean

        Dim iMyRow As Integer

        ' A same-table column uses the row index unchanged; a column in another table is reached
        ' by mapping the row through the link, and a negative lookup result feeds Nothing into the
        ' condition.
        If Me._my_column.Column.DataSource Is Me.Column.DataSource Then
            Me.Condition.FirstValue = Me._my_column.Item(row)
        Else

            If Me._my_link Is Nothing Then
                SetLink(Me.Parent, Me._my_column.Column, Me._my_link)
            End If

            iMyRow = Me._my_link.LookupRow(row)
            If iMyRow >= 0 Then
                Me.Condition.FirstValue = Me._my_column.Item(iMyRow)
            Else
                Me.Condition.FirstValue = Nothing
            End If
        End If

        If Me._ref_column.Column.DataSource Is Me.Column.DataSource Then
            Me.Condition.SecondValue = Me._ref_column.Item(row)
        Else
            If Me._ref_link Is Nothing Then
                SetLink(Me.Parent, Me._ref_column.Column, Me._ref_link)
            End If

            iMyRow = Me._ref_link.LookupRow(row)

            If iMyRow >= 0 Then
                Me.Condition.SecondValue = Me._ref_column.Item(iMyRow)
            Else
                Me.Condition.SecondValue = Nothing
            End If

        End If

        Return Me.Condition.Result

    End Function

    Public Overrides Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent)
        ' Runs base preparation, then Initiate, then the parameterless Evaluate; only interrupt
        ' and out-of-range errors are logged, both are rethrown with their original stack, and any
        ' other exception passes up unlogged.
        Try
            MyBase.RunChecks(wait)
            Me.Initiate()
            Me.Evaluate()
        Catch ex As InterruptedException
            GlobalErr.logger.LogError(ex.Message, "ValueChecker.RunChecks")
            Throw
        Catch ex As ArgumentOutOfRangeException
            GlobalErr.logger.LogError(ex.Message, "ValueChecker.RunChecks")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns Rule Name 
    ''' </summary>
    ''' <value></value>
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Compare"
        End Get
    End Property


End Class
