' Stand-in for the online geocoding service that the GoogleGeo rule asks (it cannot be reached
' here). An HttpListener on 127.0.0.1 answers q=<address> with the KML that GoogleGeo reads,
' looking the address up in a text file of known addresses, one a line: "address|accuracy".
' A known address gets status 200 and its accuracy; an unknown one gets status 602.
' Start: mono GeoStandIn.exe ADDRESSES.txt PORT   (then point the setting GeoUrl at
' http://127.0.0.1:PORT/maps/geo?q=)
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class GeoService
    Private ReadOnly _known As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _listener As New HttpListener()

    Public Sub New(ByVal addressesFile As String, ByVal port As Integer)
        For Each line As String In File.ReadAllLines(addressesFile)
            Dim bar As Integer = line.LastIndexOf("|"c)
            If bar > 0 Then _known(line.Substring(0, bar).Trim()) = Integer.Parse(line.Substring(bar + 1).Trim())
        Next
        _listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Start()
        _listener.Start()
        Dim worker As New Thread(AddressOf Serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                Return
            End Try
            Dim body As Byte() = Encoding.UTF8.GetBytes(Kml(If(context.Request.QueryString("q"), "")))
            context.Response.ContentType = "application/vnd.google-earth.kml+xml"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        End While
    End Sub

    ''' <summary>The KML answer for one address.</summary>
    Private Function Kml(ByVal address As String) As String
        Dim name As String = System.Security.SecurityElement.Escape(address)
        Dim result As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><kml xmlns=""http://earth.google.com/kml/2.0""><Response>")
        result.Append("<name>").Append(name).Append("</name>")
        If _known.ContainsKey(address.Trim()) Then
            result.Append("<Status><code>200</code><request>geocode</request></Status>")
            result.Append("<Placemark id=""p1""><address>").Append(name).Append("</address>")
            result.Append("<AddressDetails Accuracy=""").Append(_known(address.Trim())).Append(""" xmlns=""urn:oasis:names:tc:ciq:xsdschema:xAL:2.0""/></Placemark>")
        Else
            result.Append("<Status><code>602</code><request>geocode</request></Status>")
        End If
        Return result.Append("</Response></kml>").ToString()
    End Function
End Class

Public Module Program
    Public Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.WriteLine("Usage: GeoStandIn.exe ADDRESSES.txt PORT")
            Return
        End If
        Dim service As New GeoService(args(0), Integer.Parse(args(1)))
        service.Start()
        Console.WriteLine("Geocoding stand-in on http://127.0.0.1:" & args(1) & "/ - serving until it is ended.")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
