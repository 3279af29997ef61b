''' <summary>
''' Loads a synonym file in which each line lists words separated by a delimiter, and maps any word
''' to the key of its group. Load reads the file once, resolving the path through the schema when
''' one is set. AddSynonymGroup indexes every word of each line in a hashtable that uses
''' UpperComparer, so lookups ignore case. GetKey then answers from that index and falls back to the
''' input. The XML constructor and GetNode read and write the same Name, File and Delimiter
''' attributes.
''' </summary>
Public Class Thesaurus
#Region "Private fields"
    Private _delimiter As Char
    Private _file As String
    Private _name As String
    Private _loaded As Boolean
    Private _schema As FlatFileSchema
    ''' <summary>
    ''' Maps each word, ignoring case, to the list of groups it appears in, in file order.
    ''' </summary>
    Private _hash_index As Hashtable

#End Region

#Region "Initialisers"
    Private Sub New()
        Dim c As IEqualityComparer = New UpperComparer
        ' Starts with room for 100000 entries and uses UpperComparer, so "Car" and "CAR" are one
        ' key.
        _hash_index = New Hashtable(100000, c)
    End Sub

    ''' <summary>
    ''' Initialises instance of the <c>Thesaurus</c> class with
    ''' specific name, kind of delimiter and location in the 
    ''' file system to load the data from.
    ''' </summary>
    ''' <param name="name">Name of the Thesaurus</param>
    ''' <param name="file">Full path to the file (or name to the relative path) to load thesaurus data.</param>
    ''' <param name="delimiter">Character, which are used to delimit synonyms.</param>
    Public Sub New(ByVal name As String, ByVal file As String, ByVal delimiter As Char)
        Me.New()
        Me._name = name
        Me._delimiter = delimiter
        Me._file = file
    End Sub

    Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal schema As FlatFileSchema)
        Me.New()

        If definition Is Nothing Then
            Throw New ArgumentException("Definition is not provided for Thesaurus initialiser.", "definition")
        End If

        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator

        _name = nav.GetAttribute("Name", "")
        ' Only the first character of the Delimiter attribute is used, so the attribute must be
        ' present and non-empty.
        _delimiter = nav.GetAttribute("Delimiter", "")(0)
        _file = nav.GetAttribute("File", "")
        _schema = schema
    End Sub
#End Region

#Region "Loading from file"

    Private Sub AddSynonymGroup(ByVal list As String)
        Dim l As String
        Dim sg As SynonymGroup

        ' With the delimiter ',' the line "car,auto,automobile" makes one group of three words,
        ' and each word is indexed to that group.
        Dim sl As String() = list.Split(_delimiter)
        sg = New SynonymGroup(sl)

        For Each l In sl
            ' A word already seen gets this group appended after the earlier ones; GetKey uses
            ' only the first, so the earliest line wins.
            If _hash_index.ContainsKey(l) Then
                Dim g As List(Of SynonymGroup)
                g = _hash_index.Item(l)
                g.Add(sg)
                Trace.WriteLineIf(DefaultSwitch.TraceInfo, "Duplicate value:" & l & " found in thesaurus.", "Info")
            Else
                Dim g As New List(Of SynonymGroup)
                g.Add(sg)
                _hash_index.Add(l, g)
            End If
        Next

    End Sub
#End Region

#Region "Public methods"
    Public Sub Load()
        Trace.WriteLineIf(DefaultSwitch.TraceVerbose, "Loading thesaurus file (" & Me._name & "): " & _file)

        ' Returns early once loaded, so later calls, or later changes to File or Delimiter, do not
        ' rebuild the index.
        If _loaded Then Return

        Dim file As String = Me.FullPath

        If Not System.IO.File.Exists(file) Then
            Trace.WriteLineIf(DefaultSwitch.TraceError, "Thesaurus file (" & _name & ") not found.")
            Throw New IO.FileNotFoundException("File does not exist.", file)
        End If

        Dim st As System.IO.StreamReader = Nothing
        Dim l As String

        Try
            st = New System.IO.StreamReader(file)

            Do While Not st.EndOfStream
                l = st.ReadLine
                AddSynonymGroup(l)
            Loop

        Finally
            ' The reader is closed even when a line fails; _loaded stays False in that case, so a
            ' later call reads the file again.
            If Not st Is Nothing Then
                st.Close()
            End If
        End Try

        _loaded = True

    End Sub

    Public Function GetKey(ByVal value As String) As String
        Trace.WriteLineIf(DefaultSwitch.TraceVerbose, "Getting value from thesaurus (" & _name & ") for value - " & value)

        If String.IsNullOrEmpty(value) Then
            ' Null and empty input give Nothing rather than the input.
            Return Nothing
        End If

        ' The lookup ignores case, and the first group recorded for the value supplies the key.
        If _hash_index.ContainsKey(value) Then
            Dim sl As List(Of SynonymGroup)
            Dim sg As SynonymGroup
            sl = _hash_index.Item(value)
            sg = sl(0)
            Return sg.Key
        End If

        Trace.WriteLineIf(DefaultSwitch.TraceVerbose, "Synonym for the value was not found. Original value returned.")
        ' Unknown words come back unchanged.
        Return value
    End Function
#End Region

#Region "Public properties"

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Relative file names are resolved through the schema's AbsolutePath. Without a schema
    ''' the file name is returned as given.
    ''' </summary>
    Public ReadOnly Property FullPath() As String
        Get
            If _schema Is Nothing Then Return Me.File
            Return _schema.AbsolutePath(Me.File)
        End Get
    End Property

    Public Property File() As String
        Get
            Return _file
        End Get
        Set(ByVal value As String)
            _file = value
        End Set
    End Property

    Public Property Delimiter() As Char
        Get
            Return _delimiter
        End Get
        Set(ByVal value As Char)
            _delimiter = value
        End Set
    End Property

#End Region

#Region "Xml Support"

    Friend Function GetNode(ByVal document As Xml.XmlDocument) As Xml.XmlNode
        ' Writes the attributes the XML constructor reads; the element is created but not
        ' appended, which is left to the caller.
        Dim node As Xml.XmlNode = document.CreateElement("Synonym")
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Name", _name)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "File", _file)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Delimiter", _delimiter)

        Return node

    End Function

#End Region
#Region "Overriden methods"
    Public Overrides Function ToString() As String
        Return Name
    End Function
#End Region
End Class

Public Class UpperComparer
    Implements IEqualityComparer

    Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements System.Collections.IEqualityComparer.Equals

        ' Equality uses the invariant culture and ignores case.
        Return CaseInsensitiveComparer.DefaultInvariant.Compare(x, y) = 0

    End Function

    Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements System.Collections.IEqualityComparer.GetHashCode
        ' Hashes the invariant upper-case form, so keys that Equals treats as equal land in the
        ' same bucket, as Hashtable requires.
        Return obj.ToString.ToUpperInvariant.GetHashCode
    End Function
End Class
