' Base class for error-report writers. Create returns an HTML writer when the log file name ends
' in .htm or .html and a text writer otherwise. Each writer keeps the process it reports on.
Imports FlatFileLibrary.DataSources

Public MustInherit Class DataErrorWriter
    Implements IDataErrorWriter


    Public MustOverride Sub Close() Implements IDataErrorWriter.Close
    Public MustOverride Sub Write(ByVal dataError As FlatFileLibrary.DataSources.DataError) Implements IDataErrorWriter.Write
    ''' <summary>Opens the report; Write calls it before the first error.</summary>
    Protected MustOverride Sub Initiate()

    Protected Sub New(ByVal schema As FlatFileLibrary.IProcess)
        Me.Process = schema
    End Sub

    Private _Process As IProcess
    Protected Property Process() As IProcess
        Get
            Return Me._Process
        End Get
        Set(ByVal value As FlatFileLibrary.IProcess)
            Me._Process = value
        End Set
    End Property

    Public Shared Function Create(ByVal fileName As String, ByVal schema As FlatFileSchema) As IDataErrorWriter
        If IsHtml(fileName) Then
            Return New HtmlDataErrorWriter(fileName, schema)
        Else
            Return New TextDataErrorWriter(fileName, schema)
        End If
    End Function

    ''' <summary>A log file is HTML when its name ends in .htm or .html, in any case.</summary>
    Friend Shared Function IsHtml(ByVal fileName As String) As Boolean
        ' Takes the last four characters, upper-cased: "report.Html" gives "HTML" and "report.htm"
        ' gives ".HTM". A name shorter than four characters is compared whole.
        Dim extension As String = Right(fileName, 4).ToUpper
        Return extension = "HTML" OrElse extension = ".HTM"
    End Function

    Public Sub WriteAll() Implements IDataErrorWriter.WriteAll

    End Sub

End Class
