' Base class for a field used in a query check's condition, holding the field name, OleDb type,
' optional size, optional template and the owning QueryChecker. Subclasses supply the XML node,
' the condition operator and its text, and how OleDb parameters are added to a command and
' refreshed. Constructors fill the shared state from a template, from an explicit name, operator
' and type, or from a definition element. In the element form, the Name attribute gives the name,
' and in the owner form the required Type attribute gives the OleDb type.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath

Partial Public MustInherit Class FieldCondition
    Private _name As String
    Private _type As OleDbType
    ''' <summary>
    ''' -1 means no size was given; MappedFieldCondition sets a parameter size only when Size is
    ''' above zero.
    ''' </summary>
    Private _size As Integer = -1
    Private _Template As TemplateField
    Private _owner As QueryChecker

    Friend MustOverride Function GetNode() As XmlNode

    Public MustOverride Sub AddParameters(ByVal cmd As OleDbCommand)
    Friend MustOverride ReadOnly Property NeedParameter() As Boolean
    Friend MustOverride Sub UpdateParameters()

    Public MustOverride ReadOnly Property FieldConditionType() As FieldConditionType
    Public MustOverride Property Condition() As EnumOperator
    Public MustOverride ReadOnly Property ConditionText() As String

    Protected Sub New(ByVal owner As QueryChecker)
        _owner = owner
    End Sub
    Protected Sub New(ByVal owner As QueryChecker, ByVal template As TemplateField)
        Me.New(owner)
        _Template = template
        Name = template.Name
        FieldType = template.Type
    End Sub
    ''' <summary>
    ''' This form leaves the owner Nothing. It also calls the overridable Condition setter from the
    ''' base constructor, so a subclass's setter runs before that subclass's own constructor body.
    ''' </summary>
    Protected Sub New(ByVal fieldName As String, ByVal condition As EnumOperator, ByVal type As OleDbType)
        _type = type
        Name = fieldName
        Me.Condition = condition
    End Sub

    Public ReadOnly Property Attribute() As String
        Get
            If _Template IsNot Nothing Then
                Return _Template.Attribute
            End If
            Return Nothing
        End Get
    End Property

    Public Sub New(ByVal definition As IXPathNavigable)
        Dim nav As XPathNavigator = definition.CreateNavigator
        Name = nav.GetAttribute("Name", "")
    End Sub

    ''' <summary>
    ''' Takes the type from the template instead of a Type attribute, and leaves the owner unset.
    ''' </summary>
    Protected Sub New(ByVal definition As IXPathNavigable, ByVal template As TemplateField)
        Me.New(definition)
        _Template = template
        FieldType = template.Type
    End Sub

    Protected Sub New(ByVal definition As IXPathNavigable, ByVal owner As QueryChecker)
        Me.New(definition)
        Dim nav As XPathNavigator = definition.CreateNavigator
        Dim s As String = nav.GetAttribute("Type", "")
        If String.IsNullOrEmpty(s) Then
            Throw New XmlException("Type attribute is required in the ValueField element")
        End If

        ' Parsing ignores case, so Type="varchar" and Type="VarChar" both give OleDbType.VarChar.
        ' An unknown name throws ArgumentException.
        FieldType = System.Enum.Parse(GetType(OleDbType), s, True)
        _owner = owner
    End Sub

    Friend Overridable Sub Initiate()

    End Sub

    Public Property Template() As TemplateField
        Get
            Return _Template
        End Get
        Set(ByVal value As TemplateField)
            _Template = value
        End Set
    End Property

    Public Property Owner() As QueryChecker
        Get
            Return _owner
        End Get
        Set(ByVal value As QueryChecker)
            _owner = value
        End Set
    End Property

    Public Property Size() As Integer
        Get
            Return _size
        End Get
        Set(ByVal value As Integer)
            _size = value
        End Set
    End Property

    ''' <summary>
    ''' The enum name of FieldType, for example "Integer" for OleDbType.Integer.
    ''' MappedFieldCondition.GetNode writes it into the Type attribute, where it parses back through
    ''' the case-insensitive Enum.Parse.
    ''' </summary>
    Public ReadOnly Property TypeToText() As String
        Get
            Return System.Enum.GetName(GetType(OleDbType), FieldType)
        End Get
    End Property

    Public Property [FieldType]() As OleDbType
        Get
            Return _type
        End Get
        Set(ByVal value As OleDbType)
            _type = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
End Class
