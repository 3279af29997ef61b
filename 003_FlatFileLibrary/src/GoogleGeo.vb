' Looks up an address with a geocoding web service and keeps the XML response for querying. The
' constructor fetches the response through GetGeo, then narrows _address to the AddressDetails
' element under the KML Placemark. GetKmlValue and GetAddressValue turn a slash-separated path
' into a namespace-prefixed XPath, run against either the whole response or that element.
' StatusCode and Accuracy read the status code and the Accuracy attribute and convert them to
' enums.
Imports System.Xml
Imports System.Xml.XPath
Imports System.net

Public Class GoogleGeo
    Private Const key As String = "YOUR_GOOGLE_MAPS_API_KEY"

    Private _kml As IXPathNavigable
    Private _address As XPathNavigator

    Public Sub New(ByVal address As String)
        _kml = GetGeo(address)

        _address = _kml.CreateNavigator

        ' The geo and addr prefixes resolve only through the namespace manager set on the compiled
        ' expression below.
        Dim path As String = "geo:kml/geo:Response/geo:Placemark/addr:AddressDetails"

        Dim manager As New XmlNamespaceManager(New NameTable())
        manager.AddNamespace("geo", "http://earth.google.com/kml/2.0")
        manager.AddNamespace("addr", "urn:oasis:names:tc:ciq:xsdschema:xAL:2.0")

        Dim expression As XPathExpression = _address.Compile(path)
        expression.SetContext(manager)

        ' Becomes Nothing when the response holds no such element.
        _address = _address.SelectSingleNode(expression)
    End Sub

    Public Shared Function GetGeo(ByVal address As String) As IXPathNavigable
        ' The service address is the setting GeoUrl, which a run can point elsewhere.
        Dim uri As New Uri(My.Settings.GeoUrl & address & "&output=xml&key=" & key)
        Dim request As HttpWebRequest = WebRequest.Create(uri)
        Dim response As HttpWebResponse = Nothing
        Dim stream As System.IO.StreamReader = Nothing
        Dim doc As New XmlDocument
        ' WebException and XmlException are written to trace and rethrown unchanged. The Finally
        ' block closes the response and the reader whether or not loading succeeded.
        Try
            response = request.GetResponse()
            stream = New System.IO.StreamReader(response.GetResponseStream())
            Dim xml As String = stream.ReadToEnd()
            doc.LoadXml(xml)
        Catch exw As WebException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, exw.InnerException, "WebException")
            Throw
        Catch exml As XmlException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, exml.InnerException, "XmlException")
            Throw
        Finally
            If Not response Is Nothing Then response.Close()
            If Not stream Is Nothing Then stream.Close()
        End Try

        Return doc
    End Function

    Private Function GetKmlValue(ByVal path As String) As String
        Dim navigator As XPathNavigator = _kml.CreateNavigator
        Dim manager As New XmlNamespaceManager(New NameTable())

        ' For example, "kml/Response/Status/code" becomes
        ' "geo:kml/geo:Response/geo:Status/geo:code". A path with a leading slash would put the
        ' prefix before the slash, so paths must not start with one.
        path = "geo:" & Replace(path, "/", "/geo:")
        manager.AddNamespace("geo", "http://earth.google.com/kml/2.0")

        Dim expression As XPathExpression = navigator.Compile(path)
        expression.SetContext(manager)
        Dim nd As XPathNavigator = navigator.SelectSingleNode(expression)
        If Not nd Is Nothing Then
            ' InnerXml returns the element's content as markup, so text containing entities stays
            ' escaped.
            Return nd.InnerXml
        Else
            Return Nothing
        End If
    End Function

    Private Function GetAddressValue(ByVal path As String) As String
        ' Works relative to the AddressDetails element, so paths start below it.
        Dim navigator As XPathNavigator = _address.CreateNavigator
        Dim manager As New XmlNamespaceManager(New NameTable())

        path = "addr:" & Replace(path, "/", "/addr:")
        manager.AddNamespace("addr", "urn:oasis:names:tc:ciq:xsdschema:xAL:2.0")

        Dim expression As XPathExpression = navigator.Compile(path)
        expression.SetContext(manager)
        Dim nd As XPathNavigator = navigator.SelectSingleNode(expression)
        If Not nd Is Nothing Then
            Return nd.InnerXml
        Else
            Return Nothing
        End If
    End Function

    Public Function StatusCode() As KmlStatusCode
        Dim v As String = GetKmlValue("kml/Response/Status/code")
        ' The implicit conversion from text to the enum goes through its numeric value, so the
        ' code element must hold a number.
        Dim num As KmlStatusCode = v
        Return num
    End Function

    Public Function Accuracy() As KmlAccuracy
        Dim v As String = _address.GetAttribute("Accuracy", "")
        ' Converted the same numeric way as StatusCode.
        Dim num As KmlAccuracy = v
        Return num
    End Function
End Class
