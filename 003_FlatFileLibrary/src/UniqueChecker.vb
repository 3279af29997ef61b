' Detects repeated values in a column. Each run rebuilds a hash index from index key to row
' numbers, then compares each row only with earlier rows under the same key. When a duplicate is
' found, the rule's action is attached to the first occurrence (the master) and the later row is
' recorded under it in _master_records. CreateUniqueRule picks MultipleUniqueChecker when the
' definition lists columns. A Merge action is kept separately so AfterProcess can finish it.
Imports System.Xml.XPath
Imports System.Xml
Public Class UniqueChecker
    Inherits GeneralChecker

#Region " Initiators "

    Public Sub New(ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
    End Sub


    ''' <summary>
    ''' Sets Column and Parent through their properties instead of calling the base constructor with
    ''' them.
    ''' </summary>
    Public Sub New(ByVal parent As GeneralChecker, ByVal column As DataColumn)
        Me.Column = column
        Me.Parent = parent
    End Sub

#End Region

#Region " Functions "

    Public Overrides Property Action() As RowAction
        Get
            Return MyBase.Action
        End Get
        Set(ByVal value As RowAction)
            ' A Merge action is also cached as _merge for AfterProcess; Initiate recomputes this
            ' cache from the current action.
            MyBase.Action = value
            If value Is Nothing Then Exit Property
            If value.Type = EnumActionType.Merge Then
                _merge = CType(value, MergeRows)
            End If
        End Set
    End Property


    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return String.Concat(Column.Name, " unique constraint")
        End Get
    End Property


    Public Shared Function CreateUniqueRule(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn) As UniqueChecker
        Dim nav As XPathNavigator
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for UniqueCheck CreateUniqueRule function.", "definition")
        nav = definition.CreateNavigator()
        ' Any Column child element makes this a multi-column rule that receives the whole
        ' definition.
        If nav.MoveToChild("Column", "") Then
            Return New MultipleUniqueChecker(definition, parent, column)
        Else
            Return New UniqueChecker(parent, column)
        End If
    End Function


    Public Overrides Sub RunChecks(ByVal wait As Threading.AutoResetEvent)
        MyBase.RunChecks(wait)
        Evaluate()
    End Sub


    ''' <summary>
    ''' A row counts as deleted when its first queued action is Delete or Move. The chained guards
    ''' return False for a missing column or data source, missing actions, or a row beyond the
    ''' action list.
    ''' </summary>
    Protected Function DeletedRow(ByVal row As Integer) As Boolean
        If Not Column Is Nothing AndAlso Not Column.DataSource Is Nothing AndAlso Not Column.DataSource.Actions Is Nothing AndAlso Column.DataSource.Actions.Count > row AndAlso Not Column.DataSource.Actions(row) Is Nothing AndAlso Column.DataSource.Actions(row).Count > 0 Then
            Select Case Column.DataSource.Actions(row)(0).Type
                Case EnumActionType.Delete, EnumActionType.Move
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Clears the duplicates from earlier runs and rebuilds the index before the base evaluation,
    ''' so Evaluate(row) always finds its key in the index.
    ''' </summary>
    Public Overrides Sub Evaluate()
        _master_records.Clear()
        BuildIndex()
        MyBase.Evaluate()
    End Sub


    ''' <summary>
    ''' Deleted rows always pass, and blank values share one sentinel key so they group together.
    ''' Example: values X, Y, X in rows 0 to 2 give X -&gt; {0, 2}. Row 0 has no earlier candidate
    ''' and passes. Row 2 matches row 0, so AddDuplicate(0, 2) runs and the row fails. Only the
    ''' first matching earlier row is recorded.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        If DeletedRow(row) Then Return True
        Dim index As String = IndexColumn.Item(row)
        If String.IsNullOrEmpty(index) Then index = "^EMPTY$"
        Dim records As RecordsCollection = CType(HashIndex.Item(index), RecordsCollection)
        If records.Count > 1 Then
            For Each candidate_row As Integer In records
                If candidate_row < row AndAlso DuplicateRows(candidate_row, row) AndAlso Not DeletedRow(candidate_row) Then
                    AddDuplicate(candidate_row, row)
                    Return False
                End If
            Next
            Return True
        Else
            Return True
        End If
    End Function


    Protected Overridable Function DuplicateRows(ByVal firstRow As Integer, ByVal secondRow As Integer) As Boolean
        If Column.Item(firstRow) = Column.Item(secondRow) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' IsMasterRecord is checked before AddDuplicateRow registers the master, so the action is
    ''' queued on a master row only once, however many duplicates it has.
    ''' </summary>
    Protected Sub AddDuplicate(ByVal master As Integer, ByVal duplicate As Integer)
        If Not IsMasterRecord(master) Then Column.DataSource.AddAction(Action, master)
        AddDuplicateRow(master, duplicate)
    End Sub


    Public Function IsMasterRecord(ByVal row As Integer) As Boolean
        Dim nonDupe As DuplicateRecordsCollection
        For Each nonDupe In _master_records
            If nonDupe.MasterRow = row Then Return True
        Next
        Return False
    End Function


    ''' <summary>
    ''' Column whose values key the hash index; subclasses override it to group rows by another
    ''' column.
    ''' </summary>
    Protected Overridable ReadOnly Property IndexColumn() As DataColumn
        Get
            Return Column
        End Get
    End Property


    ''' <summary>
    ''' Maps each index key to a RecordsCollection of row numbers, added in ascending row order. An
    ''' existing table is cleared and reused; a new one is sized to the row count.
    ''' </summary>
    Protected Sub BuildIndex()
        Dim i As Integer
        Dim key As String
        Dim records As RecordsCollection
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Building index for unique constraint.", "Unique Rule")

        If Not _hash_index Is Nothing Then
            _hash_index.Clear()
        Else
            _hash_index = New Hashtable(IndexColumn.DataSource.Rows)
        End If

        For i = 0 To IndexColumn.DataSource.Rows - 1
            key = IndexColumn.Item(i)
            If String.IsNullOrEmpty(key) Then key = "^EMPTY$"
            If Not _hash_index.ContainsKey(key) Then
                records = New RecordsCollection(i)
                _hash_index.Add(key, records)
            Else
                records = CType(_hash_index.Item(key), RecordsCollection)
                records.AddRow(i)
            End If
        Next
    End Sub


    Public Sub AfterProcess()
        If Not _merge Is Nothing Then _merge.AfterProcess()
    End Sub


    Friend Overrides Function GetNode() As XmlNode
        Dim myElement As XmlElement
        myElement = Document.CreateElement("Unique", "")
        AppendWhereXml(myElement.CreateNavigator)
        AppendActionXml(myElement.CreateNavigator)
        Return myElement
    End Function

#End Region

#Region " Properties & Members "

    Private _hash_index As Hashtable
    Private _merge As MergeRows
    Private _master_records As New List(Of DuplicateRecordsCollection)

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Unique
        End Get
    End Property


    Protected ReadOnly Property HashIndex() As Hashtable
        Get
            Return _hash_index
        End Get
    End Property


    ''' <summary>
    ''' Adds the duplicate to the master's collection, creating and storing a new collection the
    ''' first time that master is seen.
    ''' </summary>
    Public Sub AddDuplicateRow(ByVal master As Integer, ByVal dupe As Integer)
        Dim nonDupe As DuplicateRecordsCollection

        For Each nonDupe In _master_records
            If nonDupe.MasterRow = master Then
                nonDupe.AddRow(dupe)
                Exit Sub
            End If
        Next
        nonDupe = New DuplicateRecordsCollection(master)
        nonDupe.AddRow(dupe)
        _master_records.Add(nonDupe)
    End Sub


    Public ReadOnly Property MasterRecords() As IEnumerable(Of DuplicateRecordsCollection)
        Get
            Return _master_records
        End Get
    End Property


    ''' <summary>
    ''' Linear search by master row; returns Nothing when the row is not a master.
    ''' </summary>
    Default Public ReadOnly Property MasterRecord(ByVal row As Integer) As DuplicateRecordsCollection
        Get
            For Each nonDupe As DuplicateRecordsCollection In _master_records
                If nonDupe.MasterRow = row Then
                    Return nonDupe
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
    ''' Registers every column that UniqueColumns returns with the data source for loading, so
    ''' multi-column rules get all their compared columns.
    ''' </summary>
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()
        For Each col As DataColumn In UniqueColumns
            Column.DataSource.AddColumnToLoad(col)
        Next
    End Sub


#Region " Abstract Functions "

    'Parent initialisor
    Friend Overrides Sub Initiate()
        If Not Action Is Nothing Then Action.Initiate()
        If Not Action Is Nothing AndAlso Action.Type = EnumActionType.Merge Then
            _merge = CType(Action, MergeRows)
        Else
            _merge = Nothing
        End If
        If Not Where Is Nothing AndAlso Where.Count > 0 Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            CType(Where, ChecksCollection).Initiate()
        End If
    End Sub


    Public Overridable ReadOnly Property UniqueColumns() As IEnumerable(Of DataColumn)
        Get
            Dim result As List(Of DataColumn) = New List(Of DataColumn)
            result.Add(Column)
            Return result
        End Get
    End Property


    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Unique"
        End Get
    End Property

#End Region

#End Region

End Class
