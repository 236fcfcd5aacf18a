' Stand-in for the REST dossier service that DossierExporter talks to, which can't be had here.
' It serves only what the program's runs call: the token request (a POST with a form body, checked
' against its own Basic credentials) and the dossier list (a GET that carries a token it issued in
' any query parameter), read from its data file. The service's paths are pooled strings, so the
' two are told apart by method and body, not by path; anything else gets 404.
' Start: DossierService.exe PORT USERNAME PASSWORD DATAFILE
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json.Linq

Public Module DossierService
    Sub Main(ByVal args As String())
        Start(CInt(args(0)), args(1), args(2), args(3))
        Console.WriteLine("Dossier service stand-in listening on http://127.0.0.1:" & args(0) & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Starts listening on 127.0.0.1:port and answers on a background thread until the listener
    ' is stopped.
    Public Function Start(ByVal port As Integer, ByVal username As String, ByVal password As String, ByVal dataFile As String) As HttpListener
        Dim listener As New HttpListener()
        Dim tokens As New HashSet(Of String)
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim worker As New Thread(Sub()
                                     While listener.IsListening
                                         Dim context As HttpListenerContext
                                         Try
                                             context = listener.GetContext()
                                         Catch ex As Exception
                                             Exit While
                                         End Try
                                         Answer(context, username & ":" & password, tokens, dataFile)
                                     End While
                                 End Sub)
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    Private Sub Answer(ByVal context As HttpListenerContext, ByVal credentials As String, ByVal tokens As HashSet(Of String), ByVal dataFile As String)
        Dim request As HttpListenerRequest = context.Request
        Dim status As Integer = 404
        Dim body As String = String.Empty

        If request.HttpMethod = "POST" AndAlso request.HasEntityBody AndAlso
           If(request.ContentType, String.Empty).StartsWith("application/x-www-form-urlencoded") Then
            status = 401
            Dim authorization As String = If(request.Headers("Authorization"), String.Empty)
            If authorization.StartsWith("Basic ") AndAlso
               Encoding.UTF8.GetString(Convert.FromBase64String(authorization.Substring(6))) = credentials Then
                Dim token As String = Guid.NewGuid().ToString("N")
                tokens.Add(token)
                status = 200
                body = New JObject(New JProperty("access_token", token)).ToString()
            End If
        ElseIf request.HttpMethod = "GET" Then
            status = 401
            If request.QueryString.AllKeys.Any(Function(key) tokens.Contains(request.QueryString(key))) Then
                status = 200
                Dim dossiers As JArray = JArray.Parse(File.ReadAllText(dataFile))
                body = New JObject(New JProperty("_embedded", New JObject(New JProperty("klantdossiers", dossiers)))).ToString()
            End If
        End If

        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
        context.Response.StatusCode = status
        context.Response.ContentType = "application/json"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
