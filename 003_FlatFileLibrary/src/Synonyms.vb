''' <summary>
''' Groups equivalent words around one key word, comparing them without regard to case. Each entry
''' may carry a numeric distance in square brackets, which the Synonym constructor strips from the
''' stored text. A key always reports a distance of 1. SynonymGroup makes the first list entry the
''' key, links every later entry to it, and finds entries by text through Synonym.Equals.
''' </summary>
Public Class Synonym

    Property Original As String
    ReadOnly Property Upper As String
        Get
            Return Me.Original.ToUpper
        End Get
    End Property

    Overrides Function ToString() As String
        Return Me.Upper
    End Function

    Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Compares upper-cased text, so a synonym built from "abc" equals the string "ABC" and any
        ' Synonym built from "Abc". Objects of any other type are unequal.
        Dim value As String = TryCast(obj, String)
        If value IsNot Nothing Then
            Return Me.Upper = value.ToUpper
        End If
        Dim modifier As Synonym = TryCast(obj, Synonym)
        If modifier IsNot Nothing Then
            Return Me.Upper = modifier.Upper
        End If
        Return False
    End Function

    Overrides Function GetHashCode() As Integer
        Return Me.Upper.GetHashCode
    End Function

    Property Distance As Double
        Get
            If Me.IsKey Then
                Return 1
            Else
                Return Me._distance
            End If
        End Get
        Set(ByVal value As Double)
            Me._distance = value
        End Set
    End Property
    Private _distance As Double
    ReadOnly Property IsKey As Boolean
        Get
            ' A synonym with no linked key is itself a key, and Key then returns the synonym
            ' itself.
            Return Me._key Is Nothing
        End Get
    End Property
    Property Key As Synonym
        Get
            If Me.IsKey Then
                Return Me
            Else
                Return Me._key
            End If
        End Get
        Set(ByVal value As Synonym)
            Me._key = value
        End Set
    End Property
    Private _key As Synonym
    Public Sub New(ByVal value As String, ByVal key As Synonym)
        Me._key = key
        ' InStr is 1-based while Substring is 0-based. Example: in "kilo[0.5]" the [ is at 5 and
        ' the ] at 9, so Substring(5, 3) reads 0.5 and the text becomes "kilo". Without brackets,
        ' or with a non-numeric value inside them, the text is stored unchanged.
        If InStr(value, "]") > InStr(value, "[") AndAlso Double.TryParse(value.Substring(InStr(value, "["), InStr(value, "]") - InStr(value, "[") - 1), Me._distance) Then
            value = value.Substring(0, InStr(value, "[") - 1)
        End If
        Me.Original = value
    End Sub
End Class

Public Class SynonymGroup

    Private _synonyms As List(Of Synonym)

    ReadOnly Property Synonym(ByVal item As String) As Synonym
        Get
            ' Case-insensitive linear search that returns Nothing when no entry matches.
            For Each s As Synonym In Me._synonyms
                If s.Equals(item) Then Return s
            Next
            Return Nothing
        End Get
    End Property

    Function Key() As String
        Return Me._key.Original
    End Function
    Private _key As Synonym
    Public Sub New(ByVal list As String())
        ' Any empty entry throws, so the key is always the first element of the list.
        If list Is Nothing OrElse list.GetUpperBound(0) < 0 Then Throw New ArgumentException("list of values must not be empty", "list")
        Me._synonyms = New List(Of Synonym)
        Dim first As Boolean = True
        For Each value As String In list
            If Not String.IsNullOrEmpty(value) Then

                If first Then
                    Me._key = New Synonym(value, Nothing)
                    Me._synonyms.Add(Me._key)
                    first = False
                Else
                    Me._synonyms.Add(New Synonym(value, Me._key))
                End If
            Else
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to add empty value in thesaurus.", "Error")
                Throw New ArgumentException("List of synonyms must not contain empty values.", "list")
            End If
        Next
    End Sub
End Class
