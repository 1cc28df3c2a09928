' Stand-in for the public IP information service (the ip-api JSON API), which can't be reached here:
' an HTTP server on 127.0.0.1, on the port given as its argument (8045 if none), answering
' GET /json/<address> from the address alone. An address that isn't one, or is in a private or
' reserved range, answers status "fail" with the reason; any other answers "success" with its
' reverse name where one resolves. X-Rl counts down the requests left in the current minute from
' 45, and X-Ttl gives the seconds until that minute ends.
Imports System.Net
Imports Newtonsoft.Json

Module IpApi
    ReadOnly privateRanges As String() = {"10.0.0.0/8", "172.16.0.0/12", "192.168.0.0/16", "fc00::/7"}
    ReadOnly reservedRanges As String() = {"0.0.0.0/8", "100.64.0.0/10", "127.0.0.0/8", "169.254.0.0/16", "192.0.0.0/24",
        "192.0.2.0/24", "198.18.0.0/15", "198.51.100.0/24", "203.0.113.0/24", "224.0.0.0/3",
        "::/127", "fe80::/10", "ff00::/8", "2001:db8::/32"}

    Sub Main(args As String())
        Dim listener As New HttpListener
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", If(args.Length > 0, args(0), "8045")))
        listener.Start()
        Dim minuteEnd As DateTime
        Dim requestsLeft As Integer
        While True
            Dim context As HttpListenerContext = listener.GetContext
            If DateTime.UtcNow >= minuteEnd Then
                minuteEnd = DateTime.UtcNow.AddMinutes(1)
                requestsLeft = 45
            End If
            requestsLeft = Math.Max(requestsLeft - 1, 0)
            Dim path As String = context.Request.Url.AbsolutePath
            Using response As HttpListenerResponse = context.Response
                If Not path.StartsWith("/json/") Then
                    response.StatusCode = 404
                    Continue While
                End If
                response.Headers.Add("X-Rl", requestsLeft.ToString)
                response.Headers.Add("X-Ttl", Math.Ceiling((minuteEnd - DateTime.UtcNow).TotalSeconds).ToString)
                response.ContentType = "application/json; charset=utf-8"
                Dim body As Byte() = Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Answer(Uri.UnescapeDataString(path.Substring(6)))))
                response.OutputStream.Write(body, 0, body.Length)
            End Using
        End While
    End Sub

    Function Answer(query As String) As Dictionary(Of String, String)
        Dim address As IPAddress = Nothing
        Dim reason As String = Nothing
        If Not IPAddress.TryParse(query, address) Then
            reason = "invalid query"
        ElseIf privateRanges.Any(Function(r) InRange(address, r)) Then
            reason = "private range"
        ElseIf reservedRanges.Any(Function(r) InRange(address, r)) Then
            reason = "reserved range"
        End If
        If reason IsNot Nothing Then
            Return New Dictionary(Of String, String) From {{"status", "fail"}, {"message", reason}, {"query", query}}
        End If
        Dim reverse As String = ""
        Try
            ' Where no name resolves, the host name comes back as the address itself.
            Dim name As String = Dns.GetHostEntry(address).HostName
            If Not IPAddress.TryParse(name, Nothing) Then reverse = name
        Catch ex As Exception
        End Try
        Return New Dictionary(Of String, String) From {{"status", "success"}, {"reverse", reverse}, {"query", query}}
    End Function

    Function InRange(address As IPAddress, range As String) As Boolean
        Dim parts As String() = range.Split("/"c)
        Dim network As Byte() = IPAddress.Parse(parts(0)).GetAddressBytes
        Dim bytes As Byte() = address.GetAddressBytes
        If bytes.Length <> network.Length Then Return False
        For i As Integer = 0 To bytes.Length - 1
            Dim mask As Integer = (&HFF00 >> Math.Min(Math.Max(CInt(parts(1)) - i * 8, 0), 8)) And &HFF
            If (bytes(i) And mask) <> (network(i) And mask) Then Return False
        Next
        Return True
    End Function
End Module
