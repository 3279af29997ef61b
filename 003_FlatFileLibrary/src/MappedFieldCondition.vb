' A query condition that maps a query field to a column of the data source and always compares for
' equality. Its condition text is "Name = ?", and it adds one positional OleDb parameter per
' command. Before each run, UpdateParameters copies the column's value at the source's current row
' into that parameter. GetNode writes the condition back as a MapField element with Name and Type
' attributes.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath

Public Class MappedFieldCondition
    Inherits FieldCondition

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal fieldName As String, ByVal oper As EnumOperator, _
                   ByVal type As OleDbType)
        MyBase.New(fieldName, oper, type)
        _column = column
    End Sub

    Public Sub New(ByVal template As TemplateField, ByVal owner As QueryChecker, _
                   ByVal column As DataSources.DataColumn)
        MyBase.New(owner, template)
        _column = column
    End Sub

    Public Sub New(ByVal definition As IXPathNavigable, ByVal owner As QueryChecker, _
                   ByVal column As DataSources.DataColumn)
        MyBase.New(definition, owner)
        _column = column
    End Sub

    Friend Overrides Function GetNode() As XmlNode
        ' The element is created from the owner's document, so Owner must be set; the first
        ' constructor leaves it Nothing.
        Dim node As XmlElement = Owner.Document.CreateElement("", "MapField", "")

        Dim nav As XPathNavigator = node.CreateNavigator
        nav.CreateAttribute("", "Name", "", Name)
        nav.CreateAttribute("", "Type", "", TypeToText)

        Return node
    End Function

    Private _column As DataSources.DataColumn

    ''' <summary>
    ''' Keeps the parameter it adds so UpdateParameters can set its value later. AddParameters must
    ''' run first, and a second call replaces the kept reference with the newer parameter.
    ''' </summary>
    Public Overrides Sub AddParameters(ByVal cmd As OleDbCommand)
        _parameter = New OleDbParameter()

        If Size > 0 Then
            _parameter.Size = Size
        End If

        _parameter.OleDbType = FieldType
        cmd.Parameters.Add(_parameter)
    End Sub

    Public Overrides Function ToString() As String
        Return Name & " = " & _column.FullName
    End Function

    Default Public ReadOnly Property Value(ByVal row As Integer) As Object
        Get
            Return _column(row)
        End Get
    End Property

    Public Property Column() As DataSources.DataColumn
        Get
            Return _column
        End Get
        Set(ByVal value As DataSources.DataColumn)
            _column = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed at IsEqual. The setter discards its value, so the base constructor's Condition
    ''' assignment has no effect.
    ''' </summary>
    Public Overrides Property Condition() As EnumOperator
        Get
            Return EnumOperator.IsEqual
        End Get
        Set(ByVal value As EnumOperator)

        End Set
    End Property

    Public Overrides ReadOnly Property FieldConditionType() As FieldConditionType
        Get
            Return FieldConditionType.Mapping
        End Get
    End Property

    Public Overrides ReadOnly Property ConditionText() As String
        Get
            Return Name & " = ?"
        End Get
    End Property

    Friend Overrides ReadOnly Property NeedParameter() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides Sub UpdateParameters()
        ' The row index comes from the owner column's data source, not from this condition's
        ' column. For example, with CurrentRow 5, the parameter takes _column(5).
        _parameter.Value = Column(Owner.Column.DataSource.CurrentRow)
    End Sub

    Friend Overrides Sub Initiate()

    End Sub
    Private _parameter As OleDbParameter
End Class
