' Reports a data column whose index is not set; when built from a column, its message names that
' column's full name, otherwise the base message applies.
Imports System
Imports System.Timers
Imports System.Xml.XPath
Imports FlatFileLibrary.DataLinks

Namespace DataSources

#Region " Exceptions "
Public Class ColumnIndexNotSetException : Inherits Exception

    Private Property Column() As DataColumn
        Get
            Return _Column
        End Get
        Set(ByVal value As DataColumn)
            _Column = value
        End Set
    End Property
    Private _Column As DataColumn

    Public Sub New()
    End Sub

    ''' <summary>
    ''' No message reaches the base here, so the column alone supplies the text through Message.
    ''' </summary>
    Public Sub New(ByVal column As DataColumn)
        Me.Column = column
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Column is set only by the column constructor, so the message constructors fall back to
    ''' MyBase.Message.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            If Column IsNot Nothing Then
                Return "Index is not set for column " & Column.FullName & "."
            End If
            Return MyBase.Message
        End Get
    End Property
End Class

#End Region
End Namespace
