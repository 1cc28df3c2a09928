Public Class IpQuery
    Public Property status() As Int32
    Public Property x_ttl() As Int32
    <Newtonsoft.Json.JsonProperty("x_rl")>
    Public Property RateLimit() As Int32
    Public Property ipInfo() As IpInfo
End Class
Public Class IpInfo
    Public Property status() As String
    Public Property message() As String
    Public Property continent() As String
    Public Property continentCode() As String
    Public Property country() As String
    Public Property countryCode() As String
    Public Property region() As String
    Public Property regionName() As String
    Public Property city() As String
    Public Property district() As String
    Public Property zip() As String
    Public Property lat() As Decimal
    Public Property lon() As Decimal
    Public Property timezone() As String
    Public Property offset() As Int32
    Public Property currency() As String
    Public Property isp() As String
    Public Property org() As String
    <Newtonsoft.Json.JsonProperty("as")>
    Public Property AsNumber() As String
    Public Property asname() As String
    Public Property reverse() As String
    Public Property mobile() As Boolean
    Public Property proxy() As Boolean
    Public Property hosting() As Boolean
    Public Property query() As String
End Class
