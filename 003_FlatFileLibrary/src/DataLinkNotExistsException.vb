' An exception raised when two data columns come from sources that have no relational link between
' them. When it is built from the two columns, its message names both sources by alias and asks
' for the link to be added to the definition file. The other constructors behave like those of an
' ordinary exception.
Imports System.Data.OleDb

Public Class DataLinkNotExistsException
    Inherits Exception

    Private Property FirstColumn() As DataSources.DataColumn
        Get
            Return _Column1
        End Get
        Set(ByVal value As DataSources.DataColumn)
            _Column1 = value
        End Set
    End Property
    Private _Column1 As DataSources.DataColumn

    Private Property SecondColumn() As DataSources.DataColumn
        Get
            Return _Column2
        End Get
        Set(ByVal value As DataSources.DataColumn)
            _Column2 = value
        End Set
    End Property
    Private _Column2 As DataSources.DataColumn

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal column1 As DataSources.DataColumn, ByVal column2 As DataSources.DataColumn)
        Me.FirstColumn = column1
        Me.SecondColumn = column2
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            ' The custom text needs both columns to be set. The column constructor passes no
            ' message to the base, so if either column is missing, Message falls back to the base
            ' class default. And evaluates both tests, which does no harm here because neither
            ' test dereferences a column.
            If Not FirstColumn Is Nothing And Not SecondColumn Is Nothing Then
                Return "Relational link does not exist between " & _
                        FirstColumn.DataSource.AliasName & " and " & _
                        SecondColumn.DataSource.AliasName & ". Please add link to your definition file."
            End If
            Return MyBase.Message
        End Get
    End Property
End Class
