' A query parameter that keeps the text of its definition's Value attribute, or an empty string
' when that attribute is absent.
Imports System.Xml.XPath

Public Class ValueQueryParameter
Inherits QueryParameter

Private _value As String

Friend Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal owner As QueryChecker)
    MyBase.New(definition, owner)
    Dim xmlnav As XPathNavigator = definition.CreateNavigator
    _value = xmlnav.GetAttribute("Value", "")
End Sub

End Class
