''' <summary>
''' Keeps a schema's thesauri in a list, with lookup by name and a round trip through XML. The XML
''' constructor creates one Thesaurus for each direct Synonym child of the definition and passes the
''' schema so each can resolve its file path; no file is loaded here. GetNode writes them back under
''' a Synonyms element created from the schema's document. The collection members forward to the
''' list.
''' </summary>
Public Class ThesaurusCollection
    Implements ICollection(Of Thesaurus), IEnumerable(Of Thesaurus), Xml.IHasXmlNode
#Region "Private fields"
    ''' <summary>
    ''' Kept in insertion order; Add does not check for duplicate names.
    ''' </summary>
    Private _synonyms As List(Of Thesaurus)
    Private _schema As FlatFileSchema
#End Region

#Region "Initialisers"
    Public Sub New(ByVal schema As FlatFileSchema)
        _schema = schema
        _synonyms = New List(Of Thesaurus)
    End Sub

    Friend Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal schema As FlatFileSchema)
        Me.New(schema)

        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator()
        ' Selects only direct children named Synonym with no namespace; deeper or namespaced
        ' elements are ignored.
        Dim synonyms As Xml.XPath.XPathNodeIterator = nav.SelectChildren("Synonym", "")
        Dim synonym As Xml.XPath.XPathNavigator

        For Each synonym In synonyms
            Me._synonyms.Add(New Thesaurus(synonym, schema))
        Next
    End Sub
#End Region

#Region "Public properties"
    Public Default ReadOnly Property Item(ByVal name As String) As Thesaurus
        Get
            ' Compares names in upper case and returns the first match, so with duplicates the
            ' earlier one wins; an unknown name gives Nothing.
            Dim sin As Thesaurus
            For Each sin In _synonyms
                If sin.Name.ToUpper = name.ToUpper Then
                    Return sin
                End If
            Next

            Return Nothing
        End Get
    End Property
#End Region

#Region "Cooperative XML support"
    Friend Function GetNode() As System.Xml.XmlNode
        ' Needs a schema with a document, because every element is created from _schema.Document.
        Dim node As Xml.XmlNode = _schema.Document.CreateElement("Synonyms")
        For Each synonym As Thesaurus In _synonyms
            node.AppendChild(synonym.GetNode(_schema.Document))
        Next

        Return node
    End Function

    ''' <summary>
    ''' Explicit IHasXmlNode implementation that forwards to GetNode.
    ''' </summary>
    Private Function GetThesaurusNode() As System.Xml.XmlNode Implements Xml.IHasXmlNode.GetNode
        Return GetNode()
    End Function
#End Region

#Region "Implementation of the IEnumerable"
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Thesaurus) Implements System.Collections.Generic.IEnumerable(Of Thesaurus).GetEnumerator
        Return _synonyms.GetEnumerator
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _synonyms.GetEnumerator
    End Function
#End Region

#Region "Implementation of the ICollection"

    Public Sub Add(ByVal item As Thesaurus) Implements System.Collections.Generic.ICollection(Of Thesaurus).Add
        _synonyms.Add(item)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of Thesaurus).Clear
        _synonyms.Clear()
    End Sub

    Public Function Contains(ByVal item As Thesaurus) As Boolean Implements System.Collections.Generic.ICollection(Of Thesaurus).Contains
        ' Thesaurus does not override Equals, so Contains and Remove match the same instance, not
        ' another one with an equal name.
        Return _synonyms.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As Thesaurus, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of Thesaurus).CopyTo
        _synonyms.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of Thesaurus).Count
        Get
            Return _synonyms.Count
        End Get
    End Property

    ''' <summary>
    ''' Reports a writable collection: Add, Clear and Remove change the underlying list.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of Thesaurus).IsReadOnly
        Get
            Return False
        End Get
    End Property
    Public Function Remove(ByVal item As Thesaurus) As Boolean Implements System.Collections.Generic.ICollection(Of Thesaurus).Remove
        Return _synonyms.Remove(item)
    End Function
#End Region

End Class
