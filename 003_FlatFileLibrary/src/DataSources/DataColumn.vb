' Models one column of a data source together with the data rules that check its values. A column
' is built in code from a name or index, or from a Column XML element. The element's attributes
' set the name, format, Required and Optional, and every child element except Comment becomes a
' rule in the column's AndChecksCollection; GetNode writes the same shape back. Initiate queues
' the column for loading in its source, InitiateInRules lets each rule resolve the columns it
' refers to, and RunChecks runs the rules between validating and validated events. Two columns are
' equal when their sources share an alias and their full names match ignoring case.
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml.XPath
Imports System.Threading

Namespace DataSources

Public Class DataColumn
    Inherits TableColumn
    Implements IHasXmlNode, ICommentable

#Region "Constructors"

    Public Sub New(ByVal dataSource As DataSource, ByVal index As Integer)

        MyBase.New(dataSource, index)

        ' The column keeps its own reference to the source and starts with an empty rule
        ' collection that it owns.
        _data_source = dataSource

        Checks = New AndChecksCollection(Me)

    End Sub

    Public Sub New(ByVal dataSource As DataSource, ByVal name As String)

        MyBase.New(dataSource, name)

        _data_source = dataSource

        Checks = New AndChecksCollection(Me)

    End Sub

    ''' <summary>
    ''' Creates column definition based on the Xml information document
    ''' </summary>
    ''' <param name="definition">Xml node that contains definition of the column</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal definition As IXPathNavigable, ByVal source As DataSource)

        ' The index is -1 because a column read from XML has no position yet.
        MyBase.New(source, -1)

        If definition Is Nothing Then

            Throw New System.ArgumentException("Definition is not provided for DataColumn initialiser.", "definition")

        End If

        _data_source = source

        Checks = New AndChecksCollection(Me)

        Dim navigator As XPathNavigator = definition.CreateNavigator

        If definition Is Nothing Then

            Exit Sub

        End If

        ' An absent or empty Name attribute leaves whatever name the base constructor set.
        If Not String.IsNullOrEmpty(navigator.GetAttribute("Name", "")) Then

            Me.Name = navigator.GetAttribute("Name", "")

        End If

        Me.Format = navigator.GetAttribute("Format", "")

        Dim requiredstring As String = navigator.GetAttribute("Required", "")

        If Not String.IsNullOrEmpty(requiredstring) Then

            ' TryParse writes straight into Required and accepts "True" or "False" in any case.
            ' Any other non-empty text is an error, and an absent attribute leaves Required
            ' unchanged.
            If (Not Boolean.TryParse(requiredstring, Required)) Then

                Throw New XmlException("Required attribute in Column element must have value of either False are True.")

            End If

        End If

        If Not String.IsNullOrEmpty(navigator.GetAttribute("Optional", "")) Then

            ' Unlike Required, Optional is set only by the exact text "True"; anything else means
            ' False.
            Me.OptionalColumn = navigator.GetAttribute("Optional", "") = "True"

        Else

            Me.OptionalColumn = False

        End If

        ' Every child element other than Comment is treated as a data rule, and XML comments are
        ' passed over. Comment keeps its text content. An XML error is rethrown with the column's
        ' full name.
        If navigator.MoveToChild(XPathNodeType.Element) Then

            Do

                Select Case navigator.Name

                    Case "Comment" : Me.Comment = navigator.Value

                    Case Else

                        Try
                            AddRule(DataRuleCreator.Create(navigator, Checks, Me))

                        Catch ex As XmlException
                            Throw New XmlException("Failed to process data rule node within column " & Me.FullName & " definition.", ex)
                        End Try

                End Select


            Loop Until Not navigator.MoveToNext(XPathNodeType.Element)

        End If

    End Sub


    Public Overridable Sub Initiate()

        Trace.WriteLineIf(FlatFileLibrary.GlobalErr.DefaultSwitch.TraceInfo, "Initiating File Column - " & Me.FullName, "Info")

        ' If a column with this name is already queued for loading, this one replaces it, so the
        ' last column initiated under a given name wins.
        If Not Me.DataSource.ColumnForLoadExists(Me.Name) Then

            _data_source.AddColumnToLoad(Me)

        Else                        'Column with the same name already exists in the loading stack
            _data_source.ColumnToLoad(Me.Name) = Me

        End If

    End Sub

#End Region

    Public ReadOnly Property Order() As Integer

        Get
            Dim i As Integer
            ' Finds the position among all columns of the source using the = operator. A column
            ' without a name never matches itself, so it gets -1.
            For Each col As DataColumn In Me.DataSource.AllColumns
                If col = Me Then Return i
                i += 1
            Next
            Return -1
        End Get


    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' A TableColumn that is not a DataColumn is never equal.
        If TypeOf obj Is TableColumn Then
            ' Equality to a DataColumn uses the = operator. Objects that are not TableColumns fall
            ' back to the base comparison.
            Return TypeOf obj Is DataColumn AndAlso Me = CType(obj, DataColumn)
        End If
        Return MyBase.Equals(obj)
    End Function

#Region "Index in the data source"

    Private _index_in_data As Integer

    Public Property IndexInData() As Integer

        Get
            Return _index_in_data
        End Get
        Set(ByVal value As Integer)
            ' Any negative value is stored as -1.
            If value < 0 Then
                Me._index_in_data = -1
            Else
                Me._index_in_data = value
            End If
        End Set

    End Property

#End Region

    ''' <summary>
    ''' Adds a data rule to the column's checks.
    ''' </summary>
    Public Sub AddRule(ByVal rule As IDataRule)
        Checks.Add(rule)
    End Sub

    ''' <summary>
    ''' Removes old data rule and creates a new one after it
    ''' </summary>
    ''' <param name="rule">OLd rule</param>
    ''' <param name="newRule">New data rule</param>
    ''' <remarks></remarks>
    Public Sub ReplaceDataRule(ByVal rule As IDataRule, ByVal newRule As IDataRule)

        If newRule Is Nothing Then

            Throw New ArgumentException("Can not replace data rule with Nothing value.", "rule")

        End If

        ' The old rule is removed first. Its InWhere flag and Where clause are then carried over,
        ' and so is its action when the new rule has none. Finally the new rule is added to the
        ' old rule's parent collection.
        rule.Remove()

        newRule.InWhere = rule.InWhere

        If Not rule.Where Is Nothing Then

            ' Where is rebuilt from its XML so the new rule does not share the old instance. As
            ' when a rule is read, the new rule is its parent and its rules are in a Where.
            newRule.Where = CType(ChecksCollection.CreateRuleCollection(CType(rule.Where, ChecksCollection).GetNode(), newRule, rule.Column, True), AndChecksCollection)

        End If

        If newRule.Action Is Nothing AndAlso rule.Action IsNot Nothing Then

            ' The row action is rebuilt from its XML as well, for the new rule.
            newRule.Action = RowActionCreator.Create(CType(rule.Action, RowAction).GetNode(), newRule)

        End If

        ' Only a parent that is a ChecksCollection can take the new rule; any other parent type
        ' throws.
        If TypeOf rule.Parent Is FlatFileLibrary.ChecksCollection Then

            CType(rule.Parent, ChecksCollection).Add(newRule)

        Else

            Throw New System.NotImplementedException

        End If

    End Sub

#Region "Run checks"

    Public Sub RunChecks(ByVal wait As AutoResetEvent)

        OnValidating(New EventArgs)

        ' valid becomes True only when every rule ran without throwing. The Finally block reports
        ' the outcome either way, and any exception still propagates.
        Dim valid As Boolean = False

        Try

            Dim check As IDataRule

            For Each check In Checks

                check.RunChecks(wait)

            Next

            valid = True

        Finally

            OnValidated(New ColumnValidatedEventArgs(valid))

        End Try

    End Sub

#End Region

#Region "Operators"

    Public Overloads Shared Operator <>(ByVal col1 As DataColumn, ByVal col2 As DataColumn) As Boolean

        Return Not (col1 = col2)

    End Operator

    Public Overloads Shared Operator =(ByVal col1 As DataColumn, ByVal col2 As DataColumn) As Boolean

        ' Both names must be non-empty, so an unnamed column is never equal even to itself. Two
        ' columns in sources with the same alias whose full names differ only in case are equal.
        Return (col1.DataSource.SameAliasWith(col2.DataSource) _
               AndAlso (Not String.IsNullOrEmpty(col1.Name)) _
               AndAlso (Not String.IsNullOrEmpty(col2.Name)) _
               AndAlso UCase(col1.FullName) = UCase(col2.FullName))


    End Operator

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function

#End Region

#Region "Xml"

    Public Overridable Function GetNode() As System.Xml.XmlNode Implements System.Xml.IHasXmlNode.GetNode

        ' Needs a data source that has a document. The element is created with the prefix mstns
        ' and an empty namespace URI.
        Dim node As XmlNode = Document.CreateNode(XmlNodeType.Element, "mstns", "Column", "")

        XmlNodeAppendAttribute(node, "Name", Name)

        If Not String.IsNullOrEmpty(Format) Then

            XmlNodeAppendAttribute(node, "Format", Me.Format)

        End If

        If Not String.IsNullOrEmpty(_comment) Then

            Dim commentNode As XmlNode = Document.CreateNode(XmlNodeType.Element, "", "Comment", "")

            commentNode.InnerText = _comment

            node.AppendChild(commentNode)

        End If

        ' Required and Optional are written only when True, which matches what the constructor
        ' assumes when they are absent.
        If Me.Required Then XmlNodeAppendAttribute(node, "Required", "True")

        If Me.OptionalColumn Then XmlNodeAppendAttribute(node, "Optional", "True")

        Dim rule As System.Xml.IHasXmlNode

        ' Each rule appends its own node after any Comment child, in collection order, so reading
        ' the XML back rebuilds the rules in the same order.
        For Each rule In Checks

            node.AppendChild(rule.GetNode)

        Next

        Return node

    End Function


#End Region

#Region "Comments"

    Public Property Comment() As String Implements ICommentable.Comment
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

#End Region

    <System.Xml.Serialization.XmlElement("Comment")> _
    Private _comment As String


#Region "Xml Document"

    Friend ReadOnly Property Document() As XmlDocument
        Get
            If Not Me.DataSource Is Nothing Then

                Return Me.DataSource.Document

            End If


            Return Nothing

        End Get
    End Property

#End Region

    Public Shared Function GetColumnName(ByVal fullColumnName As String) As String
        If Not fullColumnName Is Nothing Then

            If fullColumnName Like "*.*" Then

                ' Keeps everything after the first dot and removes square brackets.
                ' "[Orders].[Amount]" has its dot at position 9 of 17 characters, which leaves the
                ' right 8 characters, "[Amount]", and then "Amount". A name with no dot, or
                ' Nothing, comes back unchanged.
                Dim temp As String = Right(fullColumnName, Len(fullColumnName) - InStr(fullColumnName, "."))
                temp = Replace(temp, "[", "")
                temp = Replace(temp, "]", "")
                Return temp
            End If

        End If

        Return fullColumnName
    End Function


#Region "Fields"

    Private _data_source As DataSource

    Private _format As String


#End Region

#Region "Properties"

    Public Property OptionalColumn As Boolean = False

    Public Property DataSource() As DataSource
        Get
            Return _data_source
        End Get
        Set(ByVal value As DataSource)
            _data_source = value
        End Set
    End Property


    Public Property Format() As String
        Get
            Return _format
        End Get
        Set(ByVal value As String)
            _format = value
        End Set
    End Property

    Public Property Checks() As AndChecksCollection
        Get
            ' Backed by the base class field _checks, which InitiateInRules also iterates.
            Dim result As AndChecksCollection = MyBase._checks
            Return result
        End Get
        Set(ByVal value As AndChecksCollection)
            _checks = value
        End Set
    End Property

#End Region

    Public Sub InitiateInRules()

        Dim Check As GeneralChecker

        ' Each rule is cast to GeneralChecker and asked to resolve the columns it refers to.
        For Each Check In _checks

            Check.InitiateMyColumns()

        Next

    End Sub

    Public Overrides Sub Remove()

        ' Removal is handed to the data source that holds the column.
        Me.DataSource.Remove(Me)

    End Sub

    Public Overridable ReadOnly Property ColumnType() As DataColumnType
        Get
            ' A base column reports no specific type; derived column classes may override this.
            Return DataColumnType.None
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
