''' <summary>
''' Schema-level functions that an [expression] may call: the schema's constants by name and its
''' synonyms. Example: "[Constant(""MinPrice"")]" reads the constant MinPrice.
''' </summary>
Public Class EvaluationFunctions

    Private _schema As FlatFileSchema

    Public Sub New(ByVal schema As FlatFileSchema)
        _schema = schema
    End Sub

    ''' <summary>Value of the schema constant; an unknown name throws ArgumentException.</summary>
    Public Function Constant(ByVal name As String) As String
        Dim variable As ReplacementVariable = _schema.Constants(name)
        If variable Is Nothing Then Throw New ArgumentException("Constant """ & name & """ is not defined.", "name")
        Return variable.Value
    End Function

    Public Function Synonym(ByVal name As String, ByVal value As String) As String
        Return _schema.Synonym(name, value)
    End Function

End Class
