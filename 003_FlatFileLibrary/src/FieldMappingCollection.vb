Imports System.Xml
Imports System.Xml.XPath
Imports System.Data.OleDb
Imports FlatFileLibrary.DataSources

''' <summary> Collection of FieldMapping objects. </summary>
''' <seealso cref="FlatFileLibrary.FieldMapping"></seealso>
Public Class FieldMappingCollection : Implements IEnumerable(Of FieldMapping)

    ''' <summary> Schema of the FlatFileSchema that this collection of fieldmaps belows. </summary>
    ''' <returns>
    ''' <para>Schema of the FlatFileSchema that this collection of fieldmaps belows.</para>
    ''' </returns>
    Private Property Schema() As FlatFileSchema
        Get
            Return _Schema
        End Get
        Set(ByVal value As FlatFileSchema)
            _Schema = value
        End Set
    End Property
    Private _Schema As FlatFileSchema

    Private Property RecordSaver() As RecordSaver
        Get
            Return Me._RecordSaver
        End Get
        Set(ByVal value As RecordSaver)
            Me._RecordSaver = value
        End Set
    End Property
    Private _RecordSaver As RecordSaver

    Private _fields As List(Of FieldMapping)
    ''' <summary> Create a new instance of FieldMapping class. </summary>
    Public Sub New(ByVal schema As FlatFileSchema, ByVal recordSaver As RecordSaver)
        Me._fields = New List(Of FieldMapping)
        Me._Schema = schema
        Me._RecordSaver = recordSaver
    End Sub

    ''' <summary>
    ''' Every element child becomes a mapping, whatever its element name. Document order sets
    ''' the column and parameter order of the insert.
    ''' </summary>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema, ByVal recordSaver As RecordSaver)
        Me.New(schema, recordSaver)

        Dim nav As XPathNavigator
        Dim navi As XPathNodeIterator

        Dim node As XPathNavigator

        nav = definition.CreateNavigator
        navi = nav.SelectChildren(XPathNodeType.Element)

        For Each node In navi
            Me.Add(New FieldMapping(node))
        Next

    End Sub

    ''' <summary> Access to the Collection within avaialble indexes.</summary>
    ''' <param name="Index"> Index to get or set on.</param>
    ''' <value> New FieldMapping for this record. </value>
    ''' <returns> Field Mapping for the given index. </returns>
    Default Public Property Item(ByVal Index As Integer) As FieldMapping
        Get
            Return Me._fields(Index)
        End Get
        Set(ByVal value As FieldMapping)
            Me._fields(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' No check is made for duplicates. The same column mapped twice appears twice in the
    ''' insert.
    ''' </summary>
    Public Sub Add(ByVal item As FieldMapping)
        Me._fields.Add(item)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of FieldMapping) Implements IEnumerable(Of FieldMapping).GetEnumerator
        Return _fields.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
        Return _fields.GetEnumerator()
    End Function

    ''' <summary> Return definition of this FieldMapping object in as an xml node. </summary>
    ''' <returns> XmlNode that represents definition of this FieldMapping object. </returns>
    Public Function GetNode() As System.Xml.XmlNode
        Dim node As XmlNode
        ' Nodes are created from the schema's document so they can be appended into it.
        node = Schema.Document.CreateElement("Map")
        For Each val As FieldMapping In _fields
            node.AppendChild(val.GetNode(Schema.Document))
        Next
        Return node
    End Function

End Class
