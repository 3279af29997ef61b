' Enforces uniqueness across a combination of columns by reusing the hash index that UniqueChecker
' builds. Rows are grouped by the value of one chosen hash column, and only rows in the same group
' are compared on every listed column. The column list comes either from Column child elements of
' an XML definition or from a DataColumn sequence, and GetNode writes the same element shape back.
' Initiate has to run before checking, because it initiates each column and picks a hash column
' when none was marked.
Imports System.Xml.XPath
Imports System.Xml
Public Class MultipleUniqueChecker
    Inherits UniqueChecker

#Region " Initiators "

    ''' <summary>
    ''' Builds the column list from the definition's Column children, in document order. The child
    ''' with Index="Hash" becomes the hash column; if several carry it, the last one wins, and if
    ''' none does, Initiate later falls back to the first column.
    ''' </summary>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(parent, column)
        Dim nav As XPathNavigator
        Dim newColumn As ColumnOrName
        Dim xpathNodes As XPathNodeIterator
        Dim node As XPathNavigator
        nav = definition.CreateNavigator()
        xpathNodes = nav.Select("Column")
        _unique_columns = New List(Of ColumnOrName)

        For Each node In xpathNodes
            newColumn = New ColumnOrName(node, parent)
            _unique_columns.Add(newColumn)
            ' The same ColumnOrName instance is kept as the hash column, so GetNode's reference
            ' check can find it in the list.
            If node.GetAttribute("Index", "") = "Hash" Then _hash_column = newColumn
        Next
    End Sub

    ''' <summary>
    ''' Builds the checker from live columns. The base constructor gets parent.Column rather than
    ''' any column from the list.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule, ByVal columns As IEnumerable(Of DataColumn), ByVal indexColumn As DataColumn)
        MyBase.New(parent, parent.Column)
        Dim column As DataColumn

        _unique_columns = New List(Of ColumnOrName)
        For Each column In columns
            _unique_columns.Add(New ColumnOrName(column))
            ' When indexColumn is in the sequence, the hash column points at that list entry.
            If column Is indexColumn Then _hash_column = _unique_columns(_unique_columns.Count - 1)
        Next
        ' If indexColumn is not among the unique columns, a separate ColumnOrName wraps it; it
        ' then drives the index but is not compared in DuplicateRows.
        If _hash_column Is Nothing Then _hash_column = New ColumnOrName(indexColumn)
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Adds one Column child per unique column to the base element, mirroring what the XML
    ''' constructor reads. Only a hash column that is also in the list is tagged Index="Hash".
    ''' </summary>
    Friend Overrides Function GetNode() As XmlNode
        Dim myElement As XmlNode
        Dim colNode As XmlNode
        Dim column As ColumnOrName
        myElement = MyBase.GetNode
        For Each column In _unique_columns
            colNode = Document.CreateElement("Column", "")
            XmlNodeAppendAttribute(colNode, "Name", column.Name)
            If column Is _hash_column Then XmlNodeAppendAttribute(colNode, "Index", "Hash")
            myElement.AppendChild(colNode)
        Next
        Return myElement
    End Function

#Region " Abstract Functions "

    ''' <summary>
    ''' The base index is built on this column, so only rows that share its value are ever passed to
    ''' DuplicateRows.
    ''' </summary>
    Protected Overrides ReadOnly Property IndexColumn() As DataColumn
        Get
            Return _hash_column.Column
        End Get
    End Property


    Friend Overrides Sub Initiate()
        Dim column As ColumnOrName
        MyBase.Initiate()
        For Each column In _unique_columns
            column.Initiate()
        Next
        ' With no hash column, the first unique column is used; an empty column list makes this
        ' indexer throw ArgumentOutOfRangeException.
        If _hash_column Is Nothing Then
            _hash_column = _unique_columns(0)
        Else
            _hash_column.Initiate()
        End If
    End Sub


    ''' <summary>
    ''' Joins the column names with commas and no spaces; for columns A and B the result is "Unique
    ''' constraint on A,B".
    ''' </summary>
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Dim column As ColumnOrName
            Dim firstItem As Boolean
            Dim message As String = "Unique constraint on "
            firstItem = True
            For Each column In _unique_columns
                If firstItem Then
                    message = String.Concat(message, column.Name)
                    firstItem = False
                Else
                    message = String.Concat(message, ",", column.Name)
                End If
            Next
            Return message
        End Get
    End Property


    Public Overrides Sub Evaluate()
        MyBase.Evaluate()
    End Sub


    ''' <summary>
    ''' Rows count as duplicates only when every unique column holds equal values. With an empty
    ''' column list this returns True.
    ''' </summary>
    Protected Overrides Function DuplicateRows(ByVal firstRow As Integer, ByVal secondRow As Integer) As Boolean
        Dim column As ColumnOrName

        For Each column In _unique_columns
            If Not column.EqualValues(secondRow, firstRow) Then Return False
        Next
        Return True
    End Function

#End Region

#End Region

#Region " Properties & Members "

    Private _unique_columns As List(Of ColumnOrName)
    Private _hash_column As ColumnOrName

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.MultipleColumnUnique
        End Get
    End Property


    ''' <summary>
    ''' Base InitiateMyColumns iterates this list to register every compared column for loading, not
    ''' just the rule's own column.
    ''' </summary>
    Public Overrides ReadOnly Property UniqueColumns() As IEnumerable(Of DataColumn)
        Get
            Dim result As List(Of DataColumn) = New List(Of DataColumn)
            Dim column As ColumnOrName

            For Each column In _unique_columns
                result.Add(column.Column)
            Next
            Return result
        End Get
    End Property


    Public ReadOnly Property IndexedColumn() As DataColumn
        Get
            Return _hash_column.Column
        End Get
    End Property


    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Unique Columns"
        End Get
    End Property

#End Region

End Class
