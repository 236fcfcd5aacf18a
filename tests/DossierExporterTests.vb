Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Runs DossierExporter against local HTTP listeners on loopback ports: the dossier service for a
''' full Run, and one-shot responders for single requests.
''' </summary>
Public Class DossierExporterTests
    ''' <summary>
    ''' Binding port 0 makes the OS pick an unused port, which is read back and released so the
    ''' caller can bind it.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ' A responder that answers every request with the given status and body.
    Private Shared Function Respond(ByVal status As Integer, ByVal body As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & FreePort() & "/")
        listener.Start()
        ' Only one BeginGetContext is issued, so the responder answers just the first request and
        ' never takes up a later one.
        listener.BeginGetContext(Sub(ar)
                                     Dim context As HttpListenerContext = listener.EndGetContext(ar)
                                     Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
                                     context.Response.StatusCode = status
                                     context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                     context.Response.Close()
                                 End Sub, Nothing)
        Return listener
    End Function

    <Fact>
    Public Sub RunPrintsTheIssuedTokenAndTheDossiers()
        Dim dataFile As String = Path.GetTempFileName()
        IO.File.WriteAllText(dataFile, "[{""id"": 7001, ""omschrijving"": ""Hypotheek Jansen"", ""aanmaakdatum"": ""2026-11-02""}, {""id"": 7002, ""omschrijving"": ""Krediet De Vries"", ""aanmaakdatum"": ""2026-12-01""}]")
        Dim port As Integer = FreePort()
        ' The service issues tokens only for Basic credentials equal to the same user and password
        ' handed to the exporter below.
        Dim service As HttpListener = DossierService.Start(port, "exporter", "geheim", dataFile)
        Dim output As New StringWriter()
        Dim originalOut As TextWriter = Console.Out
        Dim originalIn As TextReader = Console.In
        Try
            Console.SetOut(output)
            ' Supplies one empty line as console input in case Run reads from it, and keeps output
            ' in memory for the checks below.
            Console.SetIn(New StringReader(Environment.NewLine))
            Dim exporter As New DossierExporter("http://127.0.0.1:" & port & "/", "exporter", "geheim")
            exporter.Run()
        Finally
            Console.SetOut(originalOut)
            Console.SetIn(originalIn)
        End Try

        Dim text As String = output.ToString()
        ' The token is taken as the 32 lowercase hex characters right after the pooled string
        ' keyed -1662330768, which is the shape of a Guid formatted with "N".
        Dim token As String = Regex.Match(text, StringPool.GetString(-1662330768) & "([0-9a-f]{32})").Groups(1).Value
        Dim check As New DossierExporter("http://127.0.0.1:" & port & "/", "exporter", "geheim")
        ' A fresh exporter shows the printed token is one the service issued: with it the list
        ' call succeeds, and an unissued token gives Nothing.
        Assert.NotNull(check.FetchDossierList(token))
        Assert.Null(check.FetchDossierList("not-issued"))
        ' Both records from the data file must appear in Run's output.
        Assert.Contains("7001", text)
        Assert.Contains("Hypotheek Jansen", text)
        Assert.Contains("7002", text)
        Assert.Contains("Krediet De Vries", text)
        service.Stop()
        IO.File.Delete(dataFile)
    End Sub

    <Fact>
    Public Sub ClientPageAndPersonDetailGiveTheirEntries()
        Dim exporter As DossierExporter
        ' The JSON nests clients under _embedded.particulier, the path GetClients reads.
        Dim responder As HttpListener = Respond(200, "{""_embedded"":{""particulier"":[{""id"":21,""achternaam"":""Dijk"",""geboortedatum"":""1970-05-01T00:00:00""}]}}")
        exporter = New DossierExporter(responder.Prefixes.First(), "u", "p")
        Dim client As ClientEntry = exporter.FetchClientPage("t", 1).GetClients().Single()
        ' The date is compared in yyyy-MM-dd form, so the midnight time part of geboortedatum does
        ' not matter.
        Assert.Equal({"21", "Dijk", "1970-05-01"}, {client.id.ToString(), client.achternaam, client.geboortedatum.ToString("yyyy-MM-dd")})
        responder.Stop()

        responder = Respond(200, "{""_embedded"":{""adressen"":[{""id"":31},{""id"":32}]}}")
        exporter = New DossierExporter(responder.Prefixes.First(), "u", "p")
        ' The two ids must come back in JSON order, as Long values.
        Assert.Equal({31L, 32L}, exporter.FetchPersonDetail("t", 1, 21).GetAddresses().Select(Function(e) e.id))
        responder.Stop()
    End Sub

    <Fact>
    Public Sub DossierQueryOnAnotherStatusGivesNothingAndLogsIt()
        ' The expected log path is BaseDirectory joined with a pooled format string whose
        ' placeholder gets today's date in a pooled format; any earlier file is removed so only
        ' this run's entry is read.
        Dim logFile As String = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringPool.GetString(-1662333812), Date.Today.ToString(StringPool.GetString(-1662333801)))
        If IO.File.Exists(logFile) Then IO.File.Delete(logFile)
        ' A 503 answer must make FetchDossierByQuery return Nothing and write ServiceUnavailable,
        ' the HttpStatusCode name of 503, to the log.
        Dim responder As HttpListener = Respond(503, "busy")
        Dim exporter As New DossierExporter(responder.Prefixes.First(), "u", "p")

        Assert.Null(exporter.FetchDossierByQuery("t", "12345"))
        Assert.Contains("ServiceUnavailable", IO.File.ReadAllText(logFile))
        responder.Stop()
    End Sub
End Class
