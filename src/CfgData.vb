Public Class CfgData
    Public Property User As String

    Public Property Password As String

    Public Property Ipaddress As String

    Public Property List As String

    Public Property Timeout As String

    Public Property CmdValue As String

    Public Property FailedValue As Integer

    Public Property RunCmdValue As Boolean

    Public Property ExcludedIPs As String

    Public Property PSCmdValue As String

    Public Property System As Integer
End Class
