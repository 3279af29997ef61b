Imports System.Xml.XPath

''' <summary>
''' ValueQueryParameter class represents query parameter with defined parameter value.
''' </summary>
Public Class ValueQueryParameter
    Inherits QueryParameter
    Friend Sub New(ByVal definition As IXPathNavigable, ByVal owner As QueryChecker)
        MyBase.New(definition, owner)

        Dim nav As XPathNavigator = definition.CreateNavigator()

        ' A missing Value attribute is stored as an empty string, not Nothing.
        _value = nav.GetAttribute("Value", "")

    End Sub
End Class
