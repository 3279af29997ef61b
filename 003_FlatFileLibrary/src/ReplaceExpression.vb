Imports System.Text
Imports System.Text.RegularExpressions
Imports FlatFileLibrary.DataSources
Imports Eval3
Imports Eval3.eval3lib


''' <summary>
''' EvaluateExpression reads the field ev, so it works only after Evaluate has set it.
''' </summary>
Public Module ReplaceExpression
    Private ev As Evaluator

    ''' <summary>
    ''' Evaluate the given expression and returns the string value
    ''' </summary>
    ''' <param name="value">The expression to evaluate</param>
    ''' <param name="schema">Flat file schema instance</param>
    ''' <returns>Evaluated value as a string</returns>
    ''' <remarks></remarks>
    Public Function Evaluate(ByVal value As String, ByVal schema As FlatFileSchema) As String
        Return Evaluate(value, schema, Nothing)
    End Function

    ''' <summary>
    ''' Function evaluates the expression and returns the string value
    ''' </summary>
    ''' <param name="value">The string to evaluate</param>
    ''' <param name="schema">Flat file schema instance</param>
    ''' <param name="environment">Should be an instance of a class containing public functions already added to the evaluator</param>
    ''' <returns>Evaluated value as a string</returns>
    ''' <remarks>Parameter environment is mostly required when evaluating the data during the load from file stream phase. This object is usually a class derived calculatedcolumn defining all public available functions.</remarks>
    Public Function Evaluate(ByVal value As String, ByVal schema As FlatFileSchema, ByVal environment As Object) As String

        ' Nothing or empty text is returned unchanged and no evaluator is built.
        If String.IsNullOrEmpty(value) Then
            Return value
        End If

        ' A fresh evaluator is built on every call, replacing the one used by the previous
        ' call.
        ev = New Evaluator(eParserSyntax.Vb, False)

        ' Add the schema functions to the evaluator
        ev.AddEnvironmentFunctions(New EvaluationFunctions(schema))

        If environment IsNot Nothing Then
            ev.AddEnvironmentFunctions(environment)
        End If

        ' Add the environment object functions
        If environment IsNot Nothing Then
            ' Make sure the object is present
            ev.AddEnvironmentFunctions(environment)
        End If

        Dim evaluateExpression As New MatchEvaluator(AddressOf ReplaceExpression.EvaluateExpression)
        ' Replaces each non-empty [expr] with its computed value and keeps all other text,
        ' e.g. "Sum: [2*3]" becomes "Sum: 6".
        Return Regex.Replace(value, "[\[][^\[\]]{1,}[\]]", evaluateExpression)

    End Function

    Private Function EvaluateExpression(ByVal match As System.Text.RegularExpressions.Match) As String

        ' Removes every bracket, not only the outer pair.
        Dim expression As String = Replace(Replace(match.Value, "]", ""), "[", "")

        Dim v As opCode = ev.Parse(expression)

        Return Evaluator.ConvertToString(v.value)

    End Function

End Module
