' Holds a schema's constants in insertion order. They are read from the Constant children of a
' Constants element, and GetNode writes them back in the same shape. Add rejects duplicate names,
' the default property finds a constant by name, and enumeration walks the underlying list.
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' The collection that stores all constants that can be used within this schema
''' </summary>
''' <remarks></remarks>
Public Class ReplacementVariableCollection
    Implements IEnumerable(Of ReplacementVariable), IHasXmlNode

    Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)

        Me.New(schema)

        Dim navigator As XPathNavigator = definition.CreateNavigator()

        Dim constants As XPathNodeIterator = navigator.SelectChildren("Constant", "")

        Dim name As String

        ' The loop variable reuses navigator. Each Constant element supplies a name and a value,
        ' and a missing attribute reads as an empty string.
        For Each navigator In constants

            name = navigator.GetAttribute("Name", "")

            Dim value As String = navigator.GetAttribute("Value", "")

            Me.Add(New ReplacementVariable(name, value))

        Next

    End Sub

    Sub New(ByVal schema As FlatFileSchema)

        schema_ = schema

    End Sub

    Friend Function GetNode() As XmlNode Implements IHasXmlNode.GetNode

        Dim result As XmlNode

        ' The element is created in the schema's document so it can be appended there.
        result = schema_.Document.CreateElement("Constants")

        Dim constantNode As XmlNode

        For Each constant As ReplacementVariable In constants_

            constantNode = schema_.Document.CreateElement("Constant")

            XmlNodeAppendAttribute(constantNode, "Name", constant.Name)

            XmlNodeAppendAttribute(constantNode, "Value", constant.Value)

            result.AppendChild(constantNode)

        Next

        Return result

    End Function

#Region "Private variables"
    Dim constants_ As List(Of ReplacementVariable) = New List(Of ReplacementVariable)

    Dim schema_ As FlatFileSchema

#End Region

#Region "Brackets collection"

    Public Sub Add(ByVal item As ReplacementVariable)

        For Each constant As ReplacementVariable In constants_

            ' Duplicates are detected by exact, case-sensitive comparison, so "Rate" and "RATE"
            ' can both be added.
            If constant.Name = item.Name Then

                Throw New ArgumentException("All constants must have unique names. Constant name """ & item.Name & """ is duplicated.")

            End If

        Next

        constants_.Add(item)

    End Sub

    Default Public ReadOnly Property Item(ByVal name As String) As ReplacementVariable
        Get
            For Each constant As ReplacementVariable In constants_

                ' Lookup ignores case and surrounding spaces. If "Rate" and "RATE" are both
                ' present, the one added first is returned; Nothing is returned when no name
                ' matches.
                If constant.Name.ToUpper.Trim = name.ToUpper.Trim Then

                    Return constant

                End If

            Next

            Return Nothing

        End Get


    End Property

#End Region

    Public ReadOnly Property Count() As Integer
        Get
            Return constants_.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of FlatFileLibrary.ReplacementVariable) Implements _
            System.Collections.Generic.IEnumerable(Of FlatFileLibrary.ReplacementVariable).GetEnumerator
        Return constants_.GetEnumerator
    End Function

    Function GetEnumerator1() As System.Collections.IEnumerator Implements _
            System.Collections.IEnumerable.GetEnumerator
        Return constants_.GetEnumerator
    End Function

End Class
