' Describes an input control read from an XML definition and builds the lookup query that fills
' it. The constructor reads Type and Caption. When there is a Source child, it also reads the From
' table, the two ValueField entries under SelectFields as key and description columns, and any
' WhereFields ValueField entries as conditions. The SQL indexer turns these into a SELECT with one
' ? per condition. It calls the caller's delegate with each condition's Attribute in the same
' order, so parameters can be added by position.
Imports System.Xml
Imports System.Xml.XPath

Public Class TemplateControl
    Private Enum ControlType As Integer
        ComboBox = 0
        TextBox = 1
        DateTimePicker = 2
    End Enum

    ''' <summary>
    ''' One where condition, taken from the Name, Condition, Attribute and Type attributes of a
    ''' ValueField element; a missing attribute reads as an empty string.
    ''' </summary>
    Private Structure ControlConditionField
        Private _Name As String
        Private _Condition As String
        Private _Attribute As String
        Private _Type As String
        Public Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable)
            Dim nav As XPath.XPathNavigator = definition.CreateNavigator
            Me.Name = nav.GetAttribute("Name", "")
            Condition = nav.GetAttribute("Condition", "")
            Attribute = nav.GetAttribute("Attribute", "")
            Type = nav.GetAttribute("Type", "")
        End Sub
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        Public Property Condition() As String
            Get
                Return _Condition
            End Get
            Set(ByVal value As String)
                _Condition = value
            End Set
        End Property
        Public Property Attribute() As String
            Get
                Return _Attribute
            End Get
            Set(ByVal value As String)
                _Attribute = value
            End Set
        End Property
        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property
    End Structure

    Private _type As ControlType
    Private _where As New List(Of ControlConditionField)
    Private _Caption As String
    Private _KeyField As String
    Private _DescriptionField As String
    Private _FieldTemplate As TemplateField
    Private _HasSource As Boolean

    Private _TableName As String

    ''' <summary>
    ''' Type is parsed case-insensitively into ControlType, so any value other than ComboBox,
    ''' TextBox or DateTimePicker makes Enum.Parse throw.
    ''' </summary>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal fieldTempalte As TemplateField)
        Me._FieldTemplate = fieldTempalte
        Dim nav As XPathNavigator = definition.CreateNavigator
        Me.Type = nav.GetAttribute("Type", "")
        Me._Caption = nav.GetAttribute("Caption", "")
        If nav.MoveToChild("Source", "") Then
            Me.HasSource = True
            ' The clones leave nav on the Source element, so the WhereFields lookup below still
            ' starts from Source.
            Dim sourceNav As XPathNavigator = nav.CreateNavigator
            sourceNav.MoveToChild("From", "")
            Me.TableName = sourceNav.InnerXml
            Dim selectNav As XPathNavigator = nav.CreateNavigator
            If selectNav.MoveToChild("SelectFields", "") Then
                ' The first ValueField names the key column and the next sibling ValueField names
                ' the description column. If there is no second one, MoveToNext leaves the
                ' navigator where it is and the description gets the key's name.
                selectNav.MoveToChild("ValueField", "")
                Me._KeyField = selectNav.GetAttribute("Name", "")
                selectNav.MoveToNext("ValueField", "")
                Me._DescriptionField = selectNav.GetAttribute("Name", "")
            Else
                Throw New XmlException("SelectFields node must be provided if control has Source node.")
            End If

            ' nav now moves onto WhereFields, and only its ValueField children become conditions;
            ' without WhereFields the list stays empty.
            If nav.MoveToChild("WhereFields", "") Then
                Me._where = New List(Of ControlConditionField)
                Dim fields As XPathNodeIterator = nav.SelectChildren("ValueField", "")
                For Each s As XPathNavigator In fields
                    Me._where.Add(New ControlConditionField(s))
                Next
            End If
        Else
            Me.HasSource = False
        End If

    End Sub
    Public Property Type() As String
        Get
            ' Returns the enum's own spelling, so setting "textbox" reads back as "TextBox".
            Return [Enum].GetName(GetType(ControlType), _type)
        End Get
        Set(ByVal value As String)
            _type = [Enum].Parse(GetType(ControlType), value, True)
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property
    Public Property KeyField() As String
        Get
            Return _KeyField
        End Get
        Set(ByVal value As String)
            _KeyField = value
        End Set
    End Property

    Public Property DescriptionField() As String
        Get
            Return _DescriptionField
        End Get
        Set(ByVal value As String)
            _DescriptionField = value
        End Set
    End Property

    Public Property FieldTemplate() As TemplateField
        Get
            Return _FieldTemplate
        End Get
        Set(ByVal value As TemplateField)
            _FieldTemplate = value
        End Set
    End Property

    Public Property HasSource() As Boolean
        Get
            Return _HasSource
        End Get
        Set(ByVal value As Boolean)
            _HasSource = value
        End Set
    End Property
    Public Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property


    ''' <summary>
    ''' Returns Nothing when there is no source. Take key ID, description NAME, table T and one
    ''' condition with Name GROUP_ID, Condition = and Attribute Grp: the result is SELECT ID, NAME
    ''' FROM T WHERE GROUP_ID = ? ORDER BY ID, and the delegate is invoked once with Grp. With no
    ''' conditions the query is ordered by the description column instead. Every read invokes the
    ''' delegate again.
    ''' </summary>
    Default Public ReadOnly Property SQL(ByVal paremeterAdder As ControlWhereConditionAdded) As String
        Get
            If Me.HasSource Then
                Dim query As String = "SELECT "
                query &= Me.KeyField & ", " & Me.DescriptionField
                query &= " FROM " & Me.TableName
                If _where.Count = 0 Then Return query & " ORDER BY " & Me.DescriptionField
                Dim first As Boolean = True
                For Each item As ControlConditionField In _where
                    If first Then
                        first = False
                        query &= " WHERE "
                    Else
                        query &= " AND "
                    End If
                    ' Each condition's Type must name an OleDbType member, in any case, or
                    ' Enum.Parse throws here.
                    Dim type As System.Data.OleDb.OleDbType = [Enum].Parse(GetType(System.Data.OleDb.OleDbType), item.Type, True)
                    query &= item.Name & " " & item.Condition & " ?"
                    paremeterAdder.Invoke(item.Attribute)
                Next
                Return query & " ORDER BY " & Me.KeyField
            End If
            Return Nothing
        End Get
    End Property




End Class
