' Records where one table row sits in the file: its first physical line and how many lines it
' spans. ToString gives that span, so LineNumber 5 with RecordSize 3 prints "5-7", while
' RecordSize 1 prints just "5".
Option Strict On
Option Explicit On 
Option Infer Off
Imports Microsoft.VisualBasic.CompilerServices

''' <summary>
''' Represents one record in FlatFile.
''' </summary>
''' <remarks></remarks>
Public Class FlatFileLine
#Region "Properties"
    Private _LineNumber As Int32
    Private _RecordSize As Int32
  
    Public Sub New(ByVal lineNumber As Int32, ByVal size As Int32)
        Me._LineNumber = lineNumber
        Me._RecordSize = size
    End Sub

    Public Property LineNumber() As Int32
        Get
            Return Me._LineNumber
        End Get
        Set(ByVal value As Int32)
            Me._LineNumber = value
        End Set
    End Property

    Public Property RecordSize() As Int32
        Get
            Return Me._RecordSize
        End Get
        Set(ByVal value As Int32)
            Me._RecordSize = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Dim str As String = Me.LineNumber.ToString()
        If RecordSize > 1 Then
            str = str & "-" & (LineNumber + Me.RecordSize - 1).ToString()
        End If
        Return str
    End Function

#End Region ' Properties

End Class
