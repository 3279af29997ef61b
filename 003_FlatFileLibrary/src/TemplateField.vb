' Describes one field of a query template, read from an XML element. A MapField element is marked
' as a map and keeps no Attribute, Value or Condition; any other element supplies them. Type is
' parsed case-insensitively into an OleDbType. A Control child becomes a TemplateControl that
' points back to this field.
Imports System.Xml.XPath

Public Class TemplateField
    Private _attribute As String
    Private _has_condition As Boolean
    Private _condition As String
    Private _query_template As TemplateQuery
    Private _name As String
    Private _map As Boolean
    Private _Value As String
    Private _Control As TemplateControl
    Private _Type As System.Data.OleDb.OleDbType


    Public Sub New(ByVal definition As IXPathNavigable, ByVal queryTempalte As TemplateQuery)
        _query_template = queryTempalte
        Dim nav As XPathNavigator = definition.CreateNavigator
        With nav
            Me._name = .GetAttribute("Name", "")
            Dim strType As String = .GetAttribute("Type", "")
            Me.Type = [Enum].Parse(GetType(System.Data.OleDb.OleDbType), strType, True)
            ' nav.Name is the element's name, so the element itself decides whether the field is a
            ' map.
            If nav.Name = "MapField" Then
                _map = True
            Else
                Me._attribute = .GetAttribute("Attribute", "")
                Me._Value = .GetAttribute("Value", "")
                Me._condition = .GetAttribute("Condition", "")
            End If

        End With
        ' nav moves onto the Control child here, so the TemplateControl reads that element and not
        ' the field.
        If nav.MoveToChild("Control", "") Then Me._Control = New TemplateControl(nav, Me)

    End Sub

    ReadOnly Property Map() As Boolean
        Get
            Return _map
        End Get
    End Property


    Friend Sub New(ByVal name As String, ByVal attribute As String, ByVal cond As EnumOperator, ByVal value As String)
        Me.Value = value
    End Sub
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property
    ReadOnly Property Attribute() As String
        Get
            Return _attribute
        End Get
    End Property
    ''' <summary>
    ''' True for any non-empty Condition text. TemplateQuery.GetNode uses it to write the value as
    ''' an attribute rather than as a Parameter element.
    ''' </summary>
    ReadOnly Property HasCondition() As Boolean
        Get
            Return Not String.IsNullOrEmpty(_condition)
        End Get
    End Property
    Public Property Condition() As String
        Get
            Return _condition
        End Get
        Set(ByVal value As String)
            _condition = value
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

    Public Property Control() As TemplateControl
        Get
            Return _Control
        End Get
        Set(ByVal value As TemplateControl)
            _Control = value
        End Set
    End Property

    ''' <summary>
    ''' Copied into a ValueFieldCondition's FieldType, and from there into its OleDbParameter type,
    ''' when that condition is built from this field.
    ''' </summary>
    Public Property Type() As System.Data.OleDb.OleDbType
        Get
            Return Me._Type
        End Get
        Set(ByVal value As System.Data.OleDb.OleDbType)
            Me._Type = value
        End Set
    End Property

End Class
