' Negates the conjunction of its children. Evaluate returns True as soon as any child fails and
' False when all pass, so an empty collection evaluates to False. Message text comes from the base
' class as "NOT (...)".
Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources

Public Class NotChecksCollection
    Inherits ChecksCollection

    ''' <summary>
    ''' Starts with its own empty list instead of sharing one.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule)
        MyBase.New(New List(Of IDataRule), parent)
    End Sub


    Public Sub New(ByVal checks As System.Collections.Generic.IList(Of Global.FlatFileLibrary.IDataRule), ByVal parent As Global.FlatFileLibrary.IDataRule)
        MyBase.New(checks, parent)
    End Sub

    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        For Each i As IDataRule In Me
            If Not i.Evaluate(row) Then Return True
        Next
        Return False
    End Function

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.NotContainer
        End Get
    End Property

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Not"
        End Get
    End Property
End Class
