' Writes data errors as rows of an HTML table report. The HTML writer is only created on the first
' Write, which calls Initiate to write the page head, a heading with the process start time and
' the current time, the schema name and the table header. Each later Write adds one row. Close
' finishes the HTML, while Dispose closes the writer.
Imports System.Globalization
Imports FlatFileLibrary.DataSources

Public Class HtmlDataErrorWriter
    Inherits DataErrorWriter
    Implements IDisposable

    Private _html As HtmlWriter
    Private _file As String
    ''' <summary>
    ''' Row counter passed to WriteRow; it starts at 1 and is incremented before each row, so the
    ''' first error gets 2 and the third gets 4.
    ''' </summary>
    Private _line As Integer = 1

    Public Sub New(ByVal fileName As String, ByVal schema As IProcess)
        MyBase.New(schema)
        _file = fileName
    End Sub

    Public Overrides Sub Close()
        If _html IsNot Nothing Then
            _html.CloseHtml()
        End If
    End Sub

    Protected Overrides Sub Initiate()
        _html = New HtmlWriter(_file)
        _html.StartHtml()
        _html.WriteCss()
        _html.WriteLine("</head><body>")
        _html.WriteLine("<div id=""process"" title=""process"">")
        _html.WriteLine("<h1>Data Errors Report (" & Process.StartTime.ToString(CultureInfo.CurrentCulture) & " - " & Now.ToString(CultureInfo.CurrentCulture) & ")</h1>")
        _html.WriteLine("</div>")
        _html.WriteLine("<div id=""schema"" title=""schema"">Schema Path - " & Process.Name & "</div>")
        _html.WriteLine("<div id=""errors"">")
        _html.WriteLine("<table id=""errors"">")
        _html.WriteTableHeader(New String() {"Row", "Value", "Column Full Name", "Action", "Data Rule Message"})
    End Sub

    Public Overrides Sub Write(ByVal dataError As DataError)
        If _html Is Nothing Then
            Initiate()
        End If
        Dim lst As New System.Collections.Generic.List(Of String)
        _line += 1
        lst.Add(dataError.RowInSource.ToString)
        lst.Add(dataError.Value)
        lst.Add(dataError.Column.FullName)
        ' Left empty when the error has no TopAction.
        Dim Action = ""
        If dataError.TopAction Is Nothing = False Then
            Action = dataError.TopAction.ToString
        End If
        lst.Add(Action)
        ' Joins the messages of all checks with newlines and no trailing newline, so rules "A" and
        ' "B" give "A", vbNewLine, "B".
        Dim Message = ""
        Dim first As Boolean = True
        Dim rule As IDataRule
        For Each rule In dataError.Checks
            If first Then
                first = False
            Else
                Message += vbNewLine
            End If
            Message += rule.ErrorMessage
        Next
        lst.Add(Message)
        _html.WriteRow(lst, _line)
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' This calls Close rather than CloseHtml on the writer, so the closing markup is only
        ' written if Close is called before Dispose.
        If Not Me.disposedValue Then
            If _html IsNot Nothing Then
                _html.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
