''' <summary>Represents a collection of record numbers.</summary>
Public Class RecordsCollection
    Implements IEnumerable(Of Integer)

    ''' <summary>
    ''' Row numbers in the order they were added. The constructor seeds the list with one row, and
    ''' no member removes rows, so a collection holds at least one row once built.
    ''' </summary>
    Private _records As ICollection(Of Integer)

    ''' <summary>
    ''' The row given here is enumerated first. For a DuplicateRecordsCollection this puts the
    ''' master row's value first in a concatenation.
    ''' </summary>
    Public Sub New(ByVal row As Integer)
        Me._records = New List(Of Integer)
        Me._records.Add(row)
    End Sub

    ''' <summary>
    ''' Rows are not checked for duplicates. Adding the same row twice makes it appear twice in
    ''' enumeration and in Count.
    ''' </summary>
    Public Sub AddRow(ByVal row As Integer)
        If Me._records Is Nothing Then
            Me._records = New List(Of Integer)
        End If
        Me._records.Add(row)
    End Sub

    ''' <summary>
    ''' Linear scan over the list, so the cost grows with group size.
    ''' </summary>
    Public Function Contains(ByVal row As Integer) As Boolean
        For Each r As Integer In Me._records
            If r = row Then Return True
        Next
        Return False
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return Me._records.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the underlying list's enumerator. Adding rows while a For Each is running makes the
    ''' next step of the enumeration throw.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of Integer) Implements IEnumerable(Of Integer).GetEnumerator
        Return Me._records.GetEnumerator
    End Function

    ''' <summary>
    ''' The non-generic enumerator hands out the same list enumerator as the generic one, so For
    ''' Each over either interface yields the same rows in the same order.
    ''' </summary>
    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me._records.GetEnumerator
    End Function
End Class

''' <summary>Represents duplicate record groups created while merging. The groups are used to report the differences.</summary>
Public Class DuplicateRecordsCollection
    Inherits RecordsCollection


#Region " Properties "

    ''' <summary>
    ''' Row number of the group's first record. Concatenate reads the StartWith and EndWith values
    ''' at this row.
    ''' </summary>
    Private _master_row As Int32
    Private _column_replacements As List(Of Replacement)

    Public Property MasterRow() As Int32
        Get
            Return Me._master_row
        End Get
        Set(ByVal value As Int32)
            Me._master_row = value
        End Set
    End Property

    ' Gets the list of replaced columns
    Public Sub ReplaceValues(ByVal mr As MergeRows)
        ' A fresh list is built on each call, so a repeated AfterProcess replaces earlier results
        ' instead of appending to them. Each processor adds one Replacement, pairing its
        ' destination column with the value it aggregates over this group.
        Me._column_replacements = New List(Of Replacement)

        For Each mp As MergeProcessor In mr.MergeProcessors
            _column_replacements.Add(New Replacement(mp.Column, mp.GetValue(Me)))
        Next

    End Sub

    ''' <summary>
    ''' Holds an empty list until ReplaceValues runs. It is never Nothing, because both the
    ''' constructor and ReplaceValues assign a new list.
    ''' </summary>
    Public ReadOnly Property Replacements() As ICollection(Of Replacement)
        Get
            Return Me._column_replacements
        End Get
    End Property

#End Region


#Region " Methods "
    ''' <param name="row">Is the value of the key column to be written as the first value in the group.</param>
    Public Sub New(ByVal row As Integer)
        ' The base constructor puts the row into the record list as its first member, and the same
        ' row becomes the master.
        MyBase.New(row)
        MasterRow = row
        Me._column_replacements = New List(Of Replacement)
    End Sub

#End Region

End Class

''' <summary>Represents the cell value replacement that should be done in MergeRows process.</summary>
Public Class Replacement

    ''' <summary>
    ''' Pairs a destination column with the text to write there for one duplicate group.
    ''' DuplicateRecordsCollection.ReplaceValues creates these pairs.
    ''' </summary>
    Private _column As DataSources.DataColumn
    Private _value As String

    Friend ReadOnly Property Column() As DataSources.DataColumn
        Get
            Return Me._column
        End Get
    End Property

    Friend ReadOnly Property Value() As String
        Get
            Return Me._value
        End Get
    End Property

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal value As String)
        Me._column = column
        Me._value = value
    End Sub
End Class

''' <summary>Represents a value that is taken either from a column or from a fixed text.</summary>
Public Class ColumnOrText

    ''' <summary>
    ''' The element name is kept so that GetNode writes the value back under the same tag, for
    ''' example StartWith or EndWith.
    ''' </summary>
    Private _name As String
    Private _column As ColumnOrName
    Private _text As String
    Private _action As IRowAction

    ''' <summary>
    ''' A child Column element makes the value column based, with its Name attribute resolved
    ''' through the action's check. Otherwise the element's inner XML becomes fixed text. For
    ''' example, &lt;EndWith&gt;kg&lt;/EndWith&gt; gives the text kg, while
    ''' &lt;EndWith&gt;&lt;Column Name="Unit"/&gt;&lt;/EndWith&gt; reads the Unit column for each
    ''' row.
    ''' </summary>
    Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal action As IRowAction)
        Me._action = action
        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator
        Me._name = nav.LocalName
        If nav.MoveToChild("Column", "") Then
            Dim columnName As String = nav.GetAttribute("Name", "")
            Me._column = New ColumnOrName(columnName, action.Check)
        Else
            Me._text = nav.InnerXml
        End If
    End Sub

    ''' <summary>
    ''' Shared by the two public constructors below. It sets neither column nor text; each caller
    ''' sets one of them.
    ''' </summary>
    Private Sub New(ByVal action As IRowAction, ByVal nodeName As String)
        Me._action = action
        Me._name = nodeName
    End Sub

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal action As IRowAction, ByVal nodeName As String)
        Me.New(action, nodeName)
        Me._column = New ColumnOrName(column)
    End Sub

    Public Sub New(ByVal text As String, ByVal action As MergeRows, ByVal nodeName As String)
        Me.New(CType(action, IRowAction), nodeName)
        Me._text = text
    End Sub

    ''' <summary>
    ''' The action must be a RowAction, because the element is created in its column's XmlDocument.
    ''' Non-empty text is written as the element's text. Otherwise a Column child carries the column
    ''' name, and with neither set the element is left empty.
    ''' </summary>
    Friend Function GetNode() As Xml.XmlNode
        Dim node As Xml.XmlNode = CType(Me._action, RowAction).Column.Document.CreateElement(Me._name)
        If String.IsNullOrEmpty(Me._text) Then
            If Me._column IsNot Nothing Then
                Dim columnNode As Xml.XmlNode = CType(Me._action, RowAction).Column.Document.CreateElement("Column")
                CustomGeneralFunctions.XmlNodeAppendAttribute(columnNode, "Name", Me._column.Name)
                node.AppendChild(columnNode)
            End If
        Else
            node.InnerText = Me._text
        End If
        Return node
    End Function

    Friend Sub Initiate()
        If Me._column IsNot Nothing Then
            Me._column.Initiate()
        End If
    End Sub

    Public ReadOnly Property Column() As DataSources.DataColumn
        Get
            If Me._column Is Nothing Then
                Return Nothing
            End If
            Return Me._column.Column
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return Me._text
        End Get
    End Property

    ''' <summary>
    ''' Non-empty text always wins. Empty or missing text falls back to the column's value at row,
    ''' and with no column the result is Nothing. For example, text "" with column Price returns
    ''' Price at that row.
    ''' </summary>
    Default Friend ReadOnly Property Value(ByVal row As Integer) As String
        Get
            If String.IsNullOrEmpty(Me._text) Then
                If Me._column IsNot Nothing Then
                    Return Me._column(row)
                End If
                Return Nothing
            End If
            Return Me._text
        End Get
    End Property
End Class

''' <summary>
''' Builds one destination column value for a duplicate group. It joins the source column's values
''' across every row of the group, optionally framed by start and end values. The XML constructor
''' picks the aggregation through the _aggr delegate, and GetValue invokes it.
''' </summary>
Public Class MergeProcessor
    Private _column As ColumnOrName
    ''' <summary>
    ''' Private row-indexed overload of StartWith that returns the start value at a given row.
    ''' Concatenate uses it only to test whether that value is empty.
    ''' </summary>
    Private ReadOnly Property [StartWith](ByVal row As Int32) As String
        Get
            Return Me._start_with(row)
        End Get
    End Property
    Private _start_with As ColumnOrText
    Private _end_with As ColumnOrText
    Private _join_with As String
    Private _source_column As ColumnOrName
    ''' <summary>
    ''' Set only by the XML constructor, which assigns Concatenate when the element is named
    ''' Concatenate.
    ''' </summary>
    Private _aggr As _aggr_function
    Private _action As IRowAction

    Private Delegate Function _aggr_function(ByVal master As DuplicateRecordsCollection) As String

    Public ReadOnly Property StartWith() As ColumnOrText
        Get
            Return Me._start_with
        End Get
    End Property

    Public ReadOnly Property EndWith() As ColumnOrText
        Get
            Return Me._end_with
        End Get
    End Property

    Public ReadOnly Property SourceColumn() As DataSources.DataColumn
        Get
            Return Me._source_column.Column
        End Get
    End Property

    Public Property JoinWith() As String
        Get
            Return Me._join_with
        End Get
        Set(ByVal value As String)
            Me._join_with = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a processor from objects already in hand. The destination and source references wrap
    ''' the given DataColumns directly.
    ''' </summary>
    Public Sub New(ByVal destination As DataSources.DataColumn, ByVal source As DataSources.DataColumn, ByVal startWith As ColumnOrText, ByVal endWith As ColumnOrText, ByVal joinWith As String, ByVal action As IRowAction)
        Me._column = New ColumnOrName(destination)
        Me._source_column = New ColumnOrName(source)
        Me._start_with = startWith
        Me._end_with = endWith
        Me._join_with = joinWith
        Me._action = action
    End Sub

    Public ReadOnly Property Column() As DataSources.DataColumn
        Get
            Return Me._column.Column
        End Get
    End Property

    Public Function GetValue(ByVal master As DuplicateRecordsCollection) As String
        Return Me._aggr(master)
    End Function

    ''' <summary>
    ''' Example: a group of rows 5, 9 and 12 with source values A, B and C and JoinWith "; " gives
    ''' "A; B; C". With fixed start text "Items: " it gives "Items: A; B; C". The start text is
    ''' added only when the start value at the master row is non-empty.
    ''' </summary>
    Private Function Concatenate(ByVal master As DuplicateRecordsCollection) As String
        Dim re As String = ""

        If Me._start_with IsNot Nothing AndAlso String.IsNullOrEmpty(Me.StartWith(master.MasterRow)) = False Then
            re = Me._start_with.Text
        End If

        ' The separator is placed before every value except the first, so a one-row group yields
        ' just that row's value.
        Dim first As Boolean = True
        For Each i As Integer In master
            If first Then
                first = False
            Else
                re = re & Me._join_with
            End If

            ' Values are read in group order, with the master row first.
            re = re & Me._source_column(i)
        Next

        ' A space always separates the joined values from the end value, so an empty end value
        ' still leaves a trailing space. Without EndWith nothing is added.
        If Me._end_with IsNot Nothing Then re = String.Concat(re, " ", Me._end_with(master.MasterRow))

        Return re
    End Function


#Region " New from xml "
    ''' <summary>
    ''' Reads a processor from an element such as Concatenate. Its Column attribute names the
    ''' destination, and a Column child element, when present, replaces that destination.
    ''' </summary>
    Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal action As IRowAction)

        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for MergeProcessor initialiser.", "definition")
        If action Is Nothing Then Throw New ArgumentException("Action is parameter was not provided in initialiser for MergeProcessor.", "action")
        Me._action = action

        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator
        Dim iter As Xml.XPath.XPathNodeIterator = nav.SelectChildren(Xml.XPath.XPathNodeType.Element)

        Me._column = New ColumnOrName(nav.GetAttribute("Column", ""), action.Check)

        ' Only an element named Concatenate sets an aggregation and reads child elements. Any
        ' other name leaves the processor with just its destination column.
        If nav.Name = "Concatenate" Then
            Me._aggr = AddressOf Me.Concatenate

            Dim n As Xml.XPath.XPathNavigator

            For Each n In iter
                Select Case n.LocalName
                    Case "StartWith"
                        Me._start_with = New ColumnOrText(n, Me._action)
                    Case "Column"
                        Me._column = New ColumnOrName(n.GetAttribute("Name", ""), action.Check)
                    Case "EndWith"
                        Me._end_with = New ColumnOrText(n, Me._action)
                    Case "JoinWith"
                        ' The separator is taken as the element's raw inner XML, not its decoded
                        ' text.
                        Me._join_with = n.InnerXml
                    Case "SourceColumn"
                        Me._source_column = New ColumnOrName(n.GetAttribute("Name", ""), Me._action.Check)
                End Select
            Next
            ' Checked only after all children are read, so the order of child elements does not
            ' matter. StartWith, EndWith and JoinWith stay optional.
            If Me._source_column Is Nothing Then Throw New Xml.XmlException("SourceColumn element is required in the Merge.Concatenate action.")
        End If
    End Sub
#End Region

#Region " XmlNode "
    ''' <summary>
    ''' Writes a Concatenate element into the action column's document. It contains Column and
    ''' SourceColumn children by name, then the optional StartWith and EndWith, and JoinWith last.
    ''' The XML constructor reads these children in any order.
    ''' </summary>
    Friend Function GetNode() As Xml.XmlNode
        Dim _source As Xml.XmlNode

        Dim mp As Xml.XmlNode = CType(Me._action, RowAction).Column.Document.CreateElement("Concatenate")

        Dim columnNode As Xml.XmlNode = CType(Me._action, RowAction).Column.Document.CreateElement("Column")
        CustomGeneralFunctions.XmlNodeAppendAttribute(columnNode, "Name", Me._column.Name)
        mp.AppendChild(columnNode)

        _source = CType(Me._action, RowAction).Column.Document.CreateElement("SourceColumn")
        CustomGeneralFunctions.XmlNodeAppendAttribute(_source, "Name", Me._source_column.Name)
        mp.AppendChild(_source)

        If Me._start_with Is Nothing = False Then mp.AppendChild(Me._start_with.GetNode())
        If Me._end_with Is Nothing = False Then mp.AppendChild(Me._end_with.GetNode())

        _source = CType(Me._action, RowAction).Column.Document.CreateElement("JoinWith")
        _source.InnerText = Me._join_with
        mp.AppendChild(_source)

        Return mp
    End Function
#End Region

    ''' <summary>
    ''' StartWith and EndWith are optional and initiated only when present.
    ''' </summary>
    Public Sub Initiate()

        Me._column.Initiate()
        If Me._start_with IsNot Nothing Then Me._start_with.Initiate()
        If Me._end_with IsNot Nothing Then Me._end_with.Initiate()
        Me._source_column.Initiate()

    End Sub
End Class

Partial Public Class MergeRows
    Inherits ReplaceRow

    ''' <summary>
    ''' The check must be a UniqueChecker, because its master records drive AfterProcess and
    ''' WriteToValid. CType fails for any other rule type.
    ''' </summary>
    Public Sub New(ByVal check As IDataRule)
        MyBase.New(check)
        Me._processors = New List(Of MergeProcessor)
        Me._unique_check = CType(check, UniqueChecker)
    End Sub

#Region " New from xml "
    ''' <summary>New instance of MergeRows action.</summary>
    ''' <param name="definition">An object implementing INavigable interface to initiate the new instance. Generally an XmlNode.</param>
    ''' <param name="check">Check rule that will initiate the MergeRows action.</param>
    Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal check As IDataRule)
        ' The base ReplaceRow constructor reads the Value attribute. Every child element of the
        ' Merge element then becomes a MergeProcessor, in document order.
        MyBase.New(definition, check)
        Me._unique_check = CType(check, UniqueChecker)
        Me._processors = New List(Of MergeProcessor)


        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator

        Dim iter As Xml.XPath.XPathNodeIterator = nav.SelectChildren(Xml.XPath.XPathNodeType.Element)

        Dim n As Xml.XPath.XPathNavigator
        For Each n In iter
            Me.AddProcessor(New MergeProcessor(n, Me))
        Next
    End Sub
#End Region

#Region " XmlNode "

    ''' <summary>
    ''' The base node is an Action element wrapping a Merge element. Processor nodes are appended
    ''' inside that inner Merge element, which is its FirstChild.
    ''' </summary>
    Friend Overrides Function GetNode() As Xml.XmlNode

        Dim node As System.Xml.XmlNode

        node = MyBase.GetNode()

        For Each mp As MergeProcessor In Me._processors
            node.FirstChild.AppendChild(mp.GetNode())
        Next

        Return node
    End Function


    Public Overrides Function Clone() As Object
        ' The copy keeps the same check but starts with an empty processor list.
        Return New MergeRows(Me.Check)
    End Function

#End Region


#Region " Properties "

    ''' <summary>
    ''' Processors run in the order they were added, and each one yields one Replacement per group.
    ''' </summary>
    Private _processors As List(Of MergeProcessor)
    Private _unique_check As UniqueChecker

    Public ReadOnly Property MergeProcessors() As IEnumerable(Of MergeProcessor)
        Get
            Return Me._processors
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>Adds a merge processor to the action.</summary>
    ''' <param name="processor">Merge processor to add.</param>
    Public Sub AddProcessor(ByVal processor As MergeProcessor)
        Me._processors.Add(processor)
    End Sub

    Public Overrides Sub Initiate()
        ' Each processor initiates its own destination, source, start and end references.
        For Each processor As MergeProcessor In Me.MergeProcessors
            processor.Initiate()
        Next
    End Sub

    Public Sub AfterProcess()
        ' Call this once the checker has collected its groups. Every master group gets its
        ' replacements recomputed from the current processors, overwriting any earlier results.
        For Each rc As DuplicateRecordsCollection In Me._unique_check.MasterRecords
            rc.ReplaceValues(Me)
        Next

    End Sub

    Friend Overrides Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)
        ' Only rows the checker reports as master records reach the valid output, through
        ' ReplaceRow's line replacement. Every other row is left out here.
        If Me._unique_check.IsMasterRecord(row) Then
            MyBase.WriteToValid(stream, line, row)
        End If
    End Sub

    Public Overrides ReadOnly Property TargetText() As String
        Get
            ' There is no target text. GetHashCode therefore uses the base implementation, and the
            ' equality operator returns False for Merge actions.
            Return Nothing
        End Get
    End Property


    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.Merge
    End Function


#End Region

End Class
