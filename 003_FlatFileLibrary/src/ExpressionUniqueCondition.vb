''' <summary>
''' Supplies unique-check values from a formula collection built from an expression. Cell ignores
''' the row and returns the formula's value, and Initiate does nothing.
''' </summary>
Public Class ExpressionUniqueCondition
    Implements IUniqueCondition

    Dim _formulas As FormulaCollection

    Sub New(ByVal expression As String)
        _formulas = New FormulaCollection(expression)
    End Sub

    Public ReadOnly Property Cell(ByVal row As Integer) As String
        Get
            Return _formulas.Value
        End Get
    End Property

    Public Sub Initiate() Implements IUniqueCondition.Initiate

    End Sub
End Class
