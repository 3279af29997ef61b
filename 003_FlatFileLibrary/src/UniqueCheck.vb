' Finds duplicate rows, with UniqueChecker comparing a single column and MultipleUniqueChecker
' comparing a combination of columns. Evaluate clears earlier results and builds a hash index that
' maps each index-column value to the rows holding it, with blank values under one placeholder
' key. It then hands over to the base Evaluate. A row fails when an earlier, non-deleted row in
' the same bucket matches it on every unique column. Failures are grouped by master row, and a
' Merge or DupesReport action is attached to each master only once. The multi-column variant
' hashes on one chosen column and compares the other columns row by row.
Imports System.Xml.Xpath
Public Class MultipleUniqueChecker
    Inherits UniqueChecker

    ''' <summary>
    ''' Each Column child becomes a ColumnOrName, and a child marked Index="Hash" becomes the bucket
    ''' column. If several are marked the last one wins; if none is marked, Initiate falls back to
    ''' the first column.
    ''' </summary>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(parent, column)
        Dim cn As ColumnOrName
        Dim xPath As XPathNavigator = definition.CreateNavigator()
        Dim un As XPathNodeIterator = xPath.Select("Column")
        _unique_columns = New List(Of ColumnOrName)
        For Each x As XPathNavigator In un
            cn = New ColumnOrName(x, parent)
            _unique_columns.Add(cn)
            If x.GetAttribute("Index", "") = "Hash" Then
                _hash_column = cn
            End If
        Next
    End Sub

    ''' <summary>
    ''' When indexColumn is not among columns it is still used for bucketing, but DuplicateRows
    ''' never compares it.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule, ByVal columns As IEnumerable(Of DataSources.DataColumn), ByVal indexColumn As FlatFileLibrary.DataSources.DataColumn)
        MyBase.New(parent, parent.Column)
        _unique_columns = New List(Of ColumnOrName)
        For Each col As DataSources.DataColumn In columns
            _unique_columns.Add(New ColumnOrName(col))
            If col Is indexColumn Then _hash_column = _unique_columns(_unique_columns.Count - 1)
        Next
        If _hash_column Is Nothing Then _hash_column = New ColumnOrName(indexColumn)
    End Sub

    Private ReadOnly _unique_columns As List(Of ColumnOrName)
    Private _hash_column As ColumnOrName
    ''' <summary>
    ''' Appends a Column child per unique column to the base Unique element and marks the hash
    ''' column with Index="Hash", so the XML constructor can rebuild the same rule.
    ''' </summary>
    Friend Overrides Function GetNode() As Xml.XmlNode
        Dim element As Xml.XmlNode = MyBase.GetNode()
        Dim x As Xml.XmlNode
        For Each col As ColumnOrName In _unique_columns
            x = Document.CreateElement("Column", "")
            CustomGeneralFunctions.XmlNodeAppendAttribute(x, "Name", col.Name)
            If col Is _hash_column Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(x, "Index", "Hash")
            End If
            element.AppendChild(x)
        Next
        Return element
    End Function

    ''' <summary>
    ''' When no column was marked, _hash_column stays Nothing until Initiate runs, so this must not
    ''' be read earlier.
    ''' </summary>
    Protected Overrides ReadOnly Property IndexColumn() As DataSources.DataColumn
        Get
            Return _hash_column.Column
        End Get
    End Property
    ''' <summary>
    ''' Item(0) throws when the definition had no Column children.
    ''' </summary>
    Friend Overrides Sub Initiate()
        MyBase.Initiate()
        For Each _col As ColumnOrName In _unique_columns
            _col.Initiate()
        Next
        If _hash_column Is Nothing Then
            _hash_column = _unique_columns.Item(0)
        Else
            _hash_column.Initiate()
        End If
    End Sub

    ''' <summary>
    ''' For columns A and B the message is "Unique constraint on A,B".
    ''' </summary>
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Dim _message As String = "Unique constraint on "
            Dim first As Boolean = True
            For Each col As ColumnOrName In _unique_columns
                If first Then
                    _message &= col.Name
                    first = False
                Else
                    _message &= "," & col.Name
                End If
            Next
            Return _message
        End Get
    End Property

    Public Overrides Sub Evaluate()
        MyBase.Evaluate()
    End Sub

    ''' <summary>
    ''' Rows count as duplicates only when every unique column holds equal values; an empty column
    ''' list would make any two rows duplicates.
    ''' </summary>
    Protected Overrides Function DuplicateRows(ByVal firstRow As Integer, ByVal secondRow As Integer) As Boolean
        For Each _col As ColumnOrName In _unique_columns
            If Not _col.EqualValues(secondRow, firstRow) Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.MultipleColumnUnique
        End Get
    End Property

    Public Overrides ReadOnly Property UniqueColumns() As IEnumerable(Of DataSources.DataColumn)
        Get
            Dim l As New List(Of DataSources.DataColumn)
            For Each c As ColumnOrName In _unique_columns
                l.Add(c.Column)
            Next
            Return l
        End Get
    End Property

    Public ReadOnly Property IndexedColumn() As DataSources.DataColumn
        Get
            Return _hash_column.Column
        End Get
    End Property
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Unique Columns"
        End Get
    End Property

End Class



Public Class UniqueChecker
    Inherits GeneralChecker


    ''' <summary>
    ''' Column and Parent are assigned again after the base constructor has received them.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(column, parent)
        Me.Column = column
        Me.Parent = parent
    End Sub

    Protected ReadOnly Property HashIndex() As Hashtable
        Get
            Return _hash_index
        End Get
    End Property
    Private _hash_index As Hashtable

    Private _merge As MergeRows
    ''' <summary>
    ''' Setting a Merge action also keeps it as MergeRows for AfterProcess. Setting Nothing or
    ''' another action type leaves any earlier _merge in place until Initiate recomputes it.
    ''' </summary>
    Public Overrides Property Action() As IRowAction
        Get
            Return MyBase.Action
        End Get
        Set(ByVal value As IRowAction)
            MyBase.Action = value
            If value Is Nothing Then Return
            If value.Type = EnumActionType.Merge Then
                _merge = CType(value, MergeRows)
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return Column.Name & " unique constraint"
        End Get
    End Property

    ''' <summary>
    ''' A definition with at least one Column child gives a multi-column rule; otherwise a
    ''' single-column rule on the given column.
    ''' </summary>
    Public Shared Function CreateUniqueRule(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As FlatFileLibrary.DataSources.DataColumn) As UniqueChecker
        If definition Is Nothing Then
            Throw New ArgumentException("Definition is not provided for UniqueCheck CreateUniqueRule function.", "definition")
        End If
        Dim xPath As Xml.XPath.XPathNavigator = definition.CreateNavigator()
        If xPath.MoveToChild("Column", "") = True Then
            Return New MultipleUniqueChecker(definition, parent, column)
        Else
            Return New UniqueChecker(parent, column)
        End If
    End Function

    ''' <summary>
    ''' A row counts as removed when the first action recorded for it is Delete or Move. Each guard
    ''' returns False for missing action data or a row beyond the recorded actions.
    ''' </summary>
    Protected Function DeletedRow(ByVal row As Integer) As Boolean
        If Column Is Nothing Then Return False
        If Column.DataSource Is Nothing Then Return False
        If Column.DataSource.Actions Is Nothing Then Return False
        If Column.DataSource.Actions.Count <= row Then Return False
        If Column.DataSource.Actions.Item(row) Is Nothing Then Return False
        If Column.DataSource.Actions.Item(row).Count <= 0 Then Return False
        Select Case Column.DataSource.Actions.Item(row).Item(0).Type
            Case EnumActionType.Delete, EnumActionType.Move
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Old duplicate groups are cleared and the index is rebuilt before the per-row checks, so
    ''' repeated runs start from the current data.
    ''' </summary>
    Public Overrides Sub Evaluate()
        _master_records.Clear()
        BuildIndex()
        MyBase.Evaluate()
    End Sub

    ''' <summary>
    ''' A removed row always passes, and a bucket holding one row passes. Otherwise the row fails
    ''' against the first earlier, non-removed row that DuplicateRows confirms. For example, if rows
    ''' 2, 5 and 9 hold the same value, row 2 finds no earlier row and passes, while rows 5 and 9
    ''' each fail and are recorded against an earlier match.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        If DeletedRow(row) Then Return True
        Dim masterRow As Integer
        Dim value As String = IndexColumn.Cell(row)
        ' Blank cells share one placeholder bucket, so blank values can be reported as duplicates
        ' of each other.
        If String.IsNullOrEmpty(value) Then value = "^EMPTY$"
        Dim c As RecordsCollection = CType(HashIndex(value), RecordsCollection)
        If c.Count > 1 Then
            For Each masterRow In c
                If masterRow < row AndAlso DuplicateRows(masterRow, row) AndAlso Not DeletedRow(masterRow) Then
                    AddDuplicate(masterRow, row)
                    Return False
                End If
            Next
            Return True
        Else
            Return True
        End If
    End Function

    Protected Overridable Function DuplicateRows(ByVal firstRow As Integer, ByVal secondRow As Integer) As Boolean
        If Column.Cell(firstRow) = Column.Cell(secondRow) Then
            Return True
        End If
        Return False
    End Function
    Protected Sub AddDuplicate(ByVal master As Integer, ByVal duplicate As Integer)
        ' Only Merge and DupesReport work on the master, and their action is added to it only once.
        ' The check must come before AddDuplicateRow, which makes the row a master.
        If Not IsMasterRecord(master) AndAlso (TypeOf Action Is MergeRows OrElse TypeOf Action Is DuplicatesReport) Then Column.DataSource.AddAction(Action, master)
        AddDuplicateRow(master, duplicate)
    End Sub

    ''' <summary>
    ''' Linear scan over the master groups.
    ''' </summary>
    Public Function IsMasterRecord(ByVal row As Integer) As Boolean
        For Each rs As DuplicateRecordsCollection In _master_records
            If rs.MasterRow = row Then Return True
        Next
        Return False
    End Function

    Protected Overridable ReadOnly Property IndexColumn() As DataSources.DataColumn
        Get
            Return Column
        End Get
    End Property
    ''' <summary>
    ''' Each key maps to a RecordsCollection created with its first row and extended with later rows
    ''' in ascending row order. The table is sized to the row count on the first build and cleared
    ''' on later builds.
    ''' </summary>
    Protected Sub BuildIndex()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Building index for unique constraint.", "Unique Rule")
        If Not _hash_index Is Nothing Then
            _hash_index.Clear()
        Else
            _hash_index = New Hashtable(IndexColumn.DataSource.RowsCount)
        End If
        Dim Value As String
        Dim rs As RecordsCollection
        For row As Integer = 0 To IndexColumn.DataSource.RowsCount - 1
            Value = IndexColumn.Cell(row)
            If String.IsNullOrEmpty(Value) Then Value = "^EMPTY$"
            If Not _hash_index.ContainsKey(Value) Then
                rs = New RecordsCollection(row)
                _hash_index.Add(Value, rs)
            Else
                rs = CType(_hash_index.Item(Value), RecordsCollection)
                rs.AddRow(row)
            End If
        Next
    End Sub

    Public Sub AfterProcess()
        If Not _merge Is Nothing Then
            _merge.AfterProcess()
        End If
    End Sub

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim xElement As Xml.XmlElement = Document.CreateElement("Unique", "")
        AppendWhereXml(xElement.CreateNavigator)
        AppendActionXml(xElement.CreateNavigator())
        Return xElement
    End Function

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Unique
        End Get
    End Property
    ''' <summary>
    ''' Appends the duplicate to the master's group, creating the group on the first duplicate found
    ''' for that master.
    ''' </summary>
    Public Sub AddDuplicateRow(ByVal master As Integer, ByVal dupe As Integer)
        Dim dRows As DuplicateRecordsCollection
        For Each dRows In _master_records
            If dRows.MasterRow = master Then
                dRows.AddRow(dupe)
                Return
            End If
        Next
        dRows = New DuplicateRecordsCollection(master)
        dRows.AddRow(dupe)
        _master_records.Add(dRows)
    End Sub
    Private ReadOnly _master_records As New List(Of DuplicateRecordsCollection)
    Public ReadOnly Property MasterRecords() As IEnumerable(Of DuplicateRecordsCollection)
        Get
            Return _master_records
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when the row is not a master.
    ''' </summary>
    Public Default ReadOnly Property MasterRecord(ByVal row As Integer) As DuplicateRecordsCollection
        Get
            For Each m As DuplicateRecordsCollection In _master_records
                If m.MasterRow = row Then
                    Return m
                End If

            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Duplicates() As IEnumerable(Of DuplicateRecordsCollection)
        Get
            Return _master_records
        End Get
    End Property

    ''' <summary>
    ''' Every unique column is registered for loading, not only the rule's own column, so
    ''' DuplicateRows can read their cells.
    ''' </summary>
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()
        For Each col As DataSources.DataColumn In UniqueColumns()
            Column.DataSource.AddColumnToLoad(col)
        Next

    End Sub
    ''' <summary>
    ''' The action is initiated first, then _merge is recomputed from the current action, and the
    ''' Where rules are initiated only when at least one exists.
    ''' </summary>
    Friend Overrides Sub Initiate()
        If Not Action Is Nothing Then Action.Initiate()
        If (Not Action Is Nothing AndAlso Action.Type = EnumActionType.Merge) Then
            _merge = CType(Action, MergeRows)
        Else
            _merge = Nothing
        End If
        If Not Where Is Nothing AndAlso Where.Count > 0 Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            CType(Where, ChecksCollection).Initiate()
        End If
    End Sub

    ''' <summary>
    ''' The single-column case compares only the rule's column; MultipleUniqueChecker returns all of
    ''' its columns instead.
    ''' </summary>
    Public Overridable ReadOnly Property UniqueColumns() As IEnumerable(Of DataSources.DataColumn)
        Get
            Dim l As New List(Of DataSources.DataColumn)
            l.Add(Column)
            Return l
        End Get
    End Property

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Unique"
        End Get
    End Property

End Class
