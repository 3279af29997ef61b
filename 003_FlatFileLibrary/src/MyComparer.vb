''' <summary>
''' String comparer where one marker value can match anything and another can never be equal. The
''' constructor picks one of four comparison routines by which markers are non-Nothing, and both
''' Compare and Equals go through that choice.
''' </summary>
Class MyComparer
    Inherits StringComparer
    Private _any_value As String
    Private _null_value As String
    Private _ignore_case As Boolean = False

    Private Delegate Function StringEqualFunction(ByVal x As String, ByVal y As String) As Integer
    Private _method As StringEqualFunction
    Public Sub New(ByVal anyValue As String, ByVal nullValue As String, ByVal ignoreCase As Boolean)
        _any_value = anyValue
        _null_value = nullValue
        If Not _any_value Is Nothing Then
            If Not _null_value Is Nothing Then
                _method = AddressOf CompareWithBothAnyAndNullValue
            Else
                _method = AddressOf CompareWithAnyValue
            End If
        Else
            If Not _null_value Is Nothing Then
                _method = AddressOf CompareWithNullValue
            Else
                _method = AddressOf CompareSimple
            End If
        End If
        ' Set after the routine is chosen, but every routine reads it at call time, so this order
        ' does not matter.
        _ignore_case = ignoreCase
    End Sub

    ''' <summary>
    ''' The any-marker is checked first, so comparing the any-marker with the null-marker gives 0.
    ''' Otherwise either side being the null-marker gives -1, whichever side it is on.
    ''' </summary>
    Public Function CompareWithBothAnyAndNullValue(ByVal x As String, ByVal y As String) As Integer
        If x = _any_value OrElse y = _any_value Then Return 0
        If x = _null_value OrElse y = _null_value Then Return -1
        Return String.Compare(x, y, _ignore_case)
    End Function

    Public Function CompareWithAnyValue(ByVal x As String, ByVal y As String) As Integer
        If x = _any_value OrElse y = _any_value Then Return 0
        Return String.Compare(x, y, _ignore_case)
    End Function

    Public Function CompareWithNullValue(ByVal x As String, ByVal y As String) As Integer
        If x = _null_value OrElse y = _null_value Then Return -1
        Return String.Compare(x, y, _ignore_case)
    End Function

    Public Function CompareSimple(ByVal x As String, ByVal y As String) As Integer
        Return String.Compare(x, y, _ignore_case)
    End Function

    Overrides Function Compare(ByVal x As String, ByVal y As String) As Integer
        Return _method(x, y)
    End Function

    ''' <summary>
    ''' Follows Compare, so with any-marker "*" Equals("*", "abc") is True.
    ''' </summary>
    Overrides Function Equals(ByVal x As String, ByVal y As String) As Boolean
        Return Compare(x, y) = 0
    End Function


    Overrides Function GetHashCode(ByVal obj As String) As Integer
        Return MyBase.GetHashCode()
    End Function



End Class
