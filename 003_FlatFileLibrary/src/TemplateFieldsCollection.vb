''' <summary>
''' Holds template fields in the order they are added and exposes only Add and enumeration. The
''' generic and non-generic enumerators walk the same list, and only this assembly can create an
''' instance.
''' </summary>
Public Class TemplateFieldsCollection
    Implements IEnumerable(Of TemplateField)

    Private _fields As New List(Of TemplateField)

    Friend Sub New()
    End Sub


    Public Sub Add(ByVal field As TemplateField)
        _fields.Add(field)
    End Sub

    Public Overloads Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of TemplateField) Implements System.Collections.Generic.IEnumerable(Of TemplateField).GetEnumerator
        Return _fields.GetEnumerator
    End Function

    Overloads Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _fields.GetEnumerator
    End Function
End Class
