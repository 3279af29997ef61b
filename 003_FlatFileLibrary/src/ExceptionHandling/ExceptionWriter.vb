Imports System.Globalization

Namespace ExceptionHandling
''' <summary>
''' Writes the execution-error log: HTML for a .htm or .html file, text otherwise, as
''' DataErrorWriter chooses for the data-error log.
''' </summary>
Public Class ExceptionWriter
    Implements IExceptionWriter

    ''' <summary>
    ''' The constructor sets exactly one of these two writers, chosen by the log's file name, and
    ''' Write and Close test which one is set.
    ''' </summary>
    Private _html As HtmlWriter
    Private _sw As IO.StreamWriter

    Public Sub New(ByVal fileName As String, ByVal process As IProcess)
        ' The title has the form "Execution Errors (start time) - name", and the start time is
        ' formatted in the current culture, so its date format follows the machine's settings.
        Dim title As String = "Execution Errors (" & process.StartTime.ToString(CultureInfo.CurrentCulture) & ") - " & process.Name
        If DataErrorWriter.IsHtml(fileName) Then
            _html = New HtmlWriter(fileName)
            _html.StartHtml()
            _html.WriteCss()
            _html.WriteLine("</head><body>")
            ' The process name is HTML-encoded so characters such as < or & show as text instead
            ' of markup.
            _html.WriteLine("<div id=""process""><h1>" & Net.WebUtility.HtmlEncode(title) & "</h1></div>")
            _html.WriteLine("<div id=""errors"">")
            _html.WriteLine("<table id=""errors"">")
            ' The three header cells match the three values that Write puts in each row.
            _html.WriteTableHeader(New String() {"Error", "Message", "Details"})
        Else
            _sw = New IO.StreamWriter(fileName)
            _sw.WriteLine(title)
        End If
    End Sub

    ''' <summary>Writes the exception of a failed run into the log at the path; no path, no log.</summary>
    Public Shared Sub WriteException(ByVal ex As Exception, ByVal path As String, ByVal process As IProcess)
        If String.IsNullOrEmpty(path) Then Return
        Dim writer As New ExceptionWriter(path, process)
        ' Finally closes the log even when Write throws, so the file is flushed and released.
        Try
            writer.Write(ex)
        Finally
            writer.Close()
        End Try
    End Sub

    Public Sub Write(ByVal value As Exception) Implements IExceptionWriter.Write
        If _html IsNot Nothing Then
            ' ToString adds the stack trace and any inner exceptions to the message, and this
            ' fills the Details cell.
            _html.WriteRow(New String() {value.GetType().FullName, value.Message, value.ToString()}, 1)
        Else
            _sw.WriteLine(value.GetType().FullName & ": " & value.Message)
            _sw.WriteLine(value.ToString())
        End If
    End Sub

    Public Sub Close() Implements IExceptionWriter.Close
        If _html IsNot Nothing Then _html.CloseHtml()
        If _sw IsNot Nothing Then _sw.Close()
    End Sub

End Class
End Namespace
