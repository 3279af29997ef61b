' Creates an attribute through the node's owning document, sets its value and appends it, so the
' node must belong to a document.
Imports System.Xml

Friend Module CustomGeneralFunctions

    Friend Sub XmlNodeAppendAttribute(ByVal node As XmlNode, ByVal name As String, ByVal value As String)

        Dim attribute As XmlAttribute = node.OwnerDocument.CreateAttribute(name)

        attribute.Value = value

        node.Attributes.Append(attribute)

    End Sub

End Module
