' Reads and writes text files whose columns sit at fixed character positions, one record per line.
' FixedPositionFile cuts each line into values by each FixedPositionFileColumn's 1-based StartAt
' and Length, rebuilds a line from values, and can overwrite one column's slice in place.
' ReadRecord reads one line, optionally drops it when it does not match the LineMatch pattern, and
' passes the rest to SplitLine, which fills array slots by each column's Index. The XML
' constructors read LineMatch, StartAt and Length, and the GetNode overrides write the same
' attributes back, so a definition can be saved and reloaded.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO

Namespace DataSources

    ''' <summary>
    ''' Load file such that the columns of the data occupy the same positions on different rows in the file 
    ''' and each column has the same length for the every row.
    ''' </summary>
    Public Class FixedPositionFile : Inherits FlatFile


        ''' <summary>
        ''' XML attribute name shared by the constructor that reads the line pattern and GetNode
        ''' that writes it.
        ''' </summary>
        Private Const attrLineMatch As String = "LineMatch"

        ''' <summary>
        ''' Line pattern used by ReadRecord; Nothing means every line is split.
        ''' </summary>
        Private _match As String

        Public Sub New(ByVal fileName As String, ByVal files As FlatFileSchema, ByVal fileAlias As String)
            MyBase.New(fileName, files, fileAlias)
        End Sub

        ''' <summary>
        ''' Each column's value goes into the array slot given by its Index, so the array length is
        ''' the number of source columns and every Index must lie in 0 to Count-1, or a
        ''' FormatTableException is raised. Mid uses the 1-based StartAt, returns an empty string
        ''' when the line is shorter than StartAt, and returns a shorter piece when the line ends
        ''' inside the column; trailing tabs and spaces are cut. Example: StartAt 3, Length 4 on
        ''' "abXY  zz" gives "XY".
        ''' </summary>
        Public Overrides Function SplitLine(ByVal line As String) As String()
            Dim c As FixedPositionFileColumn
            If Me.SourceColumns IsNot Nothing Then
                Dim a(Me.SourceColumns.Count - 1) As String
                Dim d() As Char = {ControlChars.Tab, " "c}
                For Each c In Me.SourceColumns
                    If c.Index > -1 AndAlso c.Index < a.Length Then
                        a(c.Index) = Mid(line, c.StartAt, c.Length).TrimEnd(d)
                    Else
                        Throw New FormatTableException("Could not split the line as column:" & c.FullName & " index is out of range")
                    End If
                Next
                Return a
            Else
                ' Without source columns there is nothing to split by, so callers get Nothing
                ' instead of an array.
                Return Nothing
            End If
        End Function 'SplitLine

        ''' <summary>
        ''' Replaces values in the fix column position
        ''' </summary>
        Friend Overrides Function ReplaceValue(ByVal line As String, ByVal column As DataColumn, ByVal newValue As String) As String
            ' The new value is fitted to exactly Length characters, cut on the right or padded
            ' with spaces, so the rest of the line keeps its positions. The line must reach at
            ' least StartAt+Length-1 characters, or Substring throws. Example: StartAt 5, Length
            ' 3, line "abcdefghij" and value "XY" give "abcd" & "XY " & "hij" = "abcdXY hij".
            Dim c As FixedPositionFileColumn = CType(column, FixedPositionFileColumn)
            Dim str As String = ""
            Dim nv As String = newValue
            If newValue.Length > c.Length Then
                nv = newValue.Substring(0, c.Length)
            ElseIf newValue.Length < c.Length Then
                nv = newValue & New String(" "c, c.Length - newValue.Length)
            Else
                nv = newValue
            End If
            str = line.Substring(0, c.StartAt - 1) & nv & line.Substring(c.StartAt + c.Length - 1)
            Return str
        End Function

        ''' <summary>
        ''' Builds the line column by column in SourceColumns order; each value is found by walking
        ''' the collection up to position Index, since ICollection has no indexer. Values are placed
        ''' as given, not padded to Length, and an Index outside the collection raises
        ''' FormatTableException.
        ''' </summary>
        Public Overrides Function JoinLine(ByVal valuesArray As System.Collections.Generic.ICollection(Of String)) As String
            Dim c As FixedPositionFileColumn
            Dim a As Integer
            Dim jf As String = ""
            For Each c In SourceColumns
                If c.Index > -1 AndAlso c.Index < valuesArray.Count Then
                    a = 0
                    For Each s As String In valuesArray
                        If a = c.Index Then
                            ' When the text built so far ends exactly before StartAt, the value is
                            ' simply appended.
                            If jf.Length = c.StartAt - 1 Then
                                jf &= s
                            Else
                                ' Otherwise the text is padded with spaces and the value is
                                ' inserted at offset StartAt-1. Example: empty text, StartAt 3 and
                                ' value "AB" add 4 spaces, then insert "AB" at offset 2, giving "
                                ' AB  ".
                                If jf.Length < c.StartAt + s.Length Then
                                    jf &= New String(" "c, c.StartAt - 1 + s.Length - jf.Length)
                                End If
                                jf = jf.Insert(c.StartAt - 1, s)
                            End If
                            ' Makes the line reach at least StartAt characters, for example when
                            ' the value is empty.
                            While jf.Length < c.StartAt
                                jf &= " "
                            End While
                        End If
                        a += 1
                    Next
                Else
                    Throw New FormatTableException("Can not join the the line of the file becouse column index is out of range")
                End If
            Next
            Return jf
        End Function

        Public Sub New(ByVal filePath As String, ByVal files As FlatFileSchema)
            MyBase.New(filePath, files)
        End Sub

        Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal files As FlatFileSchema)
            MyBase.New(definition, files)
            ' An empty or missing LineMatch attribute is stored as Nothing, which ReadRecord
            ' treats as no filter.
            Dim xn As XPathNavigator = definition.CreateNavigator
            If Not String.IsNullOrEmpty(xn.GetAttribute(attrLineMatch, "")) Then
                _match = xn.GetAttribute(attrLineMatch, "")
            Else
                _match = Nothing
            End If
        End Sub

        Public Overrides Function GetNode() As Xml.XmlNode
            Dim n As XmlNode = MyBase.GetNode()
            ' Type "Fixed" marks the definition as a fixed position file; LineMatch is written
            ' only when set, matching what the XML constructor reads.
            CustomGeneralFunctions.XmlNodeAppendAttribute(n, "Type", "Fixed")
            If Me.MatchRegExp IsNot Nothing Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(n, attrLineMatch, Me.MatchRegExp.ToString)
            End If
            Return n
        End Function

        ''' <summary>
        ''' Gets the value of the file type
        ''' </summary>
        Public Overrides ReadOnly Property FileType() As EnumFileType
            Get
                Return EnumFileType.Fixed
            End Get
        End Property

        Public Overrides Function LoadHeader(ByVal streamReader As System.IO.StreamReader) As Boolean
            ' The header line is read and discarded, because columns are located by StartAt rather
            ' than by header text; a stream already at its end raises IOException.
            If Not streamReader.EndOfStream Then
                streamReader.ReadLine()
                Return True
            Else
                Throw New IO.IOException("Failed to read the header of the file: " & Me.AliasName & ".")
            End If
        End Function

        Protected Overrides Function LineMatchesRow(ByVal line As Integer, ByVal row As Integer) As Boolean
            ' Each record is one line, so a row matches a line only when the row's recorded source
            ' line equals it.
            Return Me.RowInSource(row) = line
        End Function


        ''' <summary>
        ''' Gets or sets the regular expression used to validate the beginning of the 
        ''' line for the "ReadLine" method
        ''' </summary>
        Public Property MatchRegExp() As String
            Get
                Return Me._match
            End Get
            Set(ByVal value As String)
                _match = value
            End Set
        End Property

        Public Overrides Function ReadRecord(ByVal stream As System.IO.StreamReader, ByRef recordSize As Integer) As String()
            ' A record is always a single line. When a pattern is set, a line that does not match
            ' is still consumed but yields Nothing instead of values; the Regex is built anew on
            ' each call.
            recordSize = 1
            If String.IsNullOrEmpty(MatchRegExp) Then
                Return SplitLine(stream.ReadLine)
            Else
                Dim s As String = stream.ReadLine
                Dim r As New Regex(MatchRegExp)
                If r.IsMatch(s) Then
                    Return SplitLine(s)
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Overrides Sub CheckColumns()
            Dim i As Integer = 0
            ' Index and IndexInData are both set to the column's position in ColumnsToLoad, 0 to
            ' n-1, replacing any earlier values.
            For Each column As DataColumn In ColumnsToLoad
                column.Index = i
                column.IndexInData = i
                i += 1
            Next
        End Sub

        Public Overrides ReadOnly Property SourceType() As SourceType
            Get
                Return DataSources.SourceType.FlatFile
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Column of the fixed position file
    ''' </summary>
    Public Class FixedPositionFileColumn : Inherits FileColumn

        ''' <summary>
        ''' 1-based position of the column's first character, as used by Mid and by the StartAt-1
        ''' offsets in ReplaceValue and JoinLine.
        ''' </summary>
        Private _position As Integer
        <XmlAttribute("Length")> _
        Private _length As Integer


        ''' <summary>
        ''' create new fixed position file column based on name
        ''' </summary>
        Public Sub New(ByVal file As FlatFile, ByVal name As String)
            MyBase.New(file, name)
            ' A column created by name starts at the first character; Length stays 0 until it is
            ' set.
            _position = 1
        End Sub

        ''' <summary>
        ''' New fixed position file from xml definition
        ''' </summary>
        Public Sub New(ByVal file As FlatFile, ByVal definition As IXPathNavigable)
            MyBase.New(file, definition)
            Dim res As Boolean
            Dim xn As XPathNavigator = definition.CreateNavigator
            ' StartAt and Length are both required and must parse as integers; each failure raises
            ' an XmlException naming the attribute.
            Dim pos As String = xn.GetAttribute("StartAt", "")
            If String.IsNullOrEmpty(pos) Then
                Throw New XmlException("StartAt attribute in Column element is required for fixed position files.")
            End If
            res = Integer.TryParse(pos, _position)
            If Not res Then
                Throw New XmlException("StartAt attribute in Column element should be numeric.")
            End If
            Dim lng As String = xn.GetAttribute("Length", "")
            If String.IsNullOrEmpty(lng) Then
                Throw New XmlException("Length attribute in Column element is required for fixed position file.")
            End If
            res = Integer.TryParse(lng, _length)
            If Not res Then
                Throw New XmlException("Length attribute in Column element should be numeric.")
            End If
        End Sub

        Public Property Length() As Integer
            Get
                Return _length
            End Get
            Set(ByVal value As Integer)
                _length = value
            End Set
        End Property

        Public Property StartAt() As Integer
            Get
                Return _position
            End Get
            Set(ByVal value As Integer)
                _position = value
            End Set
        End Property

        Public Overrides Function GetNode() As Xml.XmlNode
            Dim fn As XmlNode = MyBase.GetNode
            ' Written after the base attributes under the same names the XML constructor reads, so
            ' the column round-trips.
            CustomGeneralFunctions.XmlNodeAppendAttribute(fn, "StartAt", Me.StartAt.ToString)
            CustomGeneralFunctions.XmlNodeAppendAttribute(fn, "Length", Me.Length.ToString)
            Return fn
        End Function

        Public Overrides ReadOnly Property FileColumnType() As FileColumnType
            Get
                Return FileColumnType.FixLength
            End Get
        End Property
    End Class
End Namespace
