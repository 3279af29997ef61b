' Turns a template string into text by evaluating each bracketed segment with a VB-syntax Eval3
' evaluator. The constructor finds the segments, Initiate parses them in match order, and Value
' substitutes each parsed formula's current value back into the template. A template with no
' segments is returned unchanged. For a template that has segments, Initiate must run before
' Value, because Value indexes the formula list by match position.
Imports System.Text.RegularExpressions
Imports Eval3
Imports Eval3.eval3lib

Public Class FormulaCollection
    Implements IEnumerable(Of opCode)

    Private _expression As String
    Private _static As Boolean
    Private WithEvents _evaluator As Evaluator
    Private WithEvents _formulas As List(Of opCode)
    Private _matches As MatchCollection

    Public Sub New(ByVal expression As String)
        _expression = expression
        _evaluator = New Evaluator(eParserSyntax.Vb, False)
        _formulas = New List(Of opCode)

        ' Matches a bracket pair enclosing one or more non-bracket characters, so "[a[b]]" yields
        ' only "[b]".
        _matches = Regex.Matches(_expression, "[\[][^\[\]]{1,}[\]]", RegexOptions.CultureInvariant)
        If _matches Is Nothing Then
            _static = True
        ElseIf _matches.Count = 0 Then
            _static = True
        Else
            _static = False
        End If
    End Sub

    Public Sub Initiate()

        For Each match As Match In _matches
            ' The brackets are stripped before parsing, so "[1+2]" is parsed as "1+2".
            Dim Formula As opCode = _evaluator.Parse(Replace(Replace(match.Value, "]", ""), "[", ""))
            _formulas.Add(Formula)
        Next

    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _formulas.Count
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            If _static Then

                Return _expression

            Else

                Dim i As Integer = 0
                Dim text As String = _expression
                For Each match As Match In _matches
                    ' Example: "Total [1+2]" with a formula valued 3 gives "Total 3". Replace
                    ' swaps every occurrence of the segment text, so a repeated segment is filled
                    ' on its first pass.
                    text = Replace(text, match.Value, Evaluator.ConvertToString(_formulas(i).value))
                    i += 1
                Next

                Return text

            End If
        End Get
    End Property

    Public Sub AddEnvironment(ByVal environment As Object)
        _evaluator.AddEnvironmentFunctions(environment)
    End Sub

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Eval3.eval3lib.opCode) Implements System.Collections.Generic.IEnumerable(Of Eval3.eval3lib.opCode).GetEnumerator
        Return _formulas.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _formulas.GetEnumerator()
    End Function
End Class
