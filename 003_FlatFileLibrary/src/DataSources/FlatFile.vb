' Abstract base for a flat-file data source. Subclasses supply the format-specific parsing:
' header, records, splitting, joining and replacing values. This class reads its settings from
' XML, resolves the file location, writes out valid records and applies corrections. Initiate
' installs a FlatFileLoader, which reads the file and fills TableToSource. That map links each
' 1-based table row to the first physical line and line count of its record. SaveValid and
' delimited corrections reread the same file and use the map to regroup multi-line records, so a
' completed load must come first. Path plus Name, run through expression evaluation and the
' schema, give the location used for loading, saving and corrections.
Option Strict On
Option Explicit On 
Option Infer Off

Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Namespace DataSources

''' <summary>
''' Base class for all flat files.
''' </summary>
''' <remarks></remarks>
<XmlRoot("File")> _
Public MustInherit Class FlatFile
Inherits DataSource
Implements IDisposable

#Region "Properties"

    ''' <summary>
    ''' Holds the bare file name. The path constructor keeps only the GetFileName part, and the
    ''' directory goes to _path.
    ''' </summary>
    Private _name As String ' read from XML.
    Private Const attrAllowCarriageReturn As String = "AllowCarriageReturn"
    Private Const attrMatchHeader As String = "MatchHeader"
    ''' <summary>
    ''' Either a directory ending in a backslash, or Nothing when it equals the schema path, so that
    ''' Path falls back to the schema.
    ''' </summary>
    Private _path As String
    ''' <summary>
    ''' The ASCII default stays in place only when the XML gives an Encoding attribute that does not
    ''' parse as a code page. A missing attribute gives UTF8 instead.
    ''' </summary>
    Private _encoding As System.Text.Encoding = New ASCIIEncoding

    ' Given line number and it return FlatFileLine object. 
    Private _TableToSource As Dictionary(Of Int32, FlatFileLine)
    ''' <summary>
    ''' Keys are table row numbers starting at 1, as assigned by the loader, which builds a new
    ''' dictionary on each load. Each value holds the first physical line of the record and how many
    ''' lines it spans.
    ''' </summary>
    Friend Property TableToSource() As Dictionary(Of Int32, FlatFileLine)
        Get
            Return Me._TableToSource
        End Get
        Set(ByVal value As Dictionary(Of Int32, FlatFileLine))
            Me._TableToSource = value
        End Set
    End Property

#Region "FileStructureProperty"
    Private _AllowCarriageReturn As Boolean
#End Region

#End Region ' Properties

#Region "Abstract methods for File Type"
    ''' <summary>
    ''' Returning False makes both GetHeaderFromFile and the loader throw a FormatTableException.
    ''' </summary>
    Public MustOverride Function LoadHeader(ByVal streamReader As IO.StreamReader) As Boolean
    Public MustOverride Sub CheckColumns()
    ''' <summary>
    ''' Read record form flat file represented with Reader parameter.
    ''' </summary>
    ''' <param name="stream">Stream with text file.</param>
    ''' <param name="recordSize">Returns number of lines acquired to load record.</param>
    ''' <returns>Array of values in record. Or Nothing, if there is not more records.</returns>
    Public MustOverride Function ReadRecord(ByVal stream As StreamReader, ByRef recordSize As Int32) As String()
    Public MustOverride ReadOnly Property FileType() As EnumFileType
    Public MustOverride Function SplitLine(ByVal line As String) As String()
    ''' <summary>
    ''' Join values in ICollection(Of String) into one string. 
    ''' </summary>
    ''' <param name="valuesArray">ICollection(Of String) with file values.</param>
    ''' <returns>Line read from flat file.</returns>
    Public MustOverride Function JoinLine(ByVal valuesArray As ICollection(Of String)) As String
    ''' <summary>
    ''' The line argument is the 1-based position of a record after the skipped rows and header;
    ''' ApplyCorrections passes i + 1.
    ''' </summary>
    Protected MustOverride Function LineMatchesRow(ByVal line As Integer, ByVal row As Integer) As Boolean
    ''' <summary>
    ''' ReplaceLine calls this once per replacement, feeding each result into the next call.
    ''' </summary>
    Friend MustOverride Function ReplaceValue(ByVal line As String, ByVal column As DataColumn, ByVal newValue As String) As String

#End Region ' Abstract methods for different File types.

#Region "Constructors"

    ''' <summary>
    ''' Passes a Nothing alias, so the three-argument constructor uses the file name as the alias.
    ''' </summary>
    Protected Sub New(ByVal filePath As String, ByVal schema As FlatFileSchema)
        Me.New(filePath, schema, Nothing)
    End Sub

    Protected Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
        ' The base constructor runs first on the same definition, and the attributes below are
        ' then read from the same node.
        MyBase.New(definition, schema)
        'Check for XPathNavigator because it is used to get attributes of a file from XML.
        Dim nav As XPathNavigator
        nav = definition.CreateNavigator()

        ' Name is the only required attribute; without it an XmlException is thrown and nothing
        ' else is read.
        If String.IsNullOrEmpty(nav.GetAttribute("Name", "")) = False Then
            Name = nav.GetAttribute("Name", "")
            Path = nav.GetAttribute("Path", "")
            ' Only the exact text "True" turns the flag on, so "true" or "1" read as False.
            If nav.GetAttribute("HasHeader", "") = "True" Then
                HasHeader = True
            Else
                HasHeader = False
            End If
            ' An absent MatchHeader attribute means True, while an absent AllowCarriageReturn
            ' means False.
            If String.IsNullOrEmpty(nav.GetAttribute(attrMatchHeader, "")) = False Then
                If nav.GetAttribute(attrMatchHeader, "") = "True" Then
                    MatchHeader = True
                Else
                    MatchHeader = False
                End If
            Else
                MatchHeader = True
            End If

            If String.IsNullOrEmpty(nav.GetAttribute(attrAllowCarriageReturn, "")) = False Then
                If nav.GetAttribute(attrAllowCarriageReturn, "") = "True" Then
                    _AllowCarriageReturn = True
                Else
                    _AllowCarriageReturn = False
                End If
            Else
                _AllowCarriageReturn = False
            End If

            If String.IsNullOrEmpty(nav.GetAttribute("SkipRows", "")) = False Then
                Dim stringValue As String = nav.GetAttribute("SkipRows", "")
                ' TryParse writes straight into SkipRows, and non-numeric text aborts
                ' construction. For example, SkipRows="2" skips two lines before the header.
                If Int32.TryParse(stringValue, SkipRows) = False Then
                    Throw New XmlException("SkipRows attribute must be an integer.")
                End If
            Else
                SkipRows = 0
            End If

            Dim codePage As Int32
            If String.IsNullOrEmpty(nav.GetAttribute("Encoding", "")) = False Then
                Dim encodingValue As String = nav.GetAttribute("Encoding", "")
                ' A value such as "1252" is used as a Windows code page. Text that is not a number
                ' leaves the ASCII default in place.
                If Int32.TryParse(encodingValue, codePage) Then
                    _encoding = System.Text.Encoding.GetEncoding(codePage)
                End If
            Else
                _encoding = System.Text.Encoding.UTF8
            End If
        Else
            ' Name is not defined.
            Throw New XmlException("Name attribute is missing in File node of Flat File Schema")
        End If
    End Sub

    Protected Sub New(ByVal filePath As String, ByVal schema As FlatFileSchema, ByVal fileAlias As String)
        MyBase.New()
        Dim name As String
        ' For "C:\in\data.csv" the name becomes "data.csv", and the Path setter below receives
        ' "C:\in".
        name = System.IO.Path.GetFileName(filePath)

        _name = name
        If String.IsNullOrEmpty(fileAlias) Then
            fileAlias = name
        End If
        AliasName = fileAlias
        Me.Schema = schema
        Me.Path = System.IO.Path.GetDirectoryName(filePath)
    End Sub
#End Region ' Constructors

#Region "Structure related methods"

    Public Overrides Sub Initiate()
        MyBase.Initiate()
        ' Loading.
        MyBase.DataLoader = New FlatFileLoader(Me)
    End Sub

    ''' <summary>
    ''' Builds SourceColumns from a sample file's header. If the file does not exist, it falls back
    ''' to whatever Header already holds.
    ''' </summary>
    Public Sub GetHeaderFromFile(ByVal path As String)
        Me.HasHeader = True
        Dim c As FileColumn
        Dim i As Int32
        If File.Exists(path) Then
            Dim sr As New StreamReader(path)
            Try
                If Me.LoadHeader(sr) = False Then
                    Throw New FormatTableException("Failed to load file header.")
                End If
            Finally
                ' The reader is closed even when LoadHeader fails or throws.
                sr.Close()
            End Try
        End If

        If Header Is Nothing Then
            Exit Sub
        End If

        i = 0
        For Each value As String In Header
            ' Column positions are counted from 0. A header "A, ,C" stops at the second value with
            ' "column(1)" in the message.
            If String.IsNullOrEmpty(value.Trim()) Then
                Throw New FormatTableException("Header of the column(" & i & ") in the sample file [" & AliasName & "] is empty.")
            End If
            If ColumnExists(value) Then
                Throw New FormatTableException("Column name [" & value & "] is duplicated in the file [" & AliasName & "].")
            End If
            c = New FileColumn(Me, value)
            c.IndexInSchema = i
            MyBase.SourceColumns.Add(c)
            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Writes only the attributes that differ from the defaults the XML constructor assumes:
    ''' AllowCarriageReturn only when True, MatchHeader only when False, SkipRows only above 0.
    ''' Omitted attributes therefore read back as the same values.
    ''' </summary>
    Public Overrides Function GetNode() As System.Xml.XmlNode
        Dim node As XmlNode = MyBase.GetNode()
        If String.IsNullOrEmpty(_name) = False Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Name", _name)
        End If
        If Me.AllowCarriageReturn Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, attrAllowCarriageReturn, "True")
        End If
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "HasHeader", HasHeader.ToString())
        If Me.MatchHeader = False Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, attrMatchHeader, MatchHeader.ToString())
        End If
        If SkipRows > 0 Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "SkipRows", SkipRows.ToString())
        End If
        If IsLookup Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Lookup", "True")
        End If
        ' _path is Nothing when it matches the schema path, so no Path attribute is written and a
        ' reload uses the schema location.
        If _path IsNot Nothing Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Path", _path)
        End If
        Return node
    End Function

    Public ReadOnly Property HeaderLine() As String
        Get
            If Me.HasHeader Then
                If Me.MatchHeader Then
                    ' With header matching, the text is rebuilt from the parsed names. Otherwise
                    ' it is the raw line the loader kept, which needs a prior Load.
                    Return JoinLine(Header)
                Else
                    Return (CType(DataLoader, FlatFileLoader).HeaderLine)
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function GetFullPath() As String
        ' Path ends with a backslash when the file has its own directory, so plain concatenation
        ' yields a full file reference before expressions are replaced.
        Return GetFullPath(Path & _name)
    End Function
    Public Function GetFullPath(ByVal pathExpression As String) As String
        Dim eval As New EvaluateFlatFileExpression(Me)
        Return Schema.AbsolutePath(ReplaceExpression.Evaluate(pathExpression, Schema, eval))
    End Function

#End Region ' Columns scheme related methods

#Region "ETL related methods"
    ' Following functions make easier work with File objects durring Extract and Load.

    ' Return FlatFileLine objects based on row number in Table.
    Default Public ReadOnly Property Line(ByVal rowInTable As Integer) As FlatFileLine
        Get
            ' Rows start at 1. A row the loader did not map makes the Dictionary indexer throw
            ' KeyNotFoundException.
            Return Me._TableToSource(rowInTable)
        End Get
    End Property
    Public Overrides Function RowInSource(ByVal rowInTable As Int32) As Integer
        ' Before any load, or for rows outside the map, the base class numbering is used.
        If _TableToSource Is Nothing OrElse Me._TableToSource.ContainsKey(rowInTable) = False Then
            Return MyBase.RowInSource(rowInTable)
        Else
            Return Me._TableToSource(rowInTable).LineNumber
        End If
    End Function

#Region "Extract"

    ''' <summary>
    ''' Actions run in list order, so a later replacement on the same column works on the result of
    ''' an earlier one. A duplicate that a Merge takes into its master gives Nothing.
    ''' </summary>
    Friend Overrides Function ReplaceLine(ByVal line As String, ByVal row As Int32) As String
        Dim result As String = line
        For Each action As IRowAction In Me.Actions(row)
            If action.Type = EnumActionType.Replace Then
                result = Me.ReplaceValue(result, action.Column, CType(action, ReplaceRow).Replacement)
            ElseIf action.Type = EnumActionType.Merge Then
                Dim merge As MergeRows = CType(action, MergeRows)
                ' Looks up this row in the merge's UniqueChecker.
                Dim duplicatesCollection As DuplicateRecordsCollection = CType(merge.Check, UniqueChecker)(row)
                ' A row that is no master is merged into its master and gives no line.
                If duplicatesCollection Is Nothing Then Return Nothing
                For Each r As Replacement In duplicatesCollection.Replacements
                    result = Me.ReplaceValue(result, r.Column, r.Value)
                Next
            End If
        Next
        Return result
    End Function

#End Region ' Extract

    Public Sub CopyOriginalFile()
        Trace.WriteLineIf(DefaultSwitch.TraceInfo, "Copying original file for " & AliasName, "Info")
        ' The saver's path may itself contain expressions, so it is resolved the same way as this
        ' file's own path.
        Dim validPath As String = GetFullPath(CType(ValidSaver, FileRecordSaver).Path)
        If String.IsNullOrEmpty(validPath) Then
            Exit Sub
        End If

        Try
            ' Overwrites an existing copy. An IOException is traced with both paths and then
            ' rethrown to the caller.
            File.Copy(GetFullPath(), validPath, True)
        Catch ex As IOException
            Trace.WriteLineIf(DefaultSwitch.TraceError, _
            "Failed to copy file: """ & GetFullPath() & """ to: """ & validPath & """", "Error")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Lookup files are never saved. Without actions, a Dummy saver writes nothing, and a text-file
    ''' saver receives a copy of the original file.
    ''' </summary>
    Public Overrides Sub SaveValid()
        If Me.IsLookup Then
            ' If File is used as a lookup and there is no need to save it.
            Exit Sub
        End If

        If Me.ValidSaver Is Nothing Then
            Throw New NotImplementedException("Valid saver must not be Nothing.")
        End If

        If Not Me.HasActions Then
            Select Case (Me.ValidSaver.RecordSaverType)
                Case RecordSaverType.TextFile
                    CopyOriginalFile()
                    Exit Sub
                ' A database saver without actions does not exit here; it goes through the
                ' line-by-line loop below like any file with actions.
                Case RecordSaverType.Database
                Case RecordSaverType.Dummy
                    Exit Sub
                Case Else
                    Throw New NotImplementedException("")
            End Select
        End If
        Dim recordNumber As Int32 = 0
        Dim line As String

        ValidSaver.Initiate(Me)
        Dim valid As StreamReader = Nothing

        Try
            valid = New StreamReader(Me.GetFullPath())
            SaveHeader(valid, ValidSaver)
            ' recordNumber is 0-based. The loop ends at end of file or once recordNumber reaches
            ' Actions.Count.
            While Not valid.EndOfStream AndAlso ((Actions Is Nothing) OrElse (Actions.Count > recordNumber))
                ' ReadLine uses the loader's map, so a record that spanned several physical lines
                ' is read and saved as one unit.
                line = ReadLine(valid, recordNumber)
                SaveLine(line, recordNumber)
                recordNumber += 1
                Interrupted()
            End While
            Trace.WriteLineIf(DefaultSwitch.TraceInfo, "Valid records were saved for file [" & AliasName & "].", "Info")
        Finally
            ' The saver and the reader are closed, and actions are cleared, even when saving fails
            ' part-way.
            If ValidSaver IsNot Nothing Then
                ValidSaver.Close()
            End If
            If valid IsNot Nothing Then
                valid.Close()
            End If

            If Me.HasActions Then
                ClearActions()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Skipped rows and the header are joined with line breaks. Example: SkipRows 2 plus a header
    ''' gives three lines in one string.
    ''' </summary>
    Private Function ReadHeader(ByVal Reader As StreamReader) As String
        ' With SkipRows 0 and no header the result is an empty string, which is still passed to
        ' WriteHeader.
        Dim header As String = ""
        If Me.SkipRows > 0 Then
            For i As Integer = 1 To Me.SkipRows
                If i > 1 Then
                    header = header & Environment.NewLine
                End If
                header = header & Reader.ReadLine()
            Next
        End If

        If Me.HasHeader AndAlso Reader.EndOfStream = False Then
            If Me.SkipRows > 0 Then
                header = header & Environment.NewLine
            End If
            header = header & Reader.ReadLine()
        End If
        Return header
    End Function
    Private Sub SaveHeader(ByVal reader As StreamReader, ByVal saver As RecordSaver)
        ' ReadHeader consumes the skipped rows and the header, leaving the reader at the first
        ' data line.
        Dim header As String = ReadHeader(reader)
        saver.WriteHeader(header)
        ' The end-of-stream check comes after the header was read. A file holding only a header
        ' gets WriteHeader but not SetHeader.
        If Me.HasHeader AndAlso reader.EndOfStream = False Then
            saver.SetHeader(Me.Header)
        End If
    End Sub

    ' Read line from text file.
    Private Function ReadLine(ByVal reader As StreamReader, ByVal rowNumber As Integer) As String
        Dim result As New StringBuilder
        Dim firstLine As Boolean = True
        Try
            ' rowNumber is 0-based while the map is 1-based. For rowNumber 0 with RecordSize 3,
            ' three physical lines are joined by two line breaks, restoring the record's embedded
            ' breaks.
            For i As Integer = 1 To _TableToSource(rowNumber + 1).RecordSize
                If firstLine Then
                    firstLine = False
                Else
                    result.Append(Environment.NewLine)
                End If
                result.Append(reader.ReadLine())
            Next
        Catch ex As Exception
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to read line due to exception. " & ex.Message, "FlatFile")
            Throw
        End Try
        Return result.ToString()
    End Function

#End Region ' ETL related methods


    ''' <summary>
    ''' Returns True on every path; the work is done through the savers.
    ''' </summary>
    Private Function SaveLine(ByVal line As String, ByVal row As Integer) As Boolean
        If Me.HasActions(row) Then
            ' Sorting puts identical actions next to each other, which is what the previousAction
            ' check relies on.
            Me.SortActions(row)
            ' Call different action for the row.
            Dim action As RowAction
            Dim previousAction As RowAction = Nothing
            Dim wroteLine As Boolean

            For Each action In CType(Me.Actions(row), System.Collections.Generic.List(Of IRowAction))
                If action Is Nothing Then
                    ' No action for the line.
                    Me.ValidSaver.SaveLine(line, row)
                    Return True
                End If
                ' An entry that is the same object as the one before it is skipped. Only the first
                ' distinct action writes the line to the valid saver, but each distinct action
                ' writes to its own extra output.
                If previousAction IsNot action Then
                    If Not wroteLine Then
                        action.WriteToValid(Me.ValidSaver, line, row)
                        wroteLine = True
                    End If
                    action.WriteToExtra(line, row)
                End If
                previousAction = action
            Next
            Return True
        Else
            ' No action for the row.
            ValidSaver.SaveLine(line, row)
            Return True
        End If

    End Function

    Public Property AllowCarriageReturn() As Boolean
        Get
            Return _AllowCarriageReturn
        End Get
        Set(ByVal value As Boolean)
            Me._AllowCarriageReturn = value
        End Set
    End Property

    Private _MatchHeader As Boolean = True
    Public Property MatchHeader() As Boolean
        Get
            Return _MatchHeader
        End Get
        Set(ByVal value As Boolean)
            Me._MatchHeader = value
        End Set
    End Property

    Friend Function AddLine(ByVal line() As String) As Boolean
        Dim l() As String
        l = line
        Dim newLine As New List(Of String)
        ' For delimited files with a matched header, the field count must equal the header count.
        ' With 4 header names and 3 fields, UBound + 1 is 3, so the line is refused and the loader
        ' records it as bad.
        If FileType = EnumFileType.Delimited Then
            If HasHeader AndAlso MatchHeader AndAlso (Header.Count <> UBound(l) + 1) Then
                Trace.WriteIf(DefaultSwitch.TraceWarning, "Line in the flat file has wrong number of fiedls")
                Return False
            End If
        End If

        Dim ColumnValue As String
        ' Only the columns to load are kept, taken by each column's IndexInData. Their order in
        ' the new row follows ColumnsToLoad, not the file.
        For Each col As DataColumn In ColumnsToLoad
            ColumnValue = l(col.IndexInData)
            newLine.Add(ColumnValue)
        Next
        Me.AddRow(newLine)
        Return True
    End Function

#Region "Closing"

    Public ReadOnly Property Exists() As Boolean
        Get
            Return File.Exists(GetFullPath())
        End Get
    End Property

    Public Overrides Sub Clear()
        MyBase.Clear()
        ' Links are flushed before the valid saver is closed.
        For Each link As DataLink In Me.Links
            link.Flush()
        Next
        Me.Close()
    End Sub

    Public Sub Close()
        If Me.ValidSaver IsNot Nothing Then
            Me.ValidSaver.Close()
        End If
    End Sub

#End Region ' Closing.

#Region "Properties"

    Public ReadOnly Property HasPath() As Boolean
        Get
            ' True only when the file has its own non-empty directory, a schema exists, and that
            ' directory differs from the schema's path.
            If String.IsNullOrEmpty(_path) Then
                Return False
            Else
                If Schema IsNot Nothing Then
                    If _path = Schema.Path Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' File name read from XML.
    ''' </summary>
    ''' <value></value>
    <XmlAttribute("Name")> _
    Public Property Name() As String
        Get
            Dim n As String = _name
            Return n
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Property Path() As String
        Get
            If HasPath Then
                ' Adds a trailing backslash if one is missing and stores it back, so later
                ' concatenation in GetFullPath forms a valid path.
                If Microsoft.VisualBasic.Right(_path, 1) <> "\" Then
                    _path = _path & "\"
                End If
                Return _path
            Else
                If Schema IsNot Nothing Then
                    Return Schema.Path
                Else
                    Return Nothing
                End If
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                _path = Nothing
            Else
                ' Normalises the value. "\data" becomes "data\", and a UNC value such as
                ' "\\srv\share" keeps both leading backslashes and gains a trailing one.
                If Microsoft.VisualBasic.Right(value, 1) <> "\" Then
                    value = value & "\"
                End If

                If Microsoft.VisualBasic.Left(value, 1) = "\" And Microsoft.VisualBasic.Left(value, 2) <> "\\" Then
                    value = value.Substring(1)
                End If

                ' A lone "\" ends up here as "" after the leading backslash is stripped. HasPath
                ' then treats it as empty and falls back to the schema path.
                If value = "" OrElse value = "\" OrElse value Is Nothing Then
                    _path = value
                ElseIf Schema IsNot Nothing AndAlso value = Schema.Path Then
                    _path = Nothing
                Else
                    _path = value
                End If

            End If
        End Set
    End Property

#End Region ' Properties

    Public Overrides Function GetHashCode() As Int32
        ' The hash follows AliasName, so the alias must not change while the object is used as a
        ' dictionary or set key.
        Return AliasName.GetHashCode
    End Function

#Region "Corrections"
    Public Overrides Sub ApplyCorrections()
        If Me.Corrections Is Nothing Then
            Exit Sub
        End If

        If Me.Corrections.Count = 0 Then
            Exit Sub
        End If

        Dim correction As IValueCorrection
        ' The whole file is read into memory and the reader is closed before the saver opens,
        ' because the saver writes to the same full path.
        Dim allLines As List(Of String) = New List(Of String)()

        Dim fullPath As String = GetFullPath()
        Dim reader As StreamReader = Nothing

        Dim header As String
        Try
            reader = New StreamReader(fullPath)
            header = Me.ReadHeader(reader)
            Dim rowNumber As Integer = 0
            While reader.EndOfStream = False
                ' Delimited records are regrouped through the loader's map, so a multi-line record
                ' counts as one entry. Other types take one physical line per entry.
                If FileType = FlatFileLibrary.EnumFileType.Delimited Then
                    allLines.Add(ReadLine(reader, rowNumber))
                Else
                    allLines.Add(reader.ReadLine())
                End If
                rowNumber += 1
            End While
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try


        Dim saver As FileRecordSaver = Nothing
        Try
            saver = New FileRecordSaver(fullPath, Me.Schema, True)
            saver.Initiate(Me)
            saver.WriteHeader(header)

            Dim i As Integer
            Dim lineWritten As Boolean
            Dim line As String
            ' Each matching correction writes the line through its own SaveLine and clears its
            ' error. A line that no correction matches is copied unchanged.
            For i = 0 To allLines.Count - 1
                lineWritten = False
                line = allLines(i)
                For Each correction In Me.Corrections
                    If LineMatchesRow(i + 1, correction.Row) Then
                        correction.SaveLine(saver, line, Me)
                        RemoveError(correction)
                        lineWritten = True
                    End If
                Next
                If lineWritten = False Then
                    ' Error has not been corrected.
                    saver.SaveLine(line)
                End If
            Next

        Catch ex As Exception
            ' On failure the saver's onErrorCleanUp runs before the exception is rethrown, and
            ' Close still runs from the Finally block.
            If saver IsNot Nothing Then saver.onErrorCleanUp()
            Throw
        Finally
            If saver IsNot Nothing Then saver.Close()
        End Try


    End Sub
#End Region ' Corrections

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated Dispose calls close the valid saver only once.
        If Not Me.disposedValue Then
            If Me.ValidSaver IsNot Nothing Then
                Me.ValidSaver.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class

End Namespace
