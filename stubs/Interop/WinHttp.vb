' Stand-in for the WinHttp COM library (WinHttp.WinHttpRequest): real HTTP through HttpClient.
' A non-2xx answer is no error: Status and ResponseText hold what the server sent.
' A connection or name failure throws, as the COM object does.
Imports System.Net.Http
Imports System.Text

Namespace WinHttp
    Public Class WinHttpRequest
        Private request As HttpRequestMessage
        Private contentHeaders As New Dictionary(Of String, String)
        Private timeout As TimeSpan = Threading.Timeout.InfiniteTimeSpan
        Private response As HttpResponseMessage
        Private responseBody As String = ""

        ''' <summary>Starts a fresh request; the async flag is ignored, every Send is synchronous.</summary>
        Public Sub Open(method As String, url As String, Optional async As Object = False)
            request = New HttpRequestMessage(New HttpMethod(method), url)
            contentHeaders.Clear()
            response = Nothing
            responseBody = ""
        End Sub

        Public Sub SetRequestHeader(header As String, value As String)
            If Not request.Headers.TryAddWithoutValidation(header, value) Then contentHeaders(header) = value
        End Sub

        ''' <summary>Milliseconds for resolve, connect, send and receive, taken as one limit; 0 waits without limit.</summary>
        Public Sub SetTimeouts(resolveTimeout As Integer, connectTimeout As Integer, sendTimeout As Integer, receiveTimeout As Integer)
            If connectTimeout = 0 OrElse sendTimeout = 0 OrElse receiveTimeout = 0 Then
                timeout = Threading.Timeout.InfiniteTimeSpan
            Else
                timeout = TimeSpan.FromMilliseconds(resolveTimeout + connectTimeout + sendTimeout + receiveTimeout)
            End If
        End Sub

        Public Sub Send(Optional body As Object = Nothing)
            If body IsNot Nothing Then
                request.Content = New StringContent(CStr(body), Encoding.UTF8)
                request.Content.Headers.Remove("Content-Type")
                For Each header In contentHeaders
                    request.Content.Headers.TryAddWithoutValidation(header.Key, header.Value)
                Next
            End If
            Using client As New HttpClient() With {.Timeout = timeout}
                response = client.SendAsync(request).GetAwaiter().GetResult()
                responseBody = response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
            End Using
        End Sub

        Public ReadOnly Property Status As Integer
            Get
                Return CInt(response.StatusCode)
            End Get
        End Property

        Public ReadOnly Property StatusText As String
            Get
                Return response.ReasonPhrase
            End Get
        End Property

        Public ReadOnly Property ResponseText As String
            Get
                Return responseBody
            End Get
        End Property
    End Class
End Namespace
