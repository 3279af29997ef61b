' Evaluates a comparison between a first string value and a benchmark that is either a single
' string or a list of strings. The operator decides the form: IsIn and IsBetween split the
' benchmark into an array, IsNull and IsNotNull store none, and every other operator keeps the
' text. The constructor and the SecondValue setter keep at most one of the two fields set. The
' Evaluate overrides read these fields, and SecondValue turns a list back into comma-joined text.
Imports FlatFileLibrary.Condition
Imports FlatFileLibrary.DetailsConditionException
Imports System.Text.RegularExpressions

Public Class StringCondition
    Inherits FlatFileLibrary.Condition

#Region "Private fields"

    Dim val1 As String

    Dim val2 As String

    Dim val2_arr() As String

#End Region

    Public Sub New(ByVal value As String, ByVal condition As FlatFileLibrary.EnumOperator)

        Select Case condition

            Case EnumOperator.IsIn, EnumOperator.IsBetween

                Me.val2_arr = CStringArray(value)

                Me.val2 = Nothing

            Case EnumOperator.IsNull, EnumOperator.IsNotNull

                Me.val2 = Nothing

                Me.val2_arr = Nothing

            Case Else

                Me.val2 = value

                Me.val2_arr = Nothing

        End Select

        If Not val2_arr Is Nothing Then

            ' Passes the number of benchmark values for checking: the list length, 1 for a plain
            ' non-empty value, or 0 for an empty one.
            CheckConditionDetails(condition, UBound(val2_arr) + 1)

        ElseIf Not String.IsNullOrEmpty(value) Then

            CheckConditionDetails(condition, 1)

        Else

            CheckConditionDetails(condition, 0)

        End If

        Me.ConditionOperator = condition

    End Sub

    ''' <summary>
    ''' Sets only the list and leaves the operator unset.
    ''' </summary>
    Public Sub New(ByVal value As String())

        Me.val2_arr = value

    End Sub

#Region "Opertaions"

    Public Overrides Property SecondValue() As String
        Get
            If val2_arr Is Nothing Then
                Return Me.val2
            Else        'Otherwise, return the array converted into text line delimited by commas
                Dim result As String = ""

                Dim first As Boolean = True

                Dim item As String

                For Each item In val2_arr

                    If first Then
                        first = False
                    Else
                        ' Items are joined with a comma, and an item with a leading or trailing
                        ' space is wrapped in double quotes, so {"a", " b"} becomes a," b".
                        result &= ","
                    End If

                    If item Like " *" OrElse item Like "* " Then

                        item = """" & item & """"

                    End If

                    result &= item

                Next

                Return result

            End If
        End Get
        Set(ByVal value As String)

            ' Reads ConditionType, so the operator must be set before the value is assigned.
            If String.IsNullOrEmpty(value) Then

                Select Case ConditionType

                    Case EnumOperator.IsEqual, EnumOperator.NotEquals, EnumOperator.IsNull, EnumOperator.IsNotNull

                        ' Acceptable - no benchmark value required

                    Case Else
                        Throw New DetailsConditionException("Benchmark value in the condition can only be blank for certain operator types.", value, ConditionType)

                End Select

            End If

            ' IsIn and IsBetween keep the value as a list. The other field is
            ' cleared so only one form is ever set.
            If ConditionType = EnumOperator.IsIn OrElse ConditionType = EnumOperator.IsBetween Then

                val2_arr = CStringArray(value)

                val2 = Nothing

            Else

                val2 = value

                val2_arr = Nothing

            End If

        End Set
    End Property

    Public Overrides Property FirstValue() As String
        Get
            Return val1
        End Get
        Set(ByVal value As String)

            val1 = value

            ' Keeps the base empty-value flag in step with the first value.
            IsEmptyValue = String.IsNullOrEmpty(value)

        End Set
    End Property

    Public Shared Function ContainsDelimiter(ByVal value As String) As Boolean

        If String.IsNullOrEmpty(value) Then Return False

        Dim delimiter As String = My.Settings.ConditionArrayDelimiter

        If InStr(value, delimiter) > 0 Then Return True

        Return False

    End Function

    Public Shared Function CStringArray(ByVal value As String) As String()

        Dim qualifier As String = My.Settings.ConditionArrayQualifier

        Dim delimiter As String = My.Settings.ConditionArrayDelimiter

        Dim tempString As String = ""

        Dim result() As String

        result = Split(value, delimiter)

        Dim i As Integer

        ' Only a value that contains the delimiter is split, trimmed and unquoted; a single value
        ' is returned unchanged in a one-item array. With a comma delimiter and a double-quote
        ' qualifier, a, "b c" gives "a" and "b c".
        If result.Length > 1 Then

            For i = 0 To result.Length - 1
                tempString = Trim(result(i))

                ' One character is cut from each end, which assumes a one-character qualifier.
                If tempString Like qualifier & "*" & qualifier Then _
                   tempString = tempString.Substring(1, tempString.Length - 2)

                result(i) = tempString

            Next

            Return result

        Else

            Dim values As New List(Of String)

            values.Add(value)

            Dim items() As String = values.ToArray

            Return items

        End If


    End Function

    Protected Overrides Function EvaluateEquals() As Boolean

        If String.IsNullOrEmpty(val2) Then

            ' With an empty benchmark, equality holds only when two empty values count as equal
            ' and the first value is also empty or Nothing.
            Return Me.TwoNullsAreEqual AndAlso Me.EvaluateIsNull()

        End If

        Return val1 = val2

    End Function

    Protected Overrides Function EvaluateNotEquals() As Boolean


        If String.IsNullOrEmpty(val2) Then

            ' The inverse of the equality case: the values are not equal when empty values are not
            ' treated as equal, or when the first value has text.
            Return Not Me.TwoNullsAreEqual OrElse Me.EvaluateNotNull()

        End If

        Return Not val1 = val2

    End Function

    Protected Overrides Function EvaluateGreater() As Boolean
        ' Uses Visual Basic string comparison, which follows the project's Option Compare setting.
        Return val1 > val2
    End Function

    Protected Overrides Function EvaluateEqualGreater() As Boolean
        Return val1 >= val2
    End Function

    Protected Overrides Function EvaluateLess() As Boolean
        Return val1 < val2
    End Function

    Protected Overrides Function EvaluateEqualLess() As Boolean
        Return val1 <= val2
    End Function

    Protected Overrides Function EvaluateBetween() As Boolean
        ' Checks an inclusive range over the first two list items, so the list needs at least two.
        ' And evaluates both sides.
        Return val1 >= val2_arr(0) And val1 <= val2_arr(1)
    End Function

    Protected Overrides Function EvaluateIN() As Boolean

        Dim i As Integer

        For i = 0 To val2_arr.Length - 1

            ' On a match the loop exits early with i below the length; after a full pass i equals
            ' the length. With {"x","y"} and "y", i stays 1 and 1 <= 1 gives True. With "z", i
            ' ends at 2 and the result is False.
            If val1 = val2_arr(i) Then Exit For

        Next

        Return i <= val2_arr.Length - 1

    End Function

    Protected Overrides Function EvaluateLike() As Boolean

        ' A benchmark of "%" matches any numeric first value; otherwise the Visual Basic Like
        ' pattern applies.
        If val2 = "%" AndAlso IsNumeric(val1) Then Return True

        Return val1 Like val2

    End Function

    Protected Overrides Function EvaluateIsNull() As Boolean

        Return String.IsNullOrEmpty(val1)

    End Function

    Protected Overrides Function EvaluateRegularExpression() As Boolean
        If val1 Is Nothing Then
            ' Nothing is stored back as an empty string before matching. The pattern matches
            ' anywhere in the value unless it is anchored.
            val1 = ""
        End If
        Return Regex.IsMatch(val1, val2)
    End Function

#End Region

End Class
