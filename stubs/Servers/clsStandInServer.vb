' Stand-in for the servers the add-in calls: the AIS server, the ticketing service and the SSO
' server, answered on one local port from the data in one JSON file. Each request and what it
' stores is logged on the console.
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Public Class clsStandInServer
    Private ReadOnly listener As New HttpListener
    Public ReadOnly Ais As clsAisService
    Public ReadOnly Ticketing As clsTicketingService
    Public ReadOnly Sso As clsSsoService
    ''' <summary>Every request served, as "METHOD path".</summary>
    Public ReadOnly Requests As New List(Of String)

    ''' <summary>Servers.exe &lt;port&gt; &lt;data.json&gt;</summary>
    Public Shared Sub Main(args As String())
        Dim server As New clsStandInServer(CInt(args(0)), args(1))
        Console.WriteLine("Stand-in servers listening on http://localhost:" & args(0) & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(port As Integer, dataPath As String)
        Dim data = JObject.Parse(IO.File.ReadAllText(dataPath))
        Ais = New clsAisService(data("ais"))
        Ticketing = New clsTicketingService(data("ticketing"))
        Sso = New clsSsoService(data("sso"))
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim request = context.Request
            Dim body As Byte()
            Using buffer As New IO.MemoryStream
                request.InputStream.CopyTo(buffer)
                body = buffer.ToArray()
            End Using
            Dim answer As clsAnswer
            Try
                Dim path = request.RawUrl.Split("?"c)(0)
                If path.StartsWith("/jderest/") Then
                    answer = Ais.Answer(request.HttpMethod, path, request.Headers("Authorization"), body)
                ElseIf path.StartsWith("/esi/sso/") Then
                    answer = Sso.Answer(request.HttpMethod, path)
                Else
                    answer = Ticketing.Answer(request.HttpMethod, path, request.Headers("Authorization"), request.ContentType, body)
                End If
            Catch ex As Exception
                answer = New clsAnswer(400, New JObject From {{"message", ex.Message}})
            End Try
            Console.WriteLine(request.HttpMethod & " " & request.Url.AbsolutePath & " -> " & answer.Status)
            SyncLock Requests
                Requests.Add(request.HttpMethod & " " & request.Url.AbsolutePath)
            End SyncLock
            Dim bytes = Encoding.UTF8.GetBytes(answer.Json.ToString())
            context.Response.StatusCode = answer.Status
            context.Response.ContentType = "application/json"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Sub
End Class

Public Class clsAnswer
    Public ReadOnly Status As Integer
    Public ReadOnly Json As JToken

    Public Sub New(status As Integer, json As JToken)
        Me.Status = status
        Me.Json = json
    End Sub

    Public Shared Function Message(status As Integer, text As String) As clsAnswer
        Return New clsAnswer(status, New JObject From {{"message", text}})
    End Function
End Class
