Imports Xml = System.Xml
Imports System.ComponentModel
Imports System.IO
Imports FlatFileLibrary.ExceptionHandling
Imports FlatFileLibrary.DataSources
Imports System.Threading
Imports System.Collections.Generic
Imports System


#Region "File Set Validation Schema"
''' <summary>Defines validation rules for a set of flat and relational files</summary>
''' <remarks>
''' Once created first register its reference files by setting their file names in <see>Me.RegisterReferenceFile</see> method.
''' Then add relational links between its reference files by assigning <see>Link</see> to <see>Link</see>.
''' Once set you can validate whether reference files exist and conform to the schema rules and relations by following
''' <see cref="RunChecks(Object)"></see> operation on file set.
''' <example>
''' <code language="Visual Basic">
'''  ' Single or thread Execution
''' Dim myfSet as new FileSet
''' myfSet.RegisterReferenceFile = "TheDomesSampleFlatFile.xyz"
'''  Dim stopObject As Object = myfSet.stopCheck("MyFSetValidtionCheck")
''' ... 'Do other operations on validation schema or file set or do other work 
''' myfSet.StopValidation(stopObject) ' Stop after 30 or so seconds or 
''' ' Or Wait for the operation to complete
''' Dim result As Boolean = myfSet.Validate
''' </code>
''' </example>
''' </remarks>
<Xml.Serialization.XmlRoot("ValidationSchema", IsNullable:=False)> _
Public Class FlatFileSchema
    Implements Xml.IHasXmlNode
    Implements IProcess
    ' This variable and so path(Friend to enable access to Doc from Files 
    ' in order to save them without building XmlDocument 
    Private _document As Xml.XmlDocument
    Private _stopProcess As AutoResetEvent
    Private _relational_links As List(Of DataLink) ' we need both order and uniquness
    Private _xml_file_name As String
    Private _exec_start As DateTime
    Private _exec_end As DateTime
    Private _schema_name As String
    Private _exception_message As String

    ''' <summary>Occurs before Schema rules are checked in the file</summary>
    Public Event FileValidating As EventHandler

    ''' <summary>Occurs after schema rules have been checked in the file</summary>
    Public Event FileValidated As EventHandler(Of SourceValidatedEventArgs)

    ''' <summary>Occurs when file starts loading</summary>
    Public Event FileLoading As EventHandler

    ''' <summary>Occurs after file has finished loading</summary>
    Public Event FileLoaded As EventHandler

    ''' <summary>Occurs before Schema rules are checked in the column</summary>
    Public Event ColumnValidating As EventHandler

    ''' <summary>Occurs after schema is validated</summary>
    Public Event Validated As EventHandler(Of SchemaValidatedEventArgs)

    ''' <summary>Occurs after schema rules have been checked in the column</summary>
    Public Event ColumnValidated As EventHandler(Of ColumnValidatedEventArgs)

    ''' <summary>Occurs once all columns rules are checked on a line.</summary>
    Public Event RuleEvaluated As EventHandler(Of EvaluatedEventArgs)

    Private _path As String
    Private _error_log_path As String
    Private _execution_log_path As String
    ''' <summary>
    ''' Also used by the TransformationLocation setter to map a loaded href back to the Online
    ''' type.
    ''' </summary>
    Private _xsl_transform_online_folder As String = "http://www.xslt-host.example/schema/file-set.xslt"
    Private _xsl_transform_custom_folder As String
    Private _xsl_transform_location As XsltLocation
    Private _external_connections As ConnectionCollection
    Private _query_templates As TemplateCollection
    Private _sources As List(Of DataSource)
    Private _synonyms As ThesaurusCollection
    Private _constants As ReplacementVariableCollection
    Private m_success As Boolean = True
    Private _record_savers As RecordSaverCollection

    ''' <summary> 
    ''' Creates new schema for file-set relation and validation
    ''' </summary>
    Public Sub New()
        ConditionDateFormat.Initiate()
        _document = New Xml.XmlDocument()
        NewCollections()
        ' A new schema points its stylesheet at the online location until
        ' TransformationLocation is set.
        _xsl_transform_location = XsltLocation.Online
    End Sub

    Public Sub New(ByVal xmlFilePath As String)
        ' MyClass.New runs this class's parameterless constructor first, so the date formats,
        ' the document and the stylesheet location are set before LoadDefinition reads the file.
        MyClass.New()
        LoadDefinition(xmlFilePath)
    End Sub

    ''' <summary>
    ''' Gives the schema empty sources, links and collections: those of a new schema, and those
    ''' a definition is read into.
    ''' </summary>
    Private Sub NewCollections()
        _sources = New List(Of DataSource)
        _relational_links = New List(Of DataLink)
        _external_connections = New ConnectionCollection(Me)
        _query_templates = New TemplateCollection(Me)
        _constants = New ReplacementVariableCollection(Me)
        _synonyms = New ThesaurusCollection(Me)
        _record_savers = Nothing
    End Sub

#Region "IFileSet"

    ''' <summary>Default path for the set of files.</summary>
    Public Property Path() As String
        Get
            If HasPath Then
                ' Reading Path stores the trailing backslash back into _path, so a value set
                ' without one gains it on first read.
                If Not (_path Like "*\") Then
                    _path &= "\"
                End If
                Return _path
            Else
                ' Without an explicit Path, the directory of the loaded or saved definition
                ' file is used. A new unsaved schema returns Nothing.
                If String.IsNullOrEmpty(SchemaPath) Then
                    Return Nothing
                Else
                    Return IO.Path.GetDirectoryName(SchemaPath) & "\"
                End If
            End If
        End Get
        Set(ByVal path As String)
            _path = path
        End Set
    End Property

    ''' <summary>Default log file for the file-set violations</summary>
    Public Property ExecutionLog() As String
        Get
            Return _execution_log_path
        End Get
        Set(ByVal value As String)
            _execution_log_path = value
        End Set
    End Property

    ''' <summary>Collection of predefined query SELECT templates</summary>
    Public ReadOnly Property Templates() As TemplateCollection
        Get
            Return _query_templates
        End Get
    End Property

    ''' <summary>
    ''' Xml Document Node used for validation schema serialisation
    ''' </summary>
    Friend Property Document() As Xml.XmlDocument
        Get
            Return _document
        End Get
        Set(ByVal Value As Xml.XmlDocument)
            _document = Value
        End Set
    End Property

    ''' <summary>File Set validation rules index on file with specified index</summary>
    ''' <value>File index in the Schema.</value>
    ''' <returns>Returns validation schema for the file in specified index.</returns>
    ''' <remarks>File index is a positive number between 0 and file-set file collection count -1 
    ''' e.g. fileSet.Files(5)</remarks>
    Default Public ReadOnly Property DataSource(ByVal index As Integer) As DataSource
        Get
            ' The index is zero-based. An index outside 0 to Count - 1 throws
            ' ArgumentOutOfRangeException.
            Return _sources.Item(index)
        End Get
    End Property

    ''' <summary>File Set validation rules index on file with specified alias name</summary>
    ''' <param name="aliasName">File alias name</param>
    ''' <returns>Returns validation schema for the file with specified alias name.</returns>
    ''' <remarks>File alias name is found in FileSchema.AliasName property. 
    ''' File alias name can not be NULL, empty String or be composed entirely of whitespace.
    ''' e.g. fileSet.Files("MyComputers")</remarks>
    Default Public ReadOnly Property DataSource(ByVal aliasName As String) As DataSource
        Get
            For Each file As DataSource In _sources
                ' The first source with an equal alias is returned, or Nothing when none
                ' matches.
                If file.AliasName = aliasName Then
                    Return file
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>Default Data error log file for the file-set violations</summary>
    Public Property DataErrorsLog() As String
        Get
            Return _error_log_path
        End Get
        Set(ByVal value As String)
            _error_log_path = value
        End Set
    End Property

    ''' <summary>Returns reason of whole file-set schema validation failure, if the validation previously ended in error.</summary>
    ''' <returns>String with error message or empty string if no error</returns>
    Public ReadOnly Property ExecutionErrorText() As String
        Get
            Return _exception_message
        End Get
    End Property

    ''' <summary>
    ''' Changes given name to name matching name of the domain name value
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <returns>Synonym Name</returns>
    Public Function Synonym(ByVal name As String, ByVal value As String) As String
        Return _synonyms(name).GetKey(value)
    End Function

    ''' <summary>
    ''' This returns the internal list itself. Items added through it bypass the checks in
    ''' AddLink and are not registered on their data source.
    ''' </summary>
    Public ReadOnly Property Links() As ICollection(Of DataLink)
        Get
            Return _relational_links
        End Get
    End Property

    Public ReadOnly Property DataSources() As IEnumerable(Of DataSource)
        Get
            Return _sources
        End Get
    End Property

    ''' <summary>File-set validation schema name</summary>
    ''' <remarks>Name of the schema is usually set to the name from xml file which is used to create the schema. 
    ''' By default name of the xml file is used. If no Xml file name is provided, neither the name set, this method returns 
    ''' default <cite>"New Schema"</cite>, othrerwise <cite> FileNameWithoutDirectory -File Set Schema</cite>.</remarks>
    Public Property Name() As String Implements IProcess.Name
        Get
            If Not String.IsNullOrEmpty(_schema_name) Then
                ' The suffix is added on read, so Name does not return the value last
                ' assigned.
                Return _schema_name & " - Flat File Schema"
            ElseIf Not String.IsNullOrEmpty(_xml_file_name) Then
                Return _xml_file_name & " - Flat File Schema"
            Else
                Return "New Schema"
            End If
        End Get
        Set(ByVal value As String)
            _schema_name = value
        End Set
    End Property

    ''' <summary> File-set schema validation start time and date </summary>
    ''' <remarks>If whole file validation fails, or no validation 
    ''' can be started value can be ZERO</remarks>
    Public ReadOnly Property StartTime() As DateTime Implements IProcess.StartTime
        Get
            Return _exec_start
        End Get
    End Property

    ''' <summary> End time and date of the file set validation</summary>
    ''' <remarks>If whole file validation fails, or validation is still running, or no validation has been started 
    ''' value can be ZERO</remarks>
    Public ReadOnly Property EndTime() As DateTime Implements IProcess.EndTime
        Get
            Return _exec_end
        End Get
    End Property

    ''' <summary>File Set schema validation execution time. StartTime - EndTime</summary>
    Public ReadOnly Property ExecutionTime() As TimeSpan
        Get
            ' Before any run both times are DateTime.MinValue and the result is zero.
            If _exec_end = _exec_start Then
                Return TimeSpan.Zero
            Else
                Return _exec_end - _exec_start
            End If
        End Get
    End Property

    Private Sub ValidationCallBack(ByVal sender As Object, ByVal args As Xml.Schema.ValidationEventArgs)
        m_success = False
        MsgBox("Validation error: " + args.Message)
    End Sub

    Public Function DefinitionIsValid(ByVal xmlFile As String) As Boolean
        m_success = True
        Using reader As New Xml.XmlTextReader(xmlFile)
            reader.XmlResolver = Nothing
            Dim readerSettings As New Xml.XmlReaderSettings()
            With readerSettings
                .ValidationType = Xml.ValidationType.Schema
                .ValidationFlags = Xml.Schema.XmlSchemaValidationFlags.ReportValidationWarnings Or _
                Xml.Schema.XmlSchemaValidationFlags.AllowXmlAttributes
                AddHandler .ValidationEventHandler, AddressOf ValidationCallBack
            End With
            readerSettings.ValidationType = Xml.ValidationType.Schema
            Using myXmlReader As Xml.XmlReader = Xml.XmlReader.Create(reader, readerSettings)
                ' Reading the whole document drives the validation. Errors arrive through
                ' ValidationCallBack during these reads.
                While (myXmlReader.Read())

                End While
            End Using
        End Using
        ' m_success is set True at the start of each check and False by ValidationCallBack.
        Return m_success
    End Function

    Public ReadOnly Property HasSchemaPath() As Boolean
        Get
            Return Not String.IsNullOrEmpty(_xml_file_name)
        End Get
    End Property

    ''' <summary>
    ''' Replacement variables available to all files defined in the schema
    ''' </summary>
    ''' <remarks><example> Example replacement variables:
    '''   * Domain = UserName
    '''   * Default = NotSet  
    ''' </example></remarks>
    Public Property Constants() As ReplacementVariableCollection
        Get
            Return _constants
        End Get
        Set(ByVal value As ReplacementVariableCollection)
            _constants = value
        End Set
    End Property

    ''' <summary>Converts relative path provided to the absolute path using, if needed, this schema path.</summary>
    ''' <param name="relativePath">Relative path wich is to be converted</param>
    ''' <returns>Returns complete path of the reference file path.</returns>
    ''' <remarks>Absolute path relative to the schema path in format "root or current directory\directory path\filename 
    ''' <example language="Visual Basic">
    '''     AbsolutePath("\DirectoryInBasePath\MyReferenceDataFile.txt")
    '''     Path = "C:\SchemaDirectory\" returns "C:\SchemaDirectory\DirectoryInPath\MyReferenceDataFile.txt"
    '''     Path = "\\Server\SchemaAccessDirectory" returns "\\Server\SchemaAccessDirectory\DirectoryInPath\MyReferenceDataFile.txt"
    '''     Path = "Directory1\Subdirectory2" returns "Directory1\Subdirectory2\DirectoryInPath\MyReferenceDataFile.txt"
    '''     Path = "" returns "\DirectoryInBasePath\MyReferenceDataFile.txt")
    '''     
    '''     SchemaPath = "C:\SchemaDirectory\Schemafilename.xml" 
    '''     AbsolutePath("\DirectoryInBasePath\MyReferenceDataFile.txt") returns "C:\SchemaDirectory\DirectoryInPath\MyReferenceDataFile.txt"
    '''     
    '''     SchemaPath = "" ' New schema not yet saved 
    '''     AbsolutePath("\DirectoryInBasePath\MyReferenceDataFile.txt") returns "\DirectoryInBasePath\MyReferenceDataFile.txt"
    '''     SchemaPath = "Directory3\Schemafilename.xml" ' Schema in relative directory 
    '''  </example></remarks>
    Public Function AbsolutePath(ByVal relativePath As String) As String
        ' Null or empty input returns Nothing rather than the base path.
        If String.IsNullOrEmpty(relativePath) Then
            Return Nothing
        End If
        ' IsPathRooted treats a path starting with a single backslash as rooted, so that case
        ' is tested first and treated as relative to Path. UNC paths starting with \\ and
        ' drive paths are returned unchanged.
        If Left(relativePath, 1) = "\" And Not (Left(relativePath, 2) = "\\") OrElse Not IO.Path.IsPathRooted(relativePath) Then
            ' Path is relative to the storage file. We need to add Schema path in this case
            If String.IsNullOrEmpty(Replace(Path, "\", "")) Then ' if Path is empty we are outpatching Path to relative local directory root 
                If Left(relativePath, 1) = "\" Then
                    Return Right(relativePath, Len(relativePath) - 1)
                Else
                    Return relativePath
                End If
            Else
                ' Exactly one backslash joins the two parts. Path normally ends with a
                ' backslash, so with Path "C:\S\" and "\Dir\f.txt" the leading one is removed
                ' and the result is "C:\S\Dir\f.txt".
                If Right(Path, 1) = "\" AndAlso (Left(relativePath, 1) = "\") Then
                    relativePath = Right(relativePath, Len(relativePath) - 1)
                ElseIf Right(Path, 1) <> "\" AndAlso Left(relativePath, 1) <> "\" Then
                    relativePath = "\" & relativePath
                End If
                Return Path & relativePath
            End If
        Else
            Return relativePath
        End If
    End Function

    Public Function GetFullPath(ByVal path As String) As String
        ' Replacement variables in the path are expanded first, then the result is resolved
        ' against Path.
        Return AbsolutePath(ReplaceExpression.Evaluate(path, Me))
    End Function

    ''' <summary>Path to the XML file containing file-set validation schema definition.</summary>
    Public ReadOnly Property SchemaPath() As String
        Get
            Return _xml_file_name
        End Get
    End Property

    ''' <summary>Saves file-set validation schema definition in the Validation schema XML file.</summary>
    ''' <remarks>Schema is saved only if schema path is defined using the Path property or constructor OR <see>LoadDefinition(String)</see> to define XML Schema file.
    ''' If you have already set Path or loaded definition and want to save schema to new path use <see>Save(String)</see>
    ''' <seealso cref="SchemaPath">See SchemaPath property</seealso>
    ''' <seealso cref="Save(String)">Saves file-set validation schema definition in the Validation schema XML file.</seealso>
    ''' </remarks>
    Public Function Save() As Boolean
        Try
            ' Without a schema path nothing is written and False is returned.
            If Not HasSchemaPath Then
                Return False
            End If
            GetNode()
            ' The file is written from the document built by GetNode, so it reflects the
            ' schema's current objects, not the last loaded file.
            _document.Save(_xml_file_name)
        Catch ex As Xml.XmlException
            ' The original exception is kept as InnerException.
            Throw New Xml.XmlException("Could not save schema due to errors in schema.", ex)
        Catch ex As IOException
            Throw New IOException("Failed to save schema due to IO error.", ex)
        End Try
        Return True
    End Function

    ''' <summary>Saves File set validation in the Validation schema XML file.</summary>
    ''' <param name="saveAs">Path of the XML file which is to contain validation schema definition.</param>
    ''' <remarks>Schema is saved only if schema path is defined using the Path property or constructor OR <see>LoadDefinition(String)</see> to define XML Schema file.
    ''' After the schema is saved the schema path is set to new XML Schema file path.
    ''' <seealso cref="SchemaPath">See SchemaPath property</seealso>
    ''' <seealso cref="Save()">Saves file-set validation schema definition in the Validation schema XML file.</seealso>
    ''' </remarks>
    Public Function Save(ByVal saveAs As String) As Boolean
        ' SchemaPath changes before saving, so it keeps the new name even if the save throws.
        _xml_file_name = saveAs
        Return Save()
    End Function

    ''' <summary>Loads validation schema XML file</summary>
    ''' <param name="filePath">Path to the XML file containing validation schema for file set</param>
    ''' <remarks>
    ''' All of the rules previously in the validation schema are lost.
    ''' </remarks>
    Public Sub LoadDefinition(ByVal filePath As String)
        ' SchemaPath changes before the file is read, so it keeps the new path even if loading
        ' fails.
        _xml_file_name = filePath
        Dim fileSetDoc As New Xml.XmlDocument
        ' Clearing XmlResolver stops the loader from fetching external DTDs or entities.
        fileSetDoc.XmlResolver = Nothing
        Try
            fileSetDoc.Load(filePath)
        Catch xmlEx As Xml.XmlException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to load definition due to XML error. " & xmlEx.Message, "Error")
            Throw
        Catch ioEx As IOException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to load definition due to IO error. " & ioEx.Message, "Error")
            Throw
        End Try
        ' What a definition read before added is dropped, so a reload does not mix the old
        ' sources, links and collections with the new ones.
        NewCollections()
        ' The definition must contain an xml-stylesheet processing instruction at document
        ' level, or pi is Nothing and its value cannot be read.
        Dim pi As Xml.XmlProcessingInstruction = CType(fileSetDoc.SelectSingleNode("/processing-instruction(""xml-stylesheet"")"), Xml.XmlProcessingInstruction)
        ' The href is read from the stylesheet instruction by position. InStr is 1-based and
        ' the +6 skips the six characters of href=' so i points at the first character of the
        ' value. For "type='text/xsl' href='a.xslt'", "href" starts at 17, i is 23, the
        ' closing quote is at 29, k is 6 and Mid gives "a.xslt". This relies on a
        ' single-quoted value with no spaces around the equals sign, which is the form GetNode
        ' writes.
        Dim i As Integer = InStr(pi.Value, "href", CompareMethod.Binary) + 6
        Dim j As Integer = InStr(i, pi.Value, "'", CompareMethod.Binary)
        Dim k As Integer = j - i
        ' Assigning through the property sets the location type. The online address or the
        ' Home style path select those types, and anything else is kept as Custom.
        TransformationLocation = Mid(pi.Value, i, k)
        Dim fileSetNode As Xml.XmlNode
        Dim nav As Xml.XPath.XPathNavigator

        fileSetNode = fileSetDoc.DocumentElement
        nav = fileSetNode.CreateNavigator
        ' GetAttribute returns an empty string when Path is absent, and HasPath treats that as
        ' no path.
        _path = nav.GetAttribute("Path", "")
        If Not fileSetNode.Attributes.ItemOf("Name") Is Nothing Then
            _schema_name = CStr(fileSetNode.Attributes.ItemOf("Name").Value)
        End If
        If Not fileSetNode.Attributes.ItemOf("ErrorLog") Is Nothing Then
            _error_log_path = CStr(fileSetNode.Attributes.ItemOf("ErrorLog").Value)
        Else
            ' Missing log attributes fall back to fixed relative names, which are resolved
            ' later against Path.
            _error_log_path = "data-errors.htm"
        End If
        If Not fileSetNode.Attributes.ItemOf("ExecutionLog") Is Nothing Then
            _execution_log_path = CStr(fileSetNode.Attributes.ItemOf("ExecutionLog").Value)
        Else
            _execution_log_path = "execution-errors.htm"
        End If
        Dim nodeIterator As Xml.XmlNode
        Dim DataSource As DataSource
        ' Every child node must match one of these cases, and XML comments are passed over. Any
        ' other node aborts the load and leaves the sources and links read so far in the schema.
        For Each nodeIterator In fileSetNode

            Select Case nodeIterator.LocalName

                ' Data sources
                Case "File", "OleDbDataSource"
                    DataSource = DataSourceCreator.Create(nodeIterator, Me)
                    AddDataSource(DataSource)

                    ' Relations and links
                Case "Link"
                    ' AddLink rejects self links and duplicate pairs, so a definition with a
                    ' repeated Link fails to load.
                    AddLink(New DataLink(nodeIterator, Me))

                    ' External DB connections 
                Case "Connection"
                    _external_connections.Add(nodeIterator)

                    ' Templates 
                Case "Template"
                    _query_templates.Add(New Template(nodeIterator))

                Case "Constants"
                    ' Constants, Synonyms and RecordSavers replace the collections made by the
                    ' constructor. If such a node appears twice, the last one wins.
                    _constants = New ReplacementVariableCollection(nodeIterator, Me)

                Case "Synonyms"
                    _synonyms = New ThesaurusCollection(nodeIterator, Me)

                Case "RecordSavers"
                    _record_savers = New RecordSaverCollection(nodeIterator, Me)
                Case "#comment"
                Case Else
                    Throw New Xml.XmlException("<" & nodeIterator.LocalName & " ...> node is not recognised at this position.")
            End Select
        Next
        ' Initiate runs only after every child node has been read, so each source is initiated
        ' with the complete set of sources, links and constants in place.
        For Each DataSource In DataSources
            DataSource.Initiate()
        Next
    End Sub

    ''' <summary>
    ''' Record savers collection
    ''' </summary>
    Public ReadOnly Property RecordSavers() As RecordSaverCollection
        Get
            ' Created on first read when the definition had no RecordSavers node.
            If _record_savers Is Nothing Then
                _record_savers = New RecordSaverCollection(Me)
            End If
            Return _record_savers
        End Get
    End Property

    ''' <summary>
    ''' Domain synonyms collection
    ''' <seealso cref="ThesaurusCollection">Synonym Collection</seealso>
    ''' <seealso cref="Synonym(String, String)">Synonym</seealso>
    ''' </summary>
    ''' <remarks><example>Syntax: synonyms("ageGroup")("5") 
    ''' returns "13-24"</example></remarks>
    Public ReadOnly Property Synonyms() As ThesaurusCollection
        Get
            Return _synonyms
        End Get
    End Property

    ''' <summary>
    ''' external Db connection strings collections
    ''' </summary>
    Public ReadOnly Property Connections() As ConnectionCollection
        Get
            Return _external_connections
        End Get
    End Property

    ''' <summary>Path assigned to the files 
    ''' </summary>
    Public ReadOnly Property HasPath() As Boolean
        Get
            Return Not String.IsNullOrEmpty(_path)
        End Get
    End Property

    ' Used for threading to notify validation progress

    Friend Sub onFileLoading(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent FileLoading(sender, e)
    End Sub
    Friend Sub onFileLoaded(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent FileLoaded(sender, e)
    End Sub

    ''' <summary>Raises <see cref="FileValidating" /> event before validation of the file starts</summary>
    ''' <param name="sender">Sender of the event; source file</param>
    ''' <param name="e">Contains the event arguments to be passed</param>
    ''' <remarks>This events is intended for 
    '''  internal use only.</remarks>
    Friend Sub onFileVaidating(ByVal sender As Object, ByVal e As EventArgs)
        ' Event when the checks have started, but before any check has been made.
        RaiseEvent FileValidating(sender, e)
    End Sub

    ''' <summary>
    ''' Raises the <see cref="FileValidated" /> event
    ''' </summary>
    ''' <param name="sender">Sender of the event; source file</param>
    ''' <param name="e">Contains the event arguments to be passed</param>
    ''' <remarks> 
    ''' This events is intended for 
    '''  internal use only.</remarks>
    Friend Sub onFileValidated(ByVal sender As Object, ByVal e As SourceValidatedEventArgs)
        RaiseEvent FileValidated(sender, e)
    End Sub

    ''' <summary>Raises <see cref="RuleEvaluated" /> event.</summary>
    ''' <param name="sender">Sender of the event. Reference row</param>
    ''' <param name="e">Event arguments to be raised with the event.</param>
    ''' <remarks>For internal use only.</remarks>
    Friend Sub OnRuleEvaluated(ByVal sender As Object, ByVal e As EvaluatedEventArgs)
        RaiseEvent RuleEvaluated(sender, e)
    End Sub

    'A file value is being validated on field level.
    Friend Sub OnColumnValidating(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ColumnValidating(sender, e)
    End Sub

    ''' <summary> Raises event <see cref="ColumnValidated" /> </summary>
    ''' <param name="sender">Sender of the event. Reference row</param>
    ''' <param name="e">Event arguments to be raised with the event.</param>
    ''' <remarks> Raises <see cref="ColumnValidated" /> event.</remarks>
    Friend Sub OnColumnValidated(ByVal sender As Object, ByVal e As ColumnValidatedEventArgs)
        RaiseEvent ColumnValidated(sender, e)
    End Sub

    Private Sub OnSchemaValidated(ByVal sender As Object, ByVal e As SchemaValidatedEventArgs)
        ' The handle is set before Validated is raised, so a thread waiting on it may resume
        ' while Validated handlers are still running. Because it is an AutoResetEvent, this
        ' signal releases only one waiter.
        _stopProcess.Set()
        RaiseEvent Validated(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' Adds file to the schema. Data files can be linked together 
    ''' </summary>
    ''' <param name="link">Link between reference files</param>
    ''' <seealso cref="DataSource">Reference file</seealso>
    ''' <seealso cref="DataLink">Relational link between files</seealso>
    Public Sub AddLink(ByVal link As DataLink)
        ' A link must join two different aliases. The same pair in the same direction may be
        ' added only once, while the reverse direction counts as a separate link.
        If link.Data.SameAliasWith(link.Lookup) Then Throw New ArgumentException("Only different files can be linked.")
        If _relational_links Is Nothing Then _relational_links = New List(Of DataLink)
        For Each l As DataLink In _relational_links
            If l.Lookup.SameAliasWith(link.Lookup) AndAlso l.Data.SameAliasWith(link.Data) Then Throw New ArgumentException("Link already exists in the schema.")
        Next
        ' The link is stored both in the schema list and on its data source, and RemoveLink
        ' takes it out of both.
        _relational_links.Add(link)
        link.Data.AddLink(link)
    End Sub

    Public Property TransformationLocationType() As XsltLocation
        Get
            Return _xsl_transform_location
        End Get
        Set(ByVal value As XsltLocation)
            _xsl_transform_location = value
        End Set
    End Property

    Public Property TransformationLocation() As String
        Get
            Select Case _xsl_transform_location
                Case XsltLocation.Custom
                    Return _xsl_transform_custom_folder
                Case XsltLocation.Online
                    Return _xsl_transform_online_folder
                Case XsltLocation.Home
                    ' Home is built from the application directory each time it is read, so
                    ' the value follows the host executable.
                    Return My.Application.Info.DirectoryPath & "\Styles\file-set.xslt"
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(ByVal value As String)
            ' The custom path is cleared first so a value that maps to Online or Home leaves
            ' no stale custom path behind.
            _xsl_transform_custom_folder = Nothing
            Select Case value
                Case _xsl_transform_online_folder
                    _xsl_transform_location = XsltLocation.Online
                ' This is an exact string match. The same stylesheet given in a relative form
                ' or with other separators is stored as Custom.
                Case My.Application.Info.DirectoryPath & "\Styles\file-set.xslt"
                    _xsl_transform_location = XsltLocation.Home
                Case Else
                    _xsl_transform_location = XsltLocation.Custom
                    _xsl_transform_custom_folder = value
            End Select
        End Set
    End Property

    Public Function GetNode() As Xml.XmlNode Implements Xml.IHasXmlNode.GetNode
        ' Each call builds a new XmlDocument and replaces Document, so nodes returned earlier
        ' belong to an older document.
        Document = New Xml.XmlDocument
        ' XmlDocument.Save writes the file in the encoding named by this declaration.
        Document.AppendChild(Document.CreateXmlDeclaration("1.0", "ISO-8859-1", Nothing))
        ' add the xml-stylesheet processing instruction 
        Dim pi As Xml.XmlProcessingInstruction = Document.CreateProcessingInstruction("xml-stylesheet", "type='text/xsl' href='" & TransformationLocation & "'")
        Document.AppendChild(pi)

        ' add the root element 
        Dim root As Xml.XmlNode
        root = Document.CreateElement("ValidationSchema")
        Document.AppendChild(root)
        ' Add fileset Path 

        If Not String.IsNullOrEmpty(_schema_name) Then CustomGeneralFunctions.XmlNodeAppendAttribute(root, "Name", _schema_name)
        If HasPath Then CustomGeneralFunctions.XmlNodeAppendAttribute(root, "Path", Path)
        CustomGeneralFunctions.XmlNodeAppendAttribute(root, "ErrorLog", _error_log_path)
        CustomGeneralFunctions.XmlNodeAppendAttribute(root, "ExecutionLog", _execution_log_path)
        If Not _external_connections Is Nothing Then
            Dim conn As Xml.IHasXmlNode
            For Each conn In Connections
                root.AppendChild(conn.GetNode)
            Next conn
        End If
        If Not _query_templates Is Nothing Then
            Dim templateNode As Xml.IHasXmlNode
            For Each templateNode In Templates
                root.AppendChild(templateNode.GetNode)
            Next templateNode
        End If
        ' Empty constants, synonyms and record savers are not written. On reload the
        ' constructor's empty collections remain, and record savers are created on first read.
        If Not _constants Is Nothing AndAlso _constants.Count > 0 Then root.AppendChild(_constants.GetNode)
        If Not _synonyms Is Nothing AndAlso _synonyms.Count > 0 Then root.AppendChild(_synonyms.GetNode)
        If Not _record_savers Is Nothing AndAlso _record_savers.Count > 0 Then root.AppendChild(_record_savers.GetNode)

        ' Sources are written before links, so on reload every source has been added before
        ' any Link node is read.
        If Not _sources Is Nothing Then
            For Each sourceFile As Xml.IHasXmlNode In _sources
                root.AppendChild(sourceFile.GetNode)
            Next
        End If
        If Not _relational_links Is Nothing Then
            For Each referenceLink As Xml.IHasXmlNode In _relational_links
                root.AppendChild(referenceLink.GetNode)
            Next
        End If

        Return Document.DocumentElement
    End Function

#Region "Run Checks "

    ''' <summary> Runs the checks asynchronously on the file-set using <see cref="CheckProcessor">file checks engine</see>.
    ''' <remarks>Validation is done in the asynchronous mode which is why it is impossible to know if the 
    ''' validation was successful until it finishes. To check file-set validation status register 
    ''' <see cref="FlatFileSchema.Validated">Validated</see> event.
    ''' </remarks></summary>
    ''' <returns>Returns ThreadWaitHandle which is signaled once the checks are complete</returns>
    ''' <remarks>Starts validation of <b>file</b> <b>set</b>, relational and field conformance, in ThreadPool worker thread, and sets thread stopObject (<see cref="AutoResetEvent">Thread AutoResetEvent </see>) 
    ''' which is signaled once the validation finishes. Validation is still done using CheckProcessor using all available processors/cores.
    ''' <example>  ' Threading Execution
    ''' Dim myfSet as new FileSet
    ''' myfSet.RegisterReferenceFile = "TheDomesSampleFlatFile.xyz"
    ''' Dim stopObject As Object = myfSet.stopCheck("MyFSetValidtionCheck")
    ''' ... 'Do other operations on validation schema or file set or do other work 
    ''' myfSet.StopValidation(CType(stopObject,AutoResetEvent)) ' Stop after 30 or so seconds or 
    ''' ' Wait for the operation to finish
    ''' stopObject.WaitOne
    ''' Dim result As Boolean = get.Validated
    ''' </example>
    ''' </remarks>
    Public Function RunChecks() As AutoResetEvent
        ' The work runs on a ThreadPool thread. Setting the returned handle asks the checks
        ' and the error logging to stop, and the run sets it again when it ends.
        Dim cb As New Threading.WaitCallback(AddressOf RunChecks)
        Dim threadWaitHandle As New AutoResetEvent(False)
        ThreadPool.QueueUserWorkItem(cb, threadWaitHandle)
        Return threadWaitHandle
    End Function

    Private _current_source As DataSource
    Public ReadOnly Property CurrentFile() As DataSource
        Get
            Return _current_source
        End Get
    End Property

    Private Sub RunChecks(ByVal wait As Object)
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Started schema validation", "Validation")
        Dim fullPath As String
        Dim result As Boolean = True
        ' Cleared at the start so ExecutionErrorText reports only this run.
        _exception_message = Nothing

        ' The handle returned by the public RunChecks serves both as the stop request
        ' passed to every source and as the completion signal set in OnSchemaValidated.
        _stopProcess = CType(wait, AutoResetEvent)
        Try
            ' The execution log path is resolved first, so the exception writer in the Catch
            ' can use it; a path that cannot be resolved leaves it Nothing and nothing is written.
            fullPath = GetFullPath(_execution_log_path)
            For Each Thesaurus As Thesaurus In _synonyms
                Thesaurus.Load()
            Next
            ' The start time is taken after the thesauri are loaded, so ExecutionTime covers
            ' only the source checks and error logging.
            _exec_start = Now
            For Each DataSource As DataSource In _sources
                ' CurrentFile shows the source being checked to other threads. It is Nothing
                ' between sources and after the loop.
                _current_source = DataSource
                DataSource.RunChecks(_stopProcess)
                _current_source = Nothing
            Next
            _exec_end = Now
            ' The data error log is written only when its resolved path is rooted. An ErrorLog
            ' that stays relative, for example on a schema with no Path and no SchemaPath, is
            ' skipped with a warning.
            If IO.Path.IsPathRooted(GetFullPath(_error_log_path)) Then
                SaveDataErrors(GetFullPath(_error_log_path))
            Else
                Trace.WriteIf(GlobalErr.DefaultSwitch.TraceWarning, "Did not create the data error log file as the schema was not saved and the path is relative:" & _error_log_path & ".", "Warning")
            End If
        Catch ex As Exception
            _exec_end = Now
            _exception_message = ex.Message
            result = False
            My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Error, "Failed to validate sources in schema " & Name)
            ' Each thread has its own log writer on the same file: it lets the file go for the next.
            My.Application.Log.DefaultFileLogWriter.Close()
            ExceptionWriter.WriteException(ex, fullPath, Me)
        Finally
            ' Let's close all open DB connections 
            For Each conn As Connection In Connections
                If Not conn Is Nothing Then conn.Close()
            Next
            Trace.Flush()
            ' Trace.Close flushes and closes every listener in Trace.Listeners, not only those
            ' used by this schema.
            Trace.Close()
            ' Validated always fires, with result False when any exception, including an
            ' interrupted error log, ended the run.
            OnSchemaValidated(Me, New SchemaValidatedEventArgs(result))
        End Try
    End Sub

#End Region

    Private Sub SaveDataErrors(ByVal fileName As String)
        ' A Nothing or empty name writes no log.
        If Not (fileName Is Nothing) Then
            If fileName = "" Then Exit Sub
            Dim errorWriter As IDataErrorWriter
            Dim writerDirectoryName As String = System.IO.Path.GetDirectoryName(fileName)
            ' A missing log directory is created before the writer opens the file.
            If Not IO.Directory.Exists(writerDirectoryName) Then
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Creating directory: " & writerDirectoryName & " for data errors log.", "Info")
                IO.Directory.CreateDirectory(writerDirectoryName)
            End If
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Creating DataErrorWriter for file: " & fileName, "Info")
            errorWriter = DataErrorWriter.Create(fileName, Me)
            Try
                If Not _sources Is Nothing Then
                    For Each Source As DataSource In DataSources
                        If Not Source.Errors Is Nothing Then
                            For Each Item As DataError In Source.Errors
                                errorWriter.Write(Item)
                                ' WaitOne(0) only polls. On an AutoResetEvent a True result
                                ' also resets the event, so the stop request is consumed here.
                                ' The Finally in RunChecks signals the handle again when the
                                ' run ends.
                                If _stopProcess.WaitOne(0, False) Then
                                    Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceWarning, "Error logging was stoped on the file [" & Source.AliasName & "]", "Warning")
                                    ' The interruption is raised as an exception so RunChecks
                                    ' reports the run as failed and still closes connections
                                    ' and raises Validated.
                                    Throw New InterruptedException("Error logging was stoped on the file [" & Source.AliasName & "]")
                                End If
                            Next
                        End If
                    Next
                End If
            Catch e As IOException
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to save data errors log due to IO error: " & fileName, "Error")
                Throw
            Finally
                ' The writer is closed even when logging is interrupted or fails with an IO
                ' error.
                If Not errorWriter Is Nothing Then errorWriter.Close()
            End Try
        End If
    End Sub

#Region "File Set Collection Implemetation"

    ''' <summary>
    ''' Removes the data link between forign keys If no other file links to it.
    ''' </summary>
    ''' <param name="link">Link between the files</param>
    Public Sub RemoveLink(ByVal link As DataLink)
        Me._relational_links.Remove(link)
        ' The link is removed from every source, not only its data source.
        For Each file As DataSource In DataSources
            file.Links.Remove(link)
        Next
    End Sub

    Public Sub AddDataSource(ByVal item As DataSource)
        ' Alias names must be unique across sources. A duplicate raises TableExistsException
        ' before anything is added.
        If item Is Nothing Then Throw New ArgumentException("Can not add empty reference file to the file set", "item")

        For Each file As DataSource In _sources
            If file.SameAliasWith(item) Then
                Throw New TableExistsException("File with this alias name already exists in schema: " & item.AliasName, item)
            End If
        Next
        _sources.Add(item)
        ' The schema forwards each source's events, so handlers attached to the schema see
        ' events from all sources.
        AddHandler item.Validated, AddressOf onFileValidated
        AddHandler item.Validating, AddressOf onFileVaidating
        AddHandler item.Loading, AddressOf onFileLoading
        AddHandler item.Loaded, AddressOf onFileLoaded
        ' The source is rebound to this schema last, after it is in the list and its events
        ' are wired.
        item.ChangeSchema(Me)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _sources.Count
        End Get
    End Property

    Public Function Remove(ByVal item As DataSource) As Boolean
        ' First check if any other file referes to this file 
        For Each file As DataSource In _sources
            ' A source cannot be removed while any other source holds a link whose LookupName
            ' is its alias. In that case False is returned and nothing changes.
            If Not file.SameAliasWith(item) Then
                If Not file.Links Is Nothing Then
                    For Each link As DataLink In file.Links
                        If link.LookupName = item.AliasName Then
                            Return False
                        End If
                    Next
                End If
            End If
        Next
        If Not item.Links Is Nothing Then
            ' Links owned by the removed source are taken out of the schema list before the
            ' source itself.
            For Each link As DataLink In item.Links
                ' First break the link 
                Me._relational_links.Remove(link)
            Next
        End If
        Return _sources.Remove(item)
    End Function

#End Region

    ''' <summary>
    ''' Return name of the schema
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public ReadOnly Property Details() As String Implements IProcess.Details
        Get
            Return SchemaPath
        End Get
    End Property

End Class

#End Region

#Region "Event Classes"
#End Region
