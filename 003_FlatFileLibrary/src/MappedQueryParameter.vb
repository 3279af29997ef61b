' A query parameter whose Value attribute names a field. The base constructor reads Name and Type,
' and this class keeps Value in _field_name.
Imports System.Data.OleDb
Imports System.Xml.XPath

Public Class MappedQueryParameter
    Inherits QueryParameter

    Private _field_name As String

    Friend Sub New(ByVal definition As IXPathNavigable, ByVal owner As QueryChecker)
        MyBase.New(definition, owner)
        Dim nav As XPathNavigator = definition.CreateNavigator

        _field_name = nav.GetAttribute("Value", "")
    End Sub
End Class
