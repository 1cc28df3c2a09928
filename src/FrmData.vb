Imports System.Net
Imports Newtonsoft.Json

''' <summary>
''' This shows the ban table as it stands when the window opens, and looks a chosen address up in
''' the IP information service that the IpApiUrl setting names.
''' </summary>
Public Class FrmData

    Private Sub FrmData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DgvIp.DataSource = mVars.dtIp.Copy
    End Sub

    Private Sub DgvIp_SelectionChanged(sender As Object, e As EventArgs) Handles DgvIp.SelectionChanged
        If DgvIp.CurrentRow IsNot Nothing Then
            TxbAddress.Text = DgvIp.CurrentRow.Cells(0).Value.ToString
        End If
    End Sub

    Private Sub BtnLookup_Click(sender As Object, e As EventArgs) Handles BtnLookup.Click
        ' A failed answer shows its status and message; a service that can't be reached shows why.
        Try
            Dim q As IpQuery = QueryIp(System.Configuration.ConfigurationManager.AppSettings("IpApiUrl"), TxbAddress.Text.Trim)
            TxbInfo.Text = JsonConvert.SerializeObject(q, Formatting.Indented)
        Catch ex As Exception
            TxbInfo.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' GET strBaseUrl/json/strAddress: the answer's status code, its X-Ttl and X-Rl headers, and its
    ''' body as IpInfo.
    ''' </summary>
    Public Shared Function QueryIp(strBaseUrl As String, strAddress As String) As IpQuery
        Dim request As HttpWebRequest = WebRequest.Create(strBaseUrl.TrimEnd("/"c) & "/json/" & Uri.EscapeDataString(strAddress))
        Using response As HttpWebResponse = request.GetResponse
            Using reader As New IO.StreamReader(response.GetResponseStream)
                Return New IpQuery With {
                    .status = response.StatusCode,
                    .x_ttl = CInt(response.Headers("X-Ttl")),
                    .RateLimit = CInt(response.Headers("X-Rl")),
                    .ipInfo = JsonConvert.DeserializeObject(Of IpInfo)(reader.ReadToEnd)
                }
            End Using
        End Using
    End Function

End Class
