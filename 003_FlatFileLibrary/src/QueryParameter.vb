' Base for query parameters built from a definition element. The Name attribute gives the name,
' and the required Type attribute, parsed without regard to case, gives the OleDb type.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath

Partial Public Class QueryParameter
    Private _name As String
    Private _owner As QueryChecker

    Protected Sub New(ByVal owner As QueryChecker)
        _owner = owner
    End Sub

    Protected Sub New(ByVal definition As IXPathNavigable, ByVal owner As QueryChecker)
        Me.New(owner)
        Dim nav As XPathNavigator = definition.CreateNavigator
        _name = nav.GetAttribute("Name", "")
        Dim s As String = nav.GetAttribute("Type", "")
        ' A missing or empty Type throws XmlException before any parsing, with a message that
        ' refers to ValueField.
        If String.IsNullOrEmpty(s) Then
            Throw New XmlException("Type attribute is required in the ValueField element")
        End If

        _type = System.Enum.Parse(GetType(OleDbType), s, True)
    End Sub

    Private _type As OleDbType
    Private _size As Integer = -1
End Class
