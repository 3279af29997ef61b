Imports System.Xml
Imports System.Xml.XPath
Namespace DataSources
    ''' <summary>
    ''' Delimited file class.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlRoot("File")> _
    Public Class DelimitedFile
        Inherits FlatFile

        ''' <summary>
        ''' When read from XML, both are a single character or empty; values set through the other
        ''' constructors or the properties are not length-checked.
        ''' </summary>
        Private _delimiter As String
        Private _string_qualifier As String

#Region " Constructors "

        ''' <summary>
        ''' Constructor defines the file instance.
        ''' </summary>
        ''' <param name="filePath">File path</param>
        ''' <param name="fileAlias">Alias name (name of the file in the schema)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal filePath As String, ByVal fileAlias As String, ByVal files As FlatFileSchema)
            ' Delimiter and qualifier stay Nothing here. A character never equals Nothing in
            ' Select Case, so until they are set each line splits into a single value.
            MyBase.New(filePath, files, fileAlias)
        End Sub

        ''' <summary>
        ''' Constructor defines the file instance.
        ''' </summary>
        ''' <param name="filePath">File path</param>
        ''' <param name="fileAlias">Alias name (name of the file in the schema)</param>
        ''' <param name="delimiter">Column delimiter</param>
        ''' <param name="qualifier">Word qualifier</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal filePath As String, ByVal fileAlias As String, ByVal files As FlatFileSchema, ByVal delimiter As String, ByVal qualifier As String)
            MyBase.New(filePath, files, fileAlias)
            _delimiter = delimiter
            _string_qualifier = qualifier
        End Sub

#End Region

        ''' <summary>
        ''' This constructor creates the instance from the XPathNavigator.
        ''' </summary>
        ''' <param name="definition">XPathnavigable object.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
            MyBase.New(definition, schema)

            Dim nav As XPathNavigator = definition.CreateNavigator()

            _delimiter = nav.GetAttribute("Delimiter", "")
            ' A missing attribute yields an empty string, which is accepted. No character then
            ' acts as delimiter.
            If Not String.IsNullOrEmpty(_delimiter) AndAlso _delimiter.Length > 1 Then
                Throw New XmlException("Delimiter length should not be greater then one.")
            End If

            _string_qualifier = nav.GetAttribute("StringQualifier", "")
            If Not String.IsNullOrEmpty(_string_qualifier) AndAlso _string_qualifier.Length > 1 Then
                Throw New XmlException("String qualifier length should not be greater then one.")
            End If

        End Sub

        ''' <summary>
        ''' Function reads the header line of the file and sets the header
        ''' </summary>
        ''' <param name="streamReader">Streamreader object for the file</param>
        ''' <returns>True if the header has been read</returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadHeader(ByVal streamReader As System.IO.StreamReader) As Boolean


            If streamReader Is Nothing Then
                Return False
            End If

            ' An empty stream leaves the header unset and returns False.
            If Not streamReader.EndOfStream Then
                Dim line As String = streamReader.ReadLine()
                SetHeader(SplitLine(line))
                If Me.Header IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' The line must have more values than the column's IndexInData. Joining again wraps every
        ''' value in the qualifier, even where the source line did not.
        ''' </summary>
        Friend Overrides Function ReplaceValue(ByVal line As String, ByVal column As DataColumn, ByVal newValue As String) As String

            Dim text() As String = SplitLine(line)

            text(CType(column, FileColumn).IndexInData) = newValue

            Return JoinLine(text)

        End Function

        ''' <summary>
        ''' Excluded columns are dropped from the load list only after their indexes are set.
        ''' </summary>
        Public Sub SetIndexes()

            'The columns can't be removed from the collection when enumerated by for each, as the enumerator will lose it's previous state.
            Dim columns_to_remove As New List(Of FileColumn)
            For Each col As DataColumn In ColumnsToLoad
                If col.ColumnType = DataColumnType.File Then
                    Dim file_column As FileColumn = col
                    file_column.SetIndexes()
                    If file_column.Exclude Then
                        columns_to_remove.Add(file_column)
                    End If
                End If
            Next
            For Each col As FileColumn In columns_to_remove
                RemoveColumnToLoad(col)
            Next
        End Sub


        ''' <summary>
        ''' Gets or sets string delimiter
        ''' </summary>
        ''' <value>string</value>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Public Property Delimiter() As String
            Get
                Return _delimiter
            End Get
            Set(ByVal value As String)
                _delimiter = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the string word qualifier
        ''' </summary>
        ''' <value>string</value>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Public Property Qualifier() As String
            Get
                Return _string_qualifier
            End Get
            Set(ByVal value As String)
                _string_qualifier = value
            End Set
        End Property

#Region " Split line functions "

        ''' <summary>
        ''' Empty values are not written; the XML constructor reads the missing attributes back as
        ''' empty.
        ''' </summary>
        Public Overrides Function GetNode() As System.Xml.XmlNode

            Dim file As XmlNode = MyBase.GetNode()

            If _string_qualifier <> "" Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(file, "StringQualifier", _string_qualifier)
            End If

            If _delimiter <> "" Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(file, "Delimiter", _delimiter)
            End If

            Return file

        End Function

        ''' <summary>
        ''' Function splits the line in the column array using the file delimiter and qualifier
        ''' </summary>
        ''' <param name="line">Line of data</param>
        ''' <returns>String array</returns>
        ''' <remarks></remarks>
        Public Overrides Function SplitLine(ByVal line As String) As String()
            Return SplitText(line, _delimiter, _string_qualifier)
        End Function

        Public Overrides Function ReadRecord(ByVal stream As System.IO.StreamReader, ByRef recordSize As Int32) As String()

            Dim currentChar As String
            Dim i As Integer
            Dim bOutCell As Boolean
            Dim arr As New List(Of String)

            bOutCell = True

            Dim cellIndex As Integer = 0

            Dim text As String = Nothing

            Dim line As String

            Do

                line = stream.ReadLine()

                recordSize += 1

                If recordSize > 1 Then
                    text += vbCrLf
                End If

                For i = 0 To Len(line) - 1

                    currentChar = line.Chars(i)

                    Select Case currentChar

                        Case Qualifier

                            'If it is a qualifier, reverse the state of the condition
                            bOutCell = Not bOutCell

                        Case Delimiter

                            'If the char is a delimiter check the state: if false, the current cell is completed
                            If bOutCell Then

                                arr.Add(text)
                                text = Nothing
                                cellIndex += 1

                            Else

                                'if the condition is false, just add the contents to the cell
                                text += currentChar

                            End If

                        Case Else

                            text += currentChar

                    End Select

                Next

            Loop While Not bOutCell AndAlso Not stream.EndOfStream

            ' At end of stream inside an open qualifier, the pending value is not added.
            If bOutCell Then

                arr.Add(text)

            End If

            Dim cell_array(arr.Count - 1) As String
            Dim index As Integer
            For index = 0 To arr.Count - 1
                cell_array(index) = arr(index)
            Next

            Return cell_array

        End Function

        ''' <summary>
        ''' Treats each row as exactly one line.
        ''' </summary>
        Protected Overrides Function LineMatchesRow(ByVal line As Integer, ByVal row As Integer) As Boolean
            Return (row = line)
        End Function

        ''' <summary>
        ''' Function splits the line into values using the delimiter and qualifier parameters
        ''' </summary>
        ''' <param name="line">Line of text to split</param>
        ''' <param name="delimiter">Delimiter used in the column splitting</param>
        ''' <param name="qualifier">Char used as word qualifier for the columns. This char is not imported to output columns and allows for a column to contain the delimiter without inserting in the file.</param>
        ''' <returns>String array</returns> 
        ''' <remarks></remarks>
        Public Shared Function SplitText(ByVal line As String, ByVal delimiter As String, ByVal qualifier As String) As String()

            Dim currentChar As String
            Dim i As Integer
            Dim bOutCell As Boolean
            Dim arr As New ArrayList()

            bOutCell = True

            Dim cellIndex As Integer = 0

            Dim text As String = Nothing

            For i = 0 To Len(line) - 1

                currentChar = CStr(line.Chars(i))

                Select Case currentChar

                    Case qualifier

                        'If it is a qualifier, reverse the state of the condition
                        bOutCell = Not bOutCell

                    Case delimiter

                        'If the char is a delimiter check the state: if false, the current cell is completed
                        If bOutCell Then

                            arr.Add(text)
                            text = Nothing
                            cellIndex += 1

                        Else

                            'if the condition is false, just add the contents to the cell
                            text += currentChar

                        End If

                    Case Else

                        text += currentChar

                End Select

            Next

            If bOutCell Then

                arr.Add(text)

            End If

            Return CType(arr.ToArray(GetType(System.String)), String())

        End Function

        ''' <summary>
        ''' Example: {"a", "b,c"} with "," and a double quote gives "a","b,c". Without a qualifier,
        ''' a delimiter inside a value is written as is and splits on read. A Nothing collection
        ''' returns an empty string.
        ''' </summary>
        Public Shared Function JoinText(ByVal valuesArray As ICollection(Of String), ByVal delimiter As String, ByVal qualifier As String) As String

            If valuesArray Is Nothing Then
                Return ""
            End If

            Dim value As String = ""
            Dim firstColumn As Boolean = True

            If delimiter Is Nothing Then delimiter = ""
            If qualifier Is Nothing Then qualifier = ""

            Dim line As New System.Text.StringBuilder()

            For Each value In valuesArray

                If Not firstColumn Then

                    line.Append(delimiter)

                End If

                If Not String.IsNullOrEmpty(qualifier) Then

                    line.Append(qualifier + value + qualifier)

                Else

                    line.Append(value)

                End If

                firstColumn = False

            Next

            Return line.ToString()

        End Function

        ''' <summary>
        ''' Function joins the values array into a single line string
        ''' </summary>
        ''' <param name="valuesArray">Array of string values</param>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Overrides Function JoinLine(ByVal valuesArray As ICollection(Of String)) As String
            Return JoinText(valuesArray, _delimiter, _string_qualifier)
        End Function

#End Region

        ''' <summary>
        ''' Readonly property identifies the source as a delimited file
        ''' </summary>
        ''' <value>Enumeration EnumFileType</value>
        ''' <returns>Enumeration EnumFileType</returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property FileType() As EnumFileType
            Get
                Return EnumFileType.Delimited
            End Get
        End Property

        ''' <summary>
        ''' Throws for the first column to load that has no position in the data.
        ''' </summary>
        Public Overrides Sub CheckColumns()

            For Each c As DataColumn In ColumnsToLoad

                If c.IndexInData < 0 Then

                    Throw New ColumnNameException("Index for column " + c.FullName + " is not defined. Please check column names in the XML Schema definition.", c)

                End If

            Next

        End Sub
        Public Overrides ReadOnly Property SourceType() As SourceType
            Get
                Return FlatFileLibrary.DataSources.SourceType.FlatFile
            End Get
        End Property

    End Class

End Namespace
