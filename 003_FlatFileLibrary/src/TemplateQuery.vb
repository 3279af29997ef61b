' Represents a query template read from XML. It holds a name, a set of messages keyed by element
' name, and exactly one Source whose From text is the table and whose WhereFields children each
' become a TemplateField. A QueryChecker is described through these fields. GetNode writes the
' checker's conditions into an XML element named after the template. DataRuleMessage picks a
' message by the checker's cardinality and appends the attribute values it uses. The default
' indexer finds a field by its Attribute.
Imports System.Xml
Imports System.Xml.XPath

Public Class TemplateQuery
    ''' <summary>
    ''' VB Collection keyed by the message element's name; a later element with the same name
    ''' replaces the earlier one.
    ''' </summary>
    Private _messages As Collection
    Private _template_fields As TemplateFieldsCollection
    Private _template As Template
    Private _WhereConditions As List(Of FieldCondition)
    ''' <summary>
    ''' Sets only the name and owner. The field collection stays Nothing, so members that enumerate
    ''' fields need the XML constructor.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal tempalte As Template)
        _Name = name
        _template = tempalte
    End Sub

    Public Sub New(ByVal definition As IXPathNavigable, ByVal template As Template)
        _template = template
        _template_fields = New TemplateFieldsCollection
        Dim nav As XPathNavigator = definition.CreateNavigator
        _Name = nav.GetAttribute("Name", "")
        GetMessages(definition)

        Dim sourceNav As XPath.XPathNodeIterator = nav.Select("Source")
        Dim s As XPathNavigator
        Dim templateField As TemplateField

        ' Exactly one Source child is required; none, or more than one, throws XmlException.
        Select Case sourceNav.Count
            Case 1
                sourceNav.MoveNext()
                Dim source As XPathNavigator = sourceNav.Current
                Dim nav2 As XPath.XPathNavigator = source.CreateNavigator
                nav2.MoveToChild("From", "")
                Me._Table = nav2.InnerXml
                ' Every child element of WhereFields, MapField included, becomes a TemplateField
                ' in document order.
                Dim WhereNodes As XPath.XPathNodeIterator = source.Select("WhereFields/*")
                For Each s In WhereNodes
                    templateField = New TemplateField(s, Me)
                    Me._template_fields.Add(templateField)
                Next
            Case 0
                Throw New XmlException("Template: " & _Name & " not found for the template:" & Me.Name)
            Case Else
                Throw New XmlException("Several templates with the same name: " & _Name & " for the template:" & Me.Name)
        End Select
    End Sub


    Public Property WhereConditions() As List(Of FieldCondition)
        Get
            Return _WhereConditions
        End Get
        Set(ByVal value As List(Of FieldCondition))
            _WhereConditions = value
        End Set
    End Property

    ''' <summary>
    ''' Writes only non-map fields that have an Attribute. A field with a Condition adds its checker
    ''' value as an attribute of the template element: template Q, attribute Code and value A1 give
    ''' &lt;Q Code="A1"/&gt;. A field without a Condition adds a Parameter child with its Name. It
    ''' gets a Value when the checker's condition is a value condition, and the operator text when a
    ''' condition exists.
    ''' </summary>
    Friend Function GetNode(ByVal queryCheck As QueryChecker) As System.Xml.XmlNode
        Dim element As Xml.XmlElement = queryCheck.Document.CreateElement(_Name)
        Dim f As FieldCondition
        Dim value As ValueFieldCondition
        Dim n As Xml.XmlElement
        For Each template As TemplateField In _template_fields
            If Not template.Map And Not String.IsNullOrEmpty(template.Attribute) Then
                f = queryCheck.WhereCondition(template.Attribute)
                If template.HasCondition Then
                    value = queryCheck(template.Attribute)
                    If Not value Is Nothing Then CustomGeneralFunctions.XmlNodeAppendAttribute(element, template.Attribute, value.Value)
                Else
                    n = queryCheck.Document.CreateElement("Parameter")
                    CustomGeneralFunctions.XmlNodeAppendAttribute(n, "Name", template.Attribute)
                    ' TypeOf on Nothing is False, so a missing condition writes neither Value nor
                    ' Condition.
                    If TypeOf (f) Is ValueFieldCondition Then
                        CustomGeneralFunctions.XmlNodeAppendAttribute(n, "Value", DirectCast(f, ValueFieldCondition).Value)
                    End If
                    If Not f Is Nothing Then
                        CustomGeneralFunctions.XmlNodeAppendAttribute(n, "Condition", ConditionTypeParser.GetOperatorType(f.Condition))
                    End If
                    element.AppendChild(n)
                End If
            End If
        Next
        Return element
    End Function

    Private Sub GetMessages(ByVal template As IXPathNavigable)
        Dim n As XPath.XPathNavigator = template.CreateNavigator
        ' Created on first use; the Count check skips the key lookup when the collection is empty.
        If Me._messages Is Nothing Then Me._messages = New Collection
        Dim col As XPath.XPathNodeIterator = n.Select("Messages/*")
        Do While col.MoveNext
            n = col.Current
            If Me._messages.Count > 0 AndAlso Me._messages.Contains(n.LocalName) Then _
                    Me._messages.Remove(n.LocalName)
            Me._messages.Add(n.InnerXml, n.LocalName)
        Loop
    End Sub


    ReadOnly Property Fields() As TemplateFieldsCollection
        Get
            Return _template_fields
        End Get
    End Property

    ''' <summary>
    ''' Returns the first field whose Attribute matches, and throws ArgumentException when none
    ''' does.
    ''' </summary>
    Default ReadOnly Property Field(ByVal attributeName As String) As TemplateField
        Get
            For Each s As TemplateField In _template_fields
                If s.Attribute = attributeName Then Return s
            Next
            Throw New ArgumentException("Condition was not found with this attribute name =[" & attributeName & "]", attributeName)
        End Get
    End Property

    Dim _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Dim _Table As String
    Public Property Table() As String
        Get
            Return _Table
        End Get
        Set(ByVal value As String)
            _Table = value
        End Set
    End Property

    ''' <summary>
    ''' A missing message key makes the Collection lookup throw. With an Exists message M and value
    ''' conditions Code=A1 and Kind=B, the result is M(Code=A1, Kind=B). Fields whose condition is
    ''' absent, or is not a value condition, are skipped; when none remain the text ends in ().
    ''' </summary>
    ReadOnly Property DataRuleMessage(ByVal queryRule As QueryChecker) As String
        Get
            Dim s As String
            Select Case queryRule.Cardinality
                Case CardinalityType.Exists
                    s = _messages("Exists")
                Case CardinalityType.Condition
                    s = _messages("Cardinality")
                Case CardinalityType.NotExists
                    s = _messages("NotExists")
                Case Else
                    s = "Wrong type of query rule."
            End Select
            s &= "("
            Dim first As Boolean = True, param As ValueFieldCondition
            For Each tf As TemplateField In _template_fields
                If Not String.IsNullOrEmpty(tf.Attribute) Then
                    param = TryCast(queryRule.WhereCondition(tf.Attribute), ValueFieldCondition)
                    If Not param Is Nothing Then
                        If first Then
                            first = False
                        Else
                            s &= ", "
                        End If
                        s &= tf.Attribute & "=" & param.Value
                    End If
                End If
            Next
            s &= ")"
            Return s
        End Get
    End Property

    ReadOnly Property Template() As Template
        Get
            Return _template
        End Get
    End Property

End Class
