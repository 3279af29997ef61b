' Holds the templates of one schema and finds them by name, ignoring case. Add sets each
' template's Owner to this collection, which Template.GetNode needs to reach the schema document.
' Exists and Remove(String) upper-case with the current culture, while the indexer uses the
' invariant culture and returns Nothing for an unknown name.
Imports System.Globalization

Public Class TemplateCollection
    Implements IEnumerable(Of Template)

    Private _templates As List(Of Template)
    Private _owner As FlatFileSchema

    Public ReadOnly Property Schema() As FlatFileSchema
        Get
            Return _owner
        End Get
    End Property

    Public Sub New(ByVal owner As FlatFileSchema)
        _owner = owner
        _templates = New List(Of Template)
    End Sub

    Public Sub Add(ByVal template As Template)
        _templates.Add(template)
        template.Owner = Me
    End Sub

    Public Function Exists(ByVal Name As String) As Boolean
        For Each item As Template In Me
            If item.Name.ToUpper() = Name.ToUpper() Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub Remove(ByVal template As Template)
        _templates.Remove(template)
    End Sub

    Public Sub Remove(ByVal templateName As String)
        Dim item As Template
        For Each item In Me
            If item.Name.ToUpper(CultureInfo.CurrentCulture) = templateName.ToUpper(CultureInfo.CurrentCulture) Then
                ' Returning right after the removal stops the enumeration from advancing over the
                ' changed list, and only the first match is removed.
                Remove(item)
                Return
            End If
        Next
    End Sub

    Default Public ReadOnly Property Template(ByVal name As String) As Template
        Get
            Dim item As Template
            For Each item In _templates
                If item.Name.ToUpper(CultureInfo.InvariantCulture) = name.ToUpper(CultureInfo.InvariantCulture) Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function Count() As Integer
        Return _templates.Count
    End Function

    Public Function GetEnumerator() As IEnumerator(Of Template) Implements IEnumerable(Of Template).GetEnumerator
        Return _templates.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _templates.GetEnumerator()
    End Function
End Class
