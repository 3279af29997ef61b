''' <summary>
''' Names one rule-template XML file by its name and path. The file is parsed only when a rule
''' is first looked up through the indexer or RuleTemplates, or when Load is called.
''' </summary>
Public Class Template
    Implements System.Xml.IHasXmlNode
    Private _name As String
    Private _path As String
    Private _owner As TemplateCollection
    ''' <summary>
    ''' Set by Load; the indexer and RuleTemplates call Load on first use while it is False.
    ''' </summary>
    Private _loaded As Boolean
    Private _template_doc As System.Xml.XmlDocument
    Private _rule_templates As List(Of TemplateQuery)

    ''' <summary>
    ''' Reads the Name and Path attributes; a missing attribute leaves an empty string.
    ''' </summary>
    Public Sub New(ByVal xmlDefinition As System.Xml.XPath.IXPathNavigable)
        Me.New()
        Dim xmlData As System.Xml.XPath.XPathNavigator = xmlDefinition.CreateNavigator()
        _name = xmlData.GetAttribute("Name", "")
        _path = xmlData.GetAttribute("Path", "")
    End Sub

    Public Sub New(ByVal name As String, ByVal path As String)
        Me.New()
        _name = name
        _path = path
    End Sub

    Public Sub New()
        _template_doc = New System.Xml.XmlDocument()
        _rule_templates = New List(Of TemplateQuery)
    End Sub

    Public Property Owner() As TemplateCollection
        Get
            Return _owner
        End Get
        Set(ByVal value As TemplateCollection)
            _owner = value
        End Set
    End Property

    ''' <summary>
    ''' Parses the file at Path and adds one TemplateQuery for each child of the root Templates
    ''' element. The list is not cleared first, so calling Load again appends the queries a second
    ''' time.
    ''' </summary>
    Public Sub Load()
        ' With no resolver, the document does not fetch external resources such as DTDs while
        ' loading.
        _template_doc.XmlResolver = Nothing
        _template_doc.Load(_path)
        Dim nodes As System.Xml.XPath.XPathNodeIterator = _template_doc.CreateNavigator().Select("Templates/*")
        Dim node As System.Xml.XPath.XPathNavigator
        For Each node In nodes
            _rule_templates.Add(New TemplateQuery(node, Me))
        Next
        _loaded = True
    End Sub

    ''' <summary>
    ''' Lookup is by exact, case-sensitive name and returns the first match. Unlike
    ''' TemplateCollection's indexer, an unknown name throws ArgumentException instead of returning
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property RuleTemplate(ByVal name As String) As TemplateQuery
        Get
            If Not _loaded Then
                Load()
            End If
            For Each query As TemplateQuery In _rule_templates
                If query.Name = name Then
                    Return query
                End If
            Next
            Throw New ArgumentException("Rule with specified name=[" & name & "] was not found in tempaltes file", "name")
        End Get
    End Property

    Public Property Path() As String
        Get
            Return _path
        End Get
        Set(ByVal value As String)
            _path = value
        End Set
    End Property

    Public ReadOnly Property RuleTemplates() As IEnumerable(Of TemplateQuery)
        Get
            If Not _loaded Then
                Load()
            End If
            Return _rule_templates
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Needs Owner to be set, which TemplateCollection.Add does, because the element is created
    ''' from the owner schema's document.
    ''' </summary>
    Friend Function GetNode() As System.Xml.XmlNode Implements System.Xml.IHasXmlNode.GetNode
        Dim node As System.Xml.XmlNode = _owner.Schema.Document.CreateElement("Template")
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Name", Name)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Path", Path)
        Return node
    End Function
End Class
