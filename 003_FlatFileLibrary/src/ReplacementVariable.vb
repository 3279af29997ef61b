''' <summary>
''' Holds one named constant of a schema as a name and a text value, both changeable after
''' construction. ReplacementVariableCollection stores and serialises these pairs.
''' </summary>
Public Class ReplacementVariable

    Sub New(ByVal name As String, ByVal value As String)

        name_ = name
        value_ = value

    End Sub

#Region "Properties"

    Public Property Name() As String
        Get
            Return name_
        End Get
        Set(ByVal value As String)
            name_ = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return value_
        End Get
        Set(ByVal val As String)
            value_ = val
        End Set
    End Property

#End Region

#Region "Private variables"
    Dim name_ As String

    Dim value_ As String
#End Region

End Class
