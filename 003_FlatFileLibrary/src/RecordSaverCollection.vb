Imports System.Xml
Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources

''' <summary> Collection of record savers. </summary>
Public Class RecordSaverCollection : Implements ICollection(Of RecordSaver), IHasXmlNode

    ''' <summary> Hash of validators mapped by validator's Alias_Name.</summary>
    ''' <VB6Type>Collection Object</VB6Type>
    Private _recordsSavers As Hashtable

    ''' <summary>
    ''' Schema of the RecordSaverCollection.
    ''' </summary>
    ''' <remarks>
    ''' All Document access should be through Schema.Document
    ''' </remarks>
    Private _schema As FlatFileSchema

    ''' <summary> Schema of the RecordSaverCollection. </summary>
    ''' <returns>
    ''' <para>Schema of the RecordSaverCollection.</para>
    ''' </returns>
    Private ReadOnly Property Schema() As FlatFileSchema
        Get
            Return _schema
        End Get
    End Property

    ''' <summary> Create a new Instance of the Validation Collection. </summary>
    Public Sub New(ByVal schema As FlatFileSchema)
        ' Keys are record saver alias names, compared with UpperComparer.
        _recordsSavers = New Hashtable(New UpperComparer)
        _schema = schema
    End Sub
    ''' <summary> Initialze Validation Collection and Add all children of the
    ''' supplied node. </summary>
    ''' <param name="definition"> XmlNode which children which are to be added. </param>
    ''' <param name="schema"></param>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
        Me.New(schema)
        Dim defNav As XPathNavigator = definition.CreateNavigator()
        Dim nav As XPathNavigator
        Dim navi As XPathNodeIterator = defNav.SelectChildren(XPathNodeType.Element)
        Dim recordSaver As RecordSaver

        For Each nav In navi
            ' Hashtable.Add throws on a duplicate alias. GetAttribute returns an empty string
            ' for a missing Name attribute, so two unnamed savers collide.
            recordSaver = RecordSaver.Create(nav, schema)
            _recordsSavers.Add(recordSaver.AliasName, recordSaver)

        Next

    End Sub

#Region "Implementation of IHasXmlNode, "
    ''' <summary> Add xml definition for this data column. </summary>
    Public Function GetNode() As XmlNode Implements IHasXmlNode.GetNode
        ' Savers are written in hashtable order, not in their original definition order.
        Dim node As XmlNode = Schema.Document.CreateElement("RecordSavers")
        For Each value As IHasXmlNode In Me
            node.AppendChild(value.GetNode())
        Next

        Return node
    End Function


#End Region


    ''' <summary>  Does Validator with this key exists in collection? </summary>
    ''' <param name="name">Name to be checked for existance in the collection. </param>
    ''' <returns>In Progress: Exists</returns>
    Public ReadOnly Property Exists(ByVal name As String) As Boolean
        Get
            Return _recordsSavers.ContainsKey(name)
        End Get
    End Property

    ''' <summary> Access a specific RecordSaver that is in the collection by name</summary>
    ''' <param name="name"> Name to be retrieved/changed. </param>
    ''' <value>
    ''' Record Saver that was inserted Replaced </value>
    ''' <returns> The a validator under a given key value.</returns>
    Public Property Item(ByVal name As String) As RecordSaver

        Get
            ' An unknown name returns Nothing rather than throwing.
            Return DirectCast(_recordsSavers(name), RecordSaver)
        End Get
        Set(ByVal value As RecordSaver)
            ' Adds or replaces the entry under the given key, which need not equal
            ' value.AliasName.
            _recordsSavers(name) = value
        End Set
    End Property

#Region "ICollection Declaration"


    ''' <summary>
    ''' Add record saver to the collection.
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks>
    ''' Change parameter to ValidationClass.Validation
    ''' This object needs implement a function Alias_Name
    ''' </remarks>
    Public Sub Add(ByVal item As RecordSaver) Implements System.Collections.Generic.ICollection(Of RecordSaver).Add
        ' Throws if a saver with the same alias is already present.
        _recordsSavers.Add(item.AliasName, item)
    End Sub

    ''' <summary> Empty the collection. </summary>
    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of RecordSaver).Clear
        _recordsSavers.Clear()
    End Sub

    ''' <summary>
    ''' Checks if collection contains the given value.
    ''' </summary>
    ''' <param name="item">Item to be checked for existance in the collection.</param>
    ''' <returns>Does validator exist in collection based on mulitple criterias.</returns>
    Public Function Contains(ByVal item As RecordSaver) As Boolean Implements System.Collections.Generic.ICollection(Of RecordSaver).Contains
        Return _recordsSavers.ContainsValue(item)
    End Function


    ''' <summary>
    ''' Copy collection to Array started at index in Array.
    ''' </summary>
    ''' <param name="array">Arrary of Record Savers.</param>
    ''' <param name="arrayIndex">Index in destination Array.</param>
    Public Sub CopyTo(ByVal array() As RecordSaver, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of RecordSaver).CopyTo
        ' Values are copied in hashtable order.
        _recordsSavers.Values.CopyTo(array, arrayIndex)
    End Sub

    ''' <summary> Amount of elements in the collection. </summary>
    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of RecordSaver).Count
        Get
            Return _recordsSavers.Count
        End Get
    End Property

    ''' <summary> Is collection read only? </summary>
    ''' <returns>
    ''' <para>Allways returns false.</para>
    ''' </returns>
    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of RecordSaver).IsReadOnly
        Get
            Return False
        End Get
    End Property

    ''' <summary> Remove record Saver Item from this collecyion.  </summary>
    ''' <param name="item">Item to be removed.</param>
    ''' <returns> Always return true if sucessfull.</returns>
    Public Function Remove(ByVal item As RecordSaver) As Boolean Implements System.Collections.Generic.ICollection(Of RecordSaver).Remove
        ' Looks the item up by its current AliasName. If the alias changed after adding, the
        ' entry is not found and False is returned.
        If _recordsSavers.ContainsKey(item.AliasName) Then
            _recordsSavers.Remove(item.AliasName)
            Return True
        End If
        Return False
    End Function

#End Region

    ''' <summary> Returns an enumerator for the validator Collection. </summary>
    ''' <returns> The Enumerator for the validator Collection </returns>
    Public Function GetEnumerator() As IEnumerator(Of RecordSaver) Implements IEnumerable(Of RecordSaver).GetEnumerator
        ' Copies the savers into a list first, so the collection can change while the caller
        ' enumerates.
        Dim key As Object
        Dim list As New List(Of RecordSaver)
        For Each key In _recordsSavers.Keys
            list.Add(DirectCast(_recordsSavers(key), RecordSaver))
        Next
        Return list.GetEnumerator()
    End Function

    ''' <summary>
    ''' This enumerator yields the RecordSaver objects, the same as the generic enumerator.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function


End Class
