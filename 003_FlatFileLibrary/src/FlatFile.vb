' Defines the common base for tables read from plain text files, either delimited or
' fixed-position, plus a small helper that reports error-log timing. A file definition comes from
' an XML File element (through Create and the protected constructor) or from a path. Load reads
' the file: it skips rows, handles the header, splits each record through the subclass and adds a
' table row. It also records, in _tableToSource, where each row starts in the source and how many
' physical lines it spans. SaveValid and ApplyCorrections later re-read the source with that map
' to rewrite records through a RecordSaver, so Load must run first. Interrupted polls the stop
' event passed to Load.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Data
Imports System.IO
Imports Eval3
Imports com.raldador.common

''' <summary>
''' Abstract table over a text file: subclasses supply header parsing, column checks, and the split
''' and join of one record, while this class drives loading, saving and corrections.
''' </summary>
<XmlRoot("File")> _
Public MustInherit Class FlatFile
    Inherits DataTable
    Implements IHasXmlNode, IDisposable

    ''' <summary>
    ''' File name without directory; it is appended to Path to form the full path expression.
    ''' </summary>
    Private _name As String
    ''' <summary>
    ''' Directory kept only when it differs from the schema path; Nothing means the schema path is
    ''' used.
    ''' </summary>
    Private _path As String
    ''' <summary>
    ''' Path expression for the copy of valid records; it is evaluated through GetFullPath, and an
    ''' empty result means nothing is written.
    ''' </summary>
    Private _save_to As String
    ''' <summary>
    ''' Stop signal given to Load; Interrupted polls it, so it is Nothing until Load has run.
    ''' </summary>
    Private _stopProcess As System.Threading.AutoResetEvent
    ''' <summary>
    ''' Saver created by SaveValid; Close, Flush and Dispose close it.
    ''' </summary>
    Private _valid_saver As RecordSaver
    ''' <summary>
    ''' 1-based table row counter used while loading; -1 before any Load.
    ''' </summary>
    Private _line_number As Integer = -1
    ''' <summary>
    ''' Key into Schema.RecordSavers, used by SaveValid only when SaveTo is empty.
    ''' </summary>
    Private _record_saver_name As String
    ''' <summary>
    ''' Maps each 1-based table row to its first source line and the number of physical lines the
    ''' record occupies.
    ''' </summary>
    Private _tableToSource As Dictionary(Of Integer, FlatFileLine)
    Private _MatchHeader As Boolean = True
    Private _AllowCarriageReturn As Boolean
    ''' <summary>
    ''' Raw header text, kept only when the header is not matched to the schema.
    ''' </summary>
    Private _header_line As String
    ''' <summary>
    ''' Row limit for Load; -1 or 0 means no limit.
    ''' </summary>
    Private _max_rows As Integer = -1

#Region " Public Properties "

    Public Property MatchHeader() As Boolean
        Get
            Return _MatchHeader
        End Get
        Set(ByVal value As Boolean)
            _MatchHeader = value
        End Set
    End Property

    Public Property AllowCarriageReturn() As Boolean
        Get
            Return _AllowCarriageReturn
        End Get
        Set(ByVal Value As Boolean)
            _AllowCarriageReturn = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Picks the subclass from the Type attribute: exactly "Fixed" gives a fixed-position file, and
    ''' any other value or a missing attribute gives a delimited file.
    ''' </summary>
    Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal files As FlatFileSchema) As FlatFile
        If definition Is Nothing Then
            Throw New ArgumentException("Definition is not provided for FlatFile Create function.", "definition")
        Else
            Dim navigator As XPathNavigator = definition.CreateNavigator()
            Dim strType As String = Nothing
            Dim fileType As EnumFileType
            If Not String.IsNullOrEmpty(navigator.GetAttribute("Type", "")) Then
                strType = navigator.GetAttribute("Type", "")
                If strType = "Fixed" Then
                    fileType = EnumFileType.Fixed
                Else
                    fileType = EnumFileType.Delimited
                End If
            Else
                fileType = EnumFileType.Delimited
            End If
            Select Case fileType
                Case EnumFileType.Delimited : Return New DelimitedFile(definition, files)
                Case EnumFileType.Fixed : Return New FixedPositionFile(definition, files)
                Case Else : Throw New NotSupportedException
            End Select
        End If
    End Function

    ''' <summary>
    ''' Every column's Initiate runs before any column's InitiateInRules, so the second pass sees
    ''' all columns already initiated.
    ''' </summary>
    Public Sub Initiate()
        For Each column As FileColumn In SourceColumns
            column.Initiate()
        Next
        For Each column As FileColumn In SourceColumns
            column.InitiateInRules()
        Next
    End Sub

    Protected Sub New(ByVal filePath As String, _
                      ByVal schema As FlatFileSchema)
        ' CStr(Nothing) makes the call bind to the String alias overload rather than the
        ' EnumFileType one; an empty alias then falls back to the file name.
        Me.New(filePath, schema, CStr(Nothing))
    End Sub

    ''' <summary>
    ''' Builds the definition from a File element. Boolean attributes count as true only when they
    ''' equal exactly "True", so "true" reads as false. When absent, MatchHeader defaults to true,
    ''' AllowCarriageReturn to false and SkipRows to 0.
    ''' </summary>
    Protected Sub New(ByVal definition As IXPathNavigable, _
                      ByVal schema As FlatFileSchema, _
                      ByVal type As EnumFileType)
        If definition Is Nothing Then
            Throw New ArgumentException("Definition is not provided for FlatFile Initializer.", "definition")
        End If
        If schema Is Nothing Then
            Throw New ArgumentException("Schema is not provided  FlatFile Initializer.", "schema")
        End If
        Me.Schema = schema

        Dim navigator As XPathNavigator = definition.CreateNavigator()
        ' Name is the one required attribute; without it the whole definition is rejected with an
        ' XmlException.
        If Not String.IsNullOrEmpty(navigator.GetAttribute("Name", "")) Then
            Me.Name = navigator.GetAttribute("Name", "")
            Me.Path = navigator.GetAttribute("Path", "")
            Me.AliasName = navigator.GetAttribute("Alias", "")
            Me.HasHeader = navigator.GetAttribute("HasHeader", "") = "True"
            If Not String.IsNullOrEmpty(navigator.GetAttribute("MatchHeader", "")) Then
                Me.MatchHeader = navigator.GetAttribute("MatchHeader", "") = "True"
            Else
                Me.MatchHeader = True
            End If
            If Not String.IsNullOrEmpty(navigator.GetAttribute("AllowCarriageReturn", "")) Then
                _AllowCarriageReturn = navigator.GetAttribute("AllowCarriageReturn", "") = "True"
            Else
                _AllowCarriageReturn = False
            End If
            If Not String.IsNullOrEmpty(navigator.GetAttribute("SkipRows", "")) Then
                ' A non-numeric SkipRows throws, so the zero that TryParse leaves on failure is
                ' never kept.
                If Not Integer.TryParse(navigator.GetAttribute("SkipRows", ""), Me.SkipRows) Then
                    Throw New XmlException("SkipRows attribute must be an integer.")
                End If
            Else
                Me.SkipRows = 0
            End If
            Me.IsLookup = navigator.GetAttribute("Lookup", "") = "True"
            Me.SaveValidTo = navigator.GetAttribute("SaveTo", "")
            Me._record_saver_name = navigator.GetAttribute("RecordSaver", "")

            ' Walks the direct children of File; only Columns, Expressions and Comment are
            ' accepted, and any other element throws.
            If navigator.MoveToFirstChild Then
                Do
                    Select Case navigator.Name
                        Case "Columns" ' Reading Columns

                            Dim columns As XPathNodeIterator = navigator.SelectChildren("Column", "")
                            Dim col As XPathNavigator
                            For Each col In columns
                                Dim column As TableColumn
                                Try
                                    ' The column class follows the type argument of this
                                    ' constructor, not the Type attribute read by Create.
                                    Select Case type
                                        Case EnumFileType.Delimited
                                            column = New FileColumn(col, Me)
                                        Case EnumFileType.Fixed
                                            column = New FixedPositionFileColumn(col, Me)
                                        Case Else
                                            column = Nothing
                                    End Select
                                Catch ex As ColumnExistsException
                                    ' Duplicate column names in the definition surface as an
                                    ' XmlException that wraps the original exception.
                                    Throw New XmlException("Column name duplication in Xml definition.", ex)
                                End Try
                                AddColumn(column)
                            Next

                        Case "Expressions" '  Reading Expressions

                            Dim columns As XPathNodeIterator = navigator.SelectChildren("Expression", "")
                            For Each col As XPathNavigator In columns
                                Dim column As New ExpressionColumn(col, Me)
                                AddExpression(column)
                            Next

                        Case "Comment" '  Reading Comment
                            Me.Comment = navigator.Value

                        Case Else
                            Throw New XmlException("Node '" & navigator.Name & "' is not acceptable in the File node.")
                    End Select
                Loop While navigator.MoveToNext
            End If

        Else
            Throw New XmlException("Name attribute is missing in File node of Flat File Schema")
        End If
    End Sub

    Protected Sub New(ByVal filePath As String, _
                      ByVal schema As FlatFileSchema, _
                      ByVal fileAlias As String)

        ' Splits the given path into name and directory; the Path setter then adds a trailing
        ' backslash.
        Me._name = System.IO.Path.GetFileName(filePath)
        If String.IsNullOrEmpty(fileAlias) Then
            fileAlias = Me._name
        End If
        Me.AliasName = fileAlias
        Me.Schema = schema
        Me.Path = System.IO.Path.GetDirectoryName(filePath)
    End Sub

#Region "Function Initiators - Load Definition, Header, Other"

    ''' <summary>
    ''' Reads the header from the reader and reports success; Load calls it right after skipping
    ''' rows, so it works on the current reader position.
    ''' </summary>
    Public MustOverride Function LoadHeader(ByVal streamReader As System.IO.StreamReader) As Boolean

    Public MustOverride Sub CheckColumns()

    Public MustOverride ReadOnly Property FileType() As EnumFileType

    ''' <summary>
    ''' SplitLine and JoinLine must round-trip a record, because ReplaceValue splits a line, changes
    ''' one field and joins it back.
    ''' </summary>
    Public MustOverride Function SplitLine(ByVal line As String) As String()

    Public MustOverride Function JoinLine(ByVal valuesArray As ICollection(Of String)) As String

    ''' <summary>
    ''' Unlike the XML overload, an unknown file type returns Nothing here instead of throwing.
    ''' </summary>
    Public Shared Function Create(ByVal filePath As String, _
                                  ByVal fileType As EnumFileType, _
                                  ByVal fileAlias As String, _
                                  ByVal files As FlatFileSchema) As FlatFile

        Select Case fileType
            Case EnumFileType.Delimited : Return New DelimitedFile(filePath, fileAlias, files)
            Case EnumFileType.Fixed : Return New FixedPositionFile(filePath, files, fileAlias)
            Case Else : Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Builds source columns from a sample file's header. If the file does not exist, the already
    ''' loaded Header is used. If there is no Header at all, the method returns without adding
    ''' columns.
    ''' </summary>
    Public Sub GetHeaderFromFile(ByVal path As String)
        HasHeader = True
        If File.Exists(path) Then
            Using reader As New StreamReader(path)
                If Not LoadHeader(reader) Then
                    Throw (New FormatTableException("Failed to load file header."))
                End If
            End Using
        End If
        If Header Is Nothing Then
            Exit Sub
        End If
        Dim j As Integer = 0
        ' Each header entry becomes a column whose IndexInSchema is its 0-based position, e.g.
        ' entries Id and Name get 0 and 1. A blank or repeated entry throws and reports the
        ' position j.
        For Each strColumn As String In Header
            If String.IsNullOrEmpty(strColumn.Trim()) Then
                Throw (New FormatTableException("Header of the column(" & j & ") in the sample file [" & AliasName & "] is empty."))
            End If
            If ColumnExists(strColumn) Then
                Throw (New FormatTableException("Column name [" & strColumn & "] is duplicated in the file [" & AliasName & "]."))
            End If
            Dim column As New FileColumn(Me, strColumn)
            column.IndexInSchema = j
            SourceColumns.Add(column)
            j += 1
        Next
    End Sub

#End Region

#Region "Output Definition Functions "

    ''' <summary>
    ''' Writes the definition back as a File element that the XML constructor can read again.
    ''' Optional attributes are written only when they differ from the defaults the constructor
    ''' applies.
    ''' </summary>
    Public Overridable Function GetNode() As XmlNode Implements IHasXmlNode.GetNode

        Dim fileNode As XmlNode = Document.CreateElement("File")

        Dim ColumnsNode As XmlNode = Document.CreateElement("Columns")
        ' In VB, comparing a string with Nothing treats Nothing as empty, so an empty comment is
        ' left out as well as a null one.
        If Not Comment Is Nothing AndAlso Comment <> Nothing Then
            Dim CommentNode As XmlNode = Document.CreateElement("Comment")
            fileNode.AppendChild(CommentNode)
            CommentNode.InnerText = Comment
        End If

        fileNode.AppendChild(ColumnsNode)

        CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "Alias", AliasName)
        If Not String.IsNullOrEmpty(_name) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "Name", _name)
        End If
        If Not String.IsNullOrEmpty(_save_to) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "SaveTo", _save_to)
        End If
        If _AllowCarriageReturn Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "AllowCarriageReturn", "True")
        End If
        CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "HasHeader", HasHeader.ToString())
        If Not MatchHeader Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "MatchHeader", MatchHeader.ToString())
        End If
        If SkipRows > 0 Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "SkipRows", SkipRows.ToString())
        End If
        If IsLookup Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "Lookup", "True")
        End If
        ' _path is Nothing when the directory matches the schema path, so an inherited directory
        ' is not written out.
        If _path IsNot Nothing Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(fileNode, "Path", _path)
        End If

        Dim column As DataColumn

        For Each column In SourceColumns
            ColumnsNode.AppendChild(column.GetNode())
        Next

        ' The Expressions element is created on the first expression only, so a file without
        ' expressions gets no empty element.
        Dim firstExpression As Boolean = True
        Dim expressionsNode As XmlNode = Nothing
        For Each expression As ExpressionColumn In Expressions
            If firstExpression Then
                expressionsNode = Document.CreateElement("Expressions")
                fileNode.AppendChild(expressionsNode)
                firstExpression = False
            End If
            expressionsNode.AppendChild(expression.GetNode())
        Next

        Return fileNode
    End Function

#End Region

#Region "Read Source "

    ''' <summary>
    ''' With a matched header the text is rebuilt by JoinLine from the parsed Header. Otherwise it
    ''' is the raw line captured by Load, and without a header it is Nothing.
    ''' </summary>
    Public ReadOnly Property HeaderLine As String
        Get
            If HasHeader Then
                If MatchHeader Then
                    Return JoinLine(Header)
                Else
                    Return _header_line
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Path already ends in a backslash, so plain concatenation with the name gives a valid path
    ''' expression.
    ''' </summary>
    Private Function GetFullPath() As String
        Return GetFullPath(Path & _name)
    End Function

    ''' <summary>
    ''' Expressions inside the path are replaced with this file as evaluation context, and the
    ''' result is made absolute by the schema.
    ''' </summary>
    Public Function GetFullPath(ByVal pathExpression As String) As String
        Dim function_evaluator As New EvaluateFlatFileExpression(Me)
        Return Schema.AbsolutePath(Eval3.ReplaceExpression.Evaluate(pathExpression, Schema, function_evaluator))
    End Function

    Public Overrides Function Load(ByVal wait As System.Threading.AutoResetEvent, ByVal rows As Integer) As Boolean
        ' The limit is stored in a field, so it stays in force for later calls to the one-argument
        ' Load.
        _max_rows = rows
        Return Load(wait)
    End Function

    ''' <summary>
    ''' Returns false when the file is missing, the header fails, or any record is rejected.
    ''' Rejected records are logged but reading continues, so every bad line is reported in one
    ''' pass. A FormatTableException instead clears the table and propagates.
    ''' </summary>
    Public Overrides Function Load(ByVal wait As System.Threading.AutoResetEvent) As Boolean
        _stopProcess = wait

        OnLoading(New System.EventArgs)
        Dim col As DataColumn
        Dim FullPath As String = GetFullPath()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Loading " & Me.AliasName, "Loading File")
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "File path - " & FullPath, "Loading File")
        If Not System.IO.File.Exists(FullPath) Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "File not found for the load - " & FullPath, "Error")
            GlobalErr.logger.LogError("File not found for the load - " & FullPath, "FlatFile.Load")
            Return False
        End If

        Dim LoadSucceded As Boolean = True
        Dim rowNum As Integer

        Dim reader As StreamReader = Nothing
        Try

            reader = New StreamReader(FullPath)
            Dim intTotalRowsInSource As Integer
            Dim intRowInSource As Integer
            Dim n As Integer
            Dim strLine() As String

            ' Skiping rows
            If SkipRows > 0 Then
                ' Skipped rows come before the header, so the header is the first line after them.
                For n = 1 To SkipRows
                    reader.ReadLine()
                Next
            End If

            If HasHeader Then
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Matching header in file " & Me.AliasName & " to fields in the schema.", "Info")

                'Header line is reading in LoadHeader function
                If MatchHeader Then
                    If Not LoadHeader(reader) Then
                        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to load header for " & AliasName, "Error")

                        reader.Close()
                        Return False
                    End If
                Else ' Do not match header to schema. No need to read the header because there is stream reader for each record separately
                    ' The header is not parsed; an empty header list is set and the raw line is
                    ' kept for HeaderLine.
                    SetHeader(New List(Of String))
                    Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Not matching header to fields in the schema.", "Info")
                    _header_line = reader.ReadLine()
                End If
            Else
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "File " & Me.AliasName & " does not have header.", "Info")
            End If

            ' Delimited files resolve their column indexes here, after the header is known and
            ' before CheckColumns validates the columns.
            If FileType = EnumFileType.Delimited Then
                CType(Me, DelimitedFile).SetIndexes()
            End If
            CheckColumns()
            Reset()
            ColumnsToLoadSort()
            ' Table rows are numbered from 1, and the first record's source line comes from the
            ' base RowInSource(1).
            _line_number = 1
            intRowInSource = MyBase.RowInSource(1)
            intTotalRowsInSource = 1
            _tableToSource = New Dictionary(Of Integer, FlatFileLine)
            'in case we will have aditional rows;
            While Not reader.EndOfStream
                intTotalRowsInSource = 0
                strLine = ReadRecord(reader, intTotalRowsInSource)
                _tableToSource.Add(_line_number, New FlatFileLine(intRowInSource, intTotalRowsInSource))
                Try
                    If Not AddLine(strLine) Then
                        LoadSucceded = False
                    End If
                Catch ex As FormatTableException
                    ' The partly loaded table is cleared before the exception, now carrying the
                    ' failing row number, is rethrown.
                    Reset()
                    ex.Row = _line_number
                    Throw ex
                End Try
                ' A record spanning several lines is still added, but when carriage returns are
                ' not allowed the load is reported as failed.
                If Not AllowCarriageReturn AndAlso intTotalRowsInSource > 1 Then
                    GlobalErr.logger.LogError("Value contains carriage return at line: " & Line(_line_number).ToString & ".", "FlatFile.Load")
                    LoadSucceded = False
                End If
                _line_number += 1
                intRowInSource += intTotalRowsInSource

                ' With a limit of 100, the counter becomes 101 after the 100th record and reading
                ' stops.
                If _max_rows > 0 AndAlso _line_number > _max_rows Then
                    Exit While
                End If

                ' May throw InterruptedException; the Finally block still closes the reader.
                Interrupted()
            End While
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try

        ' Column indexes are renumbered only after a fully successful load.
        If Not LoadSucceded Then
            Return LoadSucceded
        End If

        ' Loaded columns get positions 0 to k-1 and expressions follow. E.g. three columns and two
        ' expressions give the expressions 3 and 4.
        rowNum = 0
        For Each col In ColumnsToLoad
            col.Index = rowNum
            rowNum += 1
        Next

        For Each col In Expressions
            col.Index = rowNum
            rowNum += 1
        Next

        OnLoaded(New EventArgs)
        Return True
    End Function

    Default Public ReadOnly Property Line(ByVal rowInTable As Integer) As FlatFileLine
        Get
            ' Keys are 1-based table rows created by Load; a row that was not loaded throws
            ' KeyNotFoundException.
            Return _tableToSource(rowInTable)
        End Get
    End Property

    Public Overrides Function RowInSource(ByVal rowInTable As Integer) As Integer
        ' Adds the stored start line minus the row number to the base value. This adjustment is
        ' zero while every record fills one line and grows by each extra physical line of earlier
        ' multi-line records.
        Return MyBase.RowInSource(rowInTable) + _tableToSource(rowInTable).LineNumber - rowInTable
    End Function

    ''' <summary>
    ''' The base version reads exactly one physical line; subclasses can override it to read records
    ''' that span lines and set n to the count.
    ''' </summary>
    Public Overridable Function ReadRecord(ByVal stream As System.IO.StreamReader, ByRef n As Integer) As String()
        n = 1
        Return SplitLine(stream.ReadLine)
    End Function

#End Region

#Region "Load And Physical Display of Actions"

    ''' <summary>
    ''' Applies a row's actions in order to the raw line. Replace sets one column, while Merge
    ''' applies every replacement the unique checker recorded for that row. Each change re-splits
    ''' and re-joins the line.
    ''' </summary>
    Friend Overrides Function ReplaceLine(ByVal line As String, ByVal row As Integer) As String
        Dim newLine As String = line
        For Each action As RowAction In Actions(row)
            If action.Type = EnumActionType.Replace Then
                newLine = ReplaceValue(newLine, action.Column, CType(action, ReplaceRow).Replacement)
            ElseIf action.Type = EnumActionType.Merge Then
                Dim merge As MergeRows = CType(action, MergeRows)
                Dim duplicates As DuplicateRecordsCollection = CType(merge.Check, UniqueChecker)(row)
                For Each replacementItem As Replacement In duplicates.Replacements
                    newLine = ReplaceValue(newLine, replacementItem.Column, replacementItem.Value)
                Next
            End If
        Next
        Return newLine
    End Function

#End Region

#Region "Save Process"

    ''' <summary>
    ''' An empty save target counts as success. An existing target is overwritten, and only
    ''' IOException is caught and turned into false.
    ''' </summary>
    Public Function CopyOriginalFile() As Boolean
        Dim FullSaveToPath As String = GetFullPath(_save_to)
        If String.IsNullOrEmpty(FullSaveToPath) Then
            Return True
        End If
        Try
            File.Copy(Me.Path & Me._name, FullSaveToPath, True)
        Catch ex As IOException
            GlobalErr.logger.LogError("Failed to copy file: """ & Me.Path & Me._name & """ to: """ & FullSaveToPath & """", "CopyOriginalFile")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Lookup files are never written. Without actions the source is copied whole. With actions,
    ''' the saver is chosen in this order: the SaveTo file, then the named saver from the schema,
    ''' then a dummy saver that takes the records.
    ''' </summary>
    Public Overrides Function SaveValid() As Boolean
        If IsLookup Then
            Return True
        End If
        Dim FullSaveToPath As String = GetFullPath(_save_to)
        Dim recordNumber As Integer = 0
        If Not HasActions Then
            Return CopyOriginalFile()
        Else
            If String.IsNullOrEmpty(FullSaveToPath) Then
                If String.IsNullOrEmpty(_record_saver_name) Then
                    _valid_saver = New DummyRecordSaver
                Else
                    _valid_saver = Schema.RecordSavers(_record_saver_name)
                End If
            Else
                Try
                    _valid_saver = New FileRecordSaver(FullSaveToPath)
                Catch ex As IOException
                    GlobalErr.logger.LogError("Failed to save valide records.", ex)
                    Return False
                End Try
            End If
        End If
        _valid_saver.Initiate(Me)
        Dim reader As StreamReader = Nothing

        Try

            ' Re-reads the source, relying on the record sizes Load stored in _tableToSource.
            reader = New StreamReader(GetFullPath())
            SaveHeader(reader, _valid_saver)

            ' Stops at the end of the file or once recordNumber reaches Actions.Count, whichever
            ' comes first.
            While Not reader.EndOfStream AndAlso Actions.Count > recordNumber
                Dim line As String = ReadLine(reader, recordNumber)
                SaveLine(line, recordNumber)
                recordNumber += 1
                Interrupted()
            End While
            Return True
        Finally
            If _valid_saver IsNot Nothing Then
                _valid_saver.Close()
            End If
            If reader IsNot Nothing Then
                reader.Close()
            End If
            ' Actions are cleared in the Finally block, so they are gone even when saving throws.
            If HasActions Then
                ClearActions()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reproduces the top of the file verbatim: skipped rows and the header line joined by
    ''' newlines. E.g. two skipped rows and a header give three lines, and no skip and no header
    ''' give an empty string.
    ''' </summary>
    Private Function ReadHeader(ByVal Reader As StreamReader) As String
        Dim line As String = ""
        If SkipRows > 0 Then
            For i As Integer = 1 To SkipRows
                If i > 1 Then line &= vbNewLine
                line += Reader.ReadLine()
            Next
        End If
        If HasHeader AndAlso Not Reader.EndOfStream Then
            If SkipRows > 0 Then line &= vbNewLine
            line += Reader.ReadLine()
        End If
        Return line
    End Function

    ''' <summary>
    ''' The raw header text is always written. The parsed Header is passed on only when the file has
    ''' a header and data still follows it.
    ''' </summary>
    Private Sub SaveHeader(ByVal reader As System.IO.StreamReader, _
                            ByVal saver As RecordSaver)
        Dim headerText As String = ReadHeader(reader)
        saver.WriteHeader(headerText)
        If HasHeader AndAlso Not reader.EndOfStream Then
            saver.SetHeader(Me.Header)
        End If
    End Sub

    ''' <summary>
    ''' rowNumber is 0-based while _tableToSource keys are 1-based, hence the +1. The record's
    ''' physical lines are rejoined with newlines, so a 2-line record comes back as two lines.
    ''' </summary>
    Private Function ReadLine(ByVal reader As StreamReader, _
                            ByVal rowNumber As Integer) As String
        Dim line As String = ""
        Dim n As Boolean = True ' Is first line to read
        For i As Integer = 1 To _tableToSource.Item(rowNumber + 1).RecordSize
            If n Then
                n = False
            Else
                line &= vbNewLine
            End If
            line &= reader.ReadLine
        Next
        Return line
    End Function

    ''' <summary>
    ''' Rows without actions are written unchanged. Otherwise actions are sorted, and a Nothing
    ''' entry writes the line as-is and stops. The first action alone writes to the valid output,
    ''' while each distinct action writes to its extra output, with repeats of the same action in a
    ''' row skipped.
    ''' </summary>
    Private Function SaveLine(ByVal line As String, _
                              ByVal row As Integer) As Boolean
        If HasActions(row) Then
            SortActions(row)
            Dim currentAction As RowAction
            Dim previous As RowAction = Nothing
            Dim recordSaved As Boolean
            For Each currentAction In Actions(row)
                If currentAction Is Nothing Then
                    _valid_saver.SaveLine(line)
                    Return True
                Else
                    If previous IsNot currentAction Then
                        If Not recordSaved Then
                            currentAction.WriteToValid(_valid_saver, line, row)
                            recordSaved = True
                        End If
                        currentAction.WriteToExtra(line, row)
                    End If
                    previous = currentAction
                End If
            Next
            Return True
        Else
            _valid_saver.SaveLine(line)
            Return True
        End If
    End Function

    Protected Sub Interrupted()
        ' A zero timeout polls without blocking. Because the event auto-resets, one signal
        ' interrupts one check, and _stopProcess must have been set by Load.
        If _stopProcess.WaitOne(0, False) Then
            Throw New InterruptedException("Process was interupted during validation of file: " + Me.Name + ".")
        End If
    End Sub

    <XmlAttribute("SaveTo")> _
    Public Property SaveValidTo() As String
        Get
            Return _save_to
        End Get
        Set(ByVal value As String)
            _save_to = value
        End Set
    End Property

#End Region

#Region "Private Manipulators - Add Line "

    ''' <summary>
    ''' Builds one table row from the split fields, taking each loaded column's field at its
    ''' IndexInData.
    ''' </summary>
    Private Function AddLine(ByVal line() As String) As Boolean
        Dim tableRecord As String
        Dim tuple As New List(Of String)
        Dim record() As String = line
        Dim column As DataColumn
        ' For delimited files with a matched header, the field count must equal the header count.
        ' E.g. a 3-column header and a line with 2 fields is logged, and the row is skipped and
        ' reported as false.
        If FileType = EnumFileType.Delimited AndAlso HasHeader AndAlso MatchHeader AndAlso Header.Count <> UBound(record) + 1 Then
            GlobalErr.logger.LogError("Error while parsing record at line number: " & RowInSource(_line_number) & " in file " & AliasName & ".", New FormatTableException("Number of fields in line does not match the header.", Me, RowInSource(_line_number)))
            Return False
        End If
        For Each column In ColumnsToLoad

            Try
                ' A missing field is not skipped; the FormatTableException aborts the whole Load.
                tableRecord = record(column.IndexInData)
            Catch ex As IndexOutOfRangeException
                Throw New FormatTableException("Column index is out of range: " & column.FullName & ".", Me, RowInSource(Rows + 1), ex)
            End Try

            tuple.Add(tableRecord)

        Next
        AddRow(tuple)

        Return True
    End Function

#End Region


    Public ReadOnly Property Exists() As Boolean
        Get
            ' Uses the raw Path and Name without evaluating expressions, unlike GetFullPath.
            Return System.IO.File.Exists(Path & Name)
        End Get
    End Property

    ''' <summary>
    ''' Flushes the base table, then every link, then closes the valid-record saver.
    ''' </summary>
    Public Overrides Sub Flush()
        MyBase.Flush()
        For Each link As DataLink In Links
            link.Flush()
        Next
        Close()
    End Sub

    Public Sub Close()
        If _valid_saver IsNot Nothing Then
            _valid_saver.Close()
        End If
    End Sub

#Region "XML Property Functions: Path, Name, SourceFileTypes"

    ''' <summary>Indicates if path is different from Schema path.</summary>
    Public ReadOnly Property HasPath() As Boolean
        Get
            ' An empty value, a value equal to the schema path, or any value when there is no
            ' schema all count as no own path. So without a schema, Path returns Nothing even when
            ' one was set.
            If String.IsNullOrEmpty(_path) Then
                Return False
            End If
            If Schema IsNot Nothing Then
                If _path = Schema.Path Then
                    Return False
                End If
                Return True
            End If
            Return False

        End Get
    End Property

    ''' <summary>Returns or Sets the name of the file.</summary>
    <XmlAttribute("Name")> _
    Public Property Name() As String
        Get
            Dim tstr As String = _name

            Return tstr
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>Returns the file directory. Schema directory search is performed.</summary>
    Public Property Path() As String
        Get
            ' Returning file path or scheme path
            If Not HasPath Then
                ' Without an own directory, the schema's directory is used.
                If Schema IsNot Nothing Then
                    Return Schema.Path
                Else
                    Return Nothing
                End If
            End If

            ' Adds the missing trailing backslash to the stored field itself, not only to the
            ' returned value.
            If Right(_path, 1) <> "\" Then
                _path &= "\"
            End If
            Return _path
        End Get
        Set(ByVal value As String)
            ' An empty value clears the own directory so the schema path is used.
            If String.IsNullOrEmpty(value) Then
                _path = Nothing
                Exit Property
            Else
                If Right(value, 1) <> "\" Then
                    value &= "\"
                End If
                ' Only when a directory is already set does a value equal to the schema path clear
                ' it. The first assignment is stored as given even if it matches the schema path.
                If _path <> "" AndAlso _path <> "\" AndAlso _path IsNot Nothing Then
                    If Schema IsNot Nothing Then
                        If value = Schema.Path Then
                            _path = Nothing
                        Else
                            _path = value
                        End If
                    Else
                        _path = value
                    End If
                Else
                    _path = value
                End If
            End If
        End Set
    End Property

#End Region

    Public Overrides Function GetHashCode() As Integer
        ' Two files with the same alias hash the same; AliasName must not be Nothing.
        Return AliasName.GetHashCode
    End Function

    ''' <summary>
    ''' Rewrites the source file in place. First every record and the header text are read into
    ''' memory. Then each record is written either through the corrections aimed at it or unchanged,
    ''' and each applied correction is removed from the error list.
    ''' </summary>
    Public Overrides Sub ApplyCorrections()
        If Not Corrections Is Nothing Then
            If Corrections.Count = 0 Then
                Exit Sub
            End If
            Dim errorList As New List(Of String)
            Dim fileReader As StreamReader = Nothing
            Dim headerText As String
            Try
                fileReader = New StreamReader(GetFullPath)
                headerText = ReadHeader(fileReader)
                Dim i As Integer = 0
                While Not fileReader.EndOfStream
                    ' ReadLine indexes _tableToSource, so the mapping from Load must cover every
                    ' record up to the end of the file.
                    errorList.Add(ReadLine(fileReader, i))
                    i += 1
                End While
            Finally
                If fileReader IsNot Nothing Then
                    fileReader.Close()
                End If
            End Try
            Dim rowNumber As Integer
            Dim saver As RecordSaver = Nothing
            Dim line As String
            Dim hasCorrectionForLine As Boolean
            Try
                saver = New FileRecordSaver(GetFullPath, True)
                saver.WriteHeader(headerText)
                For rowNumber = 0 To errorList.Count - 1
                    hasCorrectionForLine = False
                    line = errorList.Item(rowNumber)
                    For Each currentCorrection As Correction In Corrections
                        ' Correction rows are 1-based while rowNumber is 0-based.
                        If currentCorrection.Row = rowNumber + 1 Then
                            currentCorrection.SaveLine(saver, line, Me)
                            RemoveError(currentCorrection)
                            hasCorrectionForLine = True
                        End If
                    Next
                    If Not hasCorrectionForLine Then
                        saver.SaveLine(line)
                    End If
                Next
            Finally
                If saver IsNot Nothing Then
                    saver.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The column must be a FileColumn. E.g. for a comma-splitting subclass, line "a,b,c" with
    ''' IndexInData 1 and value "x" becomes "a,x,c".
    ''' </summary>
    Friend Function ReplaceValue(ByVal line As String, ByVal column As DataColumn, ByVal newValue As String) As String
        Dim tuple() As String = SplitLine(line)
        tuple(CType(column, FileColumn).IndexInData) = newValue
        Return JoinLine(tuple)
    End Function

    Public Overrides Function ToString() As String
        Return AliasName
    End Function

    Private disposedValue As Boolean
    ''' <summary>
    ''' Closes the saver on the first call only; later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If Not _valid_saver Is Nothing Then
                _valid_saver.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Exposes the logger's start time, end time and run length as shared functions. Without a logger,
''' each time function returns the current time separately and the duration is zero.
''' </summary>
Public Class EvaluateErrorLogsExpression

    Public Shared Function Start() As DateTime
        If GlobalErr.logger Is Nothing Then
            Return Now
        Else
            Return GlobalErr.logger.StartTime
        End If
    End Function

    Public Shared Function Finish() As DateTime
        If GlobalErr.logger Is Nothing Then
            Return Now
        Else
            Return GlobalErr.logger.EndTime
        End If
    End Function

    Public Shared Function Duration() As TimeSpan
        If GlobalErr.logger Is Nothing Then
            Return System.TimeSpan.Zero
        Else
            Return GlobalErr.logger.EndTime - GlobalErr.logger.StartTime
        End If
    End Function

End Class
