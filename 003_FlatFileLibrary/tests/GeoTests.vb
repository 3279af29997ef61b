Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class GeoTests

    <Fact>
    Public Sub GoogleGeoRuleMarksUnknownAndInaccurateAddresses()
        ' known.txt is handed to the service below; 1 Nowhere has no line in it.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""A"" Name=""addr.csv"" HasHeader=""True"" Delimiter=""|""><Columns>" &
            "<Column Name=""Street""><GoogleGeo><Column Name=""Street""/><Column Name=""Town""/></GoogleGeo></Column><Column Name=""Town""/></Columns></File>"),
            "addr.csv", "Street|Town" & vbLf & "10 Main St|Springfield" & vbLf & "5 Oak Rd|Shelbyville" & vbLf & "1 Nowhere|Ogdenville" & vbLf,
            "known.txt", "10 Main St,Springfield|8" & vbLf & "5 Oak Rd,Shelbyville|5" & vbLf)
        ' Port 0 lets the system pick a free port. The listener is stopped at once so the service
        ' can bind that port.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim service As New GeoStandIn.GeoService(Path.Combine(run.Folder, "known.txt"), port)
        service.Start()
        ' The library's settings are reached by type name through reflection, and GeoUrl is then
        ' pointed at the local service.
        Dim settings = GetType(FlatFileSchema).Assembly.GetType("FlatFileLibrary.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim original As Object = settings("GeoUrl")
        Try
            settings("GeoUrl") = "http://127.0.0.1:" & port & "/maps/geo?q="
            ' Not sorted, because the test expects file order; 10 Main St passes.
            Assert.Equal({"A.Street=5 Oak Rd", "A.Street=1 Nowhere"}, run.Run().Errors)
        Finally
            ' Restored in Finally so that a failed assert does not leave the shared settings
            ' pointing at a stopped port.
            settings("GeoUrl") = original
            service.Stop()
        End Try
    End Sub

End Class
