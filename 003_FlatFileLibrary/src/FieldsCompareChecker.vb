' Compares, row by row, a value from one column with a value from a referenced column, using an
' operator built from a condition string and optionally treating two missing values as equal.
' Rules are read from a Compare definition or built from two columns. GetNode writes them back in
' the same two layouts the XML constructor accepts. Initiate and InitiateMyColumns prepare the
' rule before Evaluate runs. Columns from another data source are reached through data links that
' Evaluate creates on first use and keeps for later rows.
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Represesnt rule that compares values of two fields
''' </summary>
''' <remarks></remarks>
Public Class FieldsCompareChecker
    Inherits CompareChecker

    ''' <summary>
    ''' If two fields has no values
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Attribute NullsEqual in comapre node</remarks>
    Property TwoNullsAreEqual() As Boolean
        Get
            Return Condition.TwoNullsAreEqual
        End Get
        Set(ByVal value As Boolean)
            Condition.TwoNullsAreEqual = value
        End Set
    End Property

    ''' <summary>
    ''' Initiates the compare validation rule
    ''' </summary>
    ''' <param name="definition">Xml node containing definition</param>
    ''' <param name="parent">Rule parent (column)</param>
    ''' <param name="column">Rule column</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(column, parent)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for FieldsCompareChecker initialiser.", "definition")
        Dim ruleXml As XPathNavigator = definition.CreateNavigator
        ' In the short form, the Column attribute names the referenced column, which is compared
        ' with the rule's own column.
        _ref_column = New ColumnOrName(ruleXml.GetAttribute("Column", ""), parent)
        Dim index As Integer = -1
        ' A missing Index attribute fails TryParse and is skipped; a numeric one must be 1 or more
        ' and then replaces the name-based reference, for example Index="2".
        If Integer.TryParse(ruleXml.GetAttribute("Index", ""), index) Then
            If index > 0 Then
                _ref_column = New ColumnOrName(CInt(ruleXml.GetAttribute("Index", "")), parent)
            Else
                Throw New XmlException("Index in Compare rule should be greater then zero")
            End If
        End If
        OperatorString = ruleXml.GetAttribute("Condition", "")
        If String.IsNullOrEmpty(OperatorString) Then Throw New XmlException("Compare rule is missing Condition attribute")
        ' Two layouts are accepted: a Column attribute, or child Column elements where the first
        ' gives the compared column and the next element sibling gives the referenced one.
        If Not String.IsNullOrEmpty(ruleXml.GetAttribute("Column", "")) Then
            If _ref_column Is Nothing Then Throw New XmlException("Either Index or Name attribute should be provided in Column node")
            _my_column = New ColumnOrName(column)
        Else
            _my_column = New ColumnOrName(Me.Column)
            ' With no Column attribute the compared column defaults to the rule column and at
            ' least one child node is required; a first child that is not a Column element keeps
            ' that default.
            If ruleXml.MoveToFirstChild Then
                If ruleXml.Name = "Column" Then
                    _my_column = New ColumnOrName(ruleXml, parent)
                End If
            Else
                Throw New XmlException("Compare rule should have at list one column definition")
            End If
            If ruleXml.MoveToNext(XPathNodeType.Element) Then
                If ruleXml.Name = "Column" Then
                    _ref_column = New ColumnOrName(ruleXml, parent)
                End If
            End If
        End If

        Try
        Catch ex As NullReferenceException
            Throw New XmlException("Condition attribute is missing in the compare rule", ex)
        End Try
        ' The operator text becomes the comparison object whose FirstValue and SecondValue
        ' Evaluate fills for each row.
        Condition = ConditionCreator.Create(OperatorString)

        ' Read from a fresh navigator, since ruleXml may have moved onto a child Column.
        Dim nulls As String = definition.CreateNavigator.GetAttribute("NullsEqual", "")
        ' Only the exact text True enables null equality; this matches Boolean.ToString as written
        ' by GetNode, while "true" would leave it off.
        TwoNullsAreEqual = (nulls = "True")
    End Sub

    Public Sub New(ByVal parent As IDataRule, ByVal column1 As DataSources.DataColumn, ByVal column2 As DataSources.DataColumn, ByVal condition As String, ByVal nullsEqual As Boolean)
        ' The rule column is taken from the parent, so this overload needs a parent that has a
        ' column.
        MyBase.New(parent.Column, parent)
        MyColumn = column1
        RefColumn = column2
        OperatorString = condition
        Me.Condition = ConditionCreator.Create(OperatorString)
        Me.Condition.TwoNullsAreEqual = nullsEqual
    End Sub

    Friend Overrides Sub Initiate()
        ' Resolves the operator type from the stored text before evaluation; the Where conditions
        ' are initiated only when there are any.
        OperatorType = ConditionTypeParser.GetOperatorType(OperatorString, "Dummy")
        If Not Where Is Nothing AndAlso Where.Count > 0 Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            Where.Initiate()
        End If
    End Sub

    ''' <summary>
    ''' Referenced column name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property RefColumn() As DataSources.DataColumn
        Get
            Return _ref_column.Column
        End Get
        Set(ByVal value As DataSources.DataColumn)
            _ref_column = New ColumnOrName(value)
        End Set
    End Property

    ''' <summary>
    ''' Column of the data source to which the rule added
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MyColumn() As DataSources.DataColumn
        Get
            Return _my_column.Column
        End Get
        Set(ByVal value As DataSources.DataColumn)
            _my_column = New ColumnOrName(value)
        End Set
    End Property

    Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()
        ' Each column the comparison reads must be registered for loading in its own data source;
        ' a column already registered is only re-initiated.
        Dim ds As DataSources.DataSource = RefColumn.DataSource
        If Not ds.ColumnForLoadExists(RefColumn.Name) Then
            ds.AddColumnToLoad(RefColumn)
        Else
            _ref_column.Initiate()
        End If
        ds = MyColumn.DataSource
        ' When the compared column is the rule column itself it needs no extra loading, and its
        ' wrapper is rebuilt around that column.
        If MyColumn IsNot Me.Column Then
            If Not ds.ColumnForLoadExists(_my_column.Name) Then
                ds.AddColumnToLoad(_my_column.Column)
            Else
                _my_column.Initiate()
            End If
        Else
            _my_column = New ColumnOrName(Me.Column)
        End If
    End Sub

    ''' <summary>
    ''' Represents the rule in a text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Overrides ReadOnly Property DataRuleMessage() As String
        Get
            If _my_column Is Column Then
                Return "value " + OperatorString + " " + _ref_column.Column.FullName
            End If
            ' Puts both full names around the operator, as in "<compared> > <referenced>" for the
            ' operator ">".
            Return _my_column.Column.FullName + " " + OperatorString + " " + _ref_column.Column.FullName
        End Get
    End Property

    Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Compare
        End Get
    End Property

    ''' <summary>
    ''' Node contains definition of compare rule
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function GetNode() As XmlNode
        Dim ruleXml As XmlNode
        ruleXml = Document.CreateElement("", "Compare", "")
        XmlNodeAppendAttribute(ruleXml, "Condition", OperatorString)
        XmlNodeAppendAttribute(ruleXml, "NullsEqual", TwoNullsAreEqual.ToString)
        ' The child-element layout is written when the compared column differs from the rule
        ' column, otherwise the attribute layout. A name is written short when its data source
        ' shares an alias with the rule's source, and in full otherwise.
        If _my_column IsNot Me.Column Then
            Dim XmlMyClmn As XmlNode = Document.CreateElement("", "Column", "")
            If _my_column.Column.DataSource.SameAliasWith(Me.Column.DataSource) Then
                XmlNodeAppendAttribute(XmlMyClmn, "Name", _my_column.Name)
            Else
                XmlNodeAppendAttribute(XmlMyClmn, "Name", _my_column.Column.FullName)
            End If
            ruleXml.AppendChild(XmlMyClmn)
            Dim XmlRefClmn As XmlNode = Document.CreateElement("", "Column", "")
            If _ref_column.Column.DataSource.SameAliasWith(Me.Column.DataSource) Then
                XmlNodeAppendAttribute(XmlRefClmn, "Name", _ref_column.Name)
            Else
                XmlNodeAppendAttribute(XmlRefClmn, "Name", _ref_column.Column.FullName)
            End If
            ruleXml.AppendChild(XmlRefClmn)
        Else
            If _ref_column.Column.DataSource.SameAliasWith(Me.Column.DataSource) Then
                XmlNodeAppendAttribute(ruleXml, "Column", _ref_column.Column.Name)
            Else
                XmlNodeAppendAttribute(ruleXml, "Column", _ref_column.Column.FullName)
            End If

        End If
        ' Where conditions and the row action are appended after the column settings, so they are
        ' kept when the rule is cloned through GetNode.
        AppendWhereXml(ruleXml.CreateNavigator)
        AppendActionXml(ruleXml.CreateNavigator)
        Return ruleXml
    End Function

    Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Dim rowNumber As Integer
        ' A column from the rule's own source is read at the same row number.
        If _my_column.Column.DataSource.SameAliasWith(Me.Column.DataSource) Then
            Condition.FirstValue = _my_column.Cell(row)
        Else
            If _my_link Is Nothing Then
                ' The link is created once and kept in the field, so later rows reuse it; SetLink
                ' throws DataLinkNotExistsException when the two sources have no link.
                SetLink(Parent, _my_column.Column, _my_link)
            End If
            ' A negative lookup result means there is no matching row, so the value becomes
            ' Nothing and the condition's null handling decides the outcome.
            rowNumber = _my_link.LookupRow(row)
            If rowNumber >= 0 Then
                Condition.FirstValue = _my_column.Cell(rowNumber)
            Else
                Condition.FirstValue = Nothing
            End If
        End If
        If _ref_column.Column.DataSource.SameAliasWith(Me.Column.DataSource) Then
            Condition.SecondValue = _ref_column.Cell(row)
        Else
            If _ref_link Is Nothing Then
                SetLink(Parent, _ref_column.Column, _ref_link)
            End If
            rowNumber = _ref_link.LookupRow(row)
            If rowNumber >= 0 Then
                Condition.SecondValue = _ref_column.Cell(rowNumber)
            Else
                Condition.SecondValue = Nothing
            End If
        End If
        ' Result applies the operator to the two values set above for this row.
        Return Condition.Result
    End Function


    Overrides ReadOnly Property RuleName() As String
        Get
            Return "Compare"
        End Get
    End Property

    Private _ref_column As ColumnOrName
    Private _my_column As ColumnOrName
    ''' <summary>
    ''' Links are filled on first use by Evaluate; Nothing means one has not been created yet.
    ''' </summary>
    Private _my_link As DataSources.DataLink
    Private _ref_link As DataSources.DataLink

End Class
