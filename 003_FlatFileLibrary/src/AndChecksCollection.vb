' Groups rules so that a row passes only when every child rule passes, and stops at the first
' child that fails. An empty collection therefore evaluates to True. Construction, child handling
' and message text come from ChecksCollection.
Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources

Public Class AndChecksCollection
    Inherits ChecksCollection

    Public Sub New(ByVal checks As System.Collections.Generic.IList(Of IDataRule), ByVal parent As IDataRule)
        MyBase.New(checks, parent)
    End Sub
    Public Sub New(ByVal parent As IDataRule)
        MyBase.New(parent)

    End Sub

    ''' <summary>
    ''' Builds a root collection with no parent, so the base constructor switches InWhere off. It
    ''' then binds the collection to the given column.
    ''' </summary>
    Public Sub New(ByVal column As DataColumn)
        MyBase.New(Nothing)
        Me.Column = column
    End Sub

    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        For Each i As IDataRule In Me
            If Not i.Evaluate(row) Then Return False
        Next
        Return True
    End Function

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.AndContainer
        End Get
    End Property

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "And"
        End Get
    End Property

End Class
