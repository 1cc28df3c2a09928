Imports Newtonsoft.Json

''' <summary>
''' This holds the settings and address lists that the forms share, and starts the program. The
''' settings are kept in Cfg.json in the working directory, beside IPList.json, with the password
''' encrypted.
''' </summary>
Module mVars
    Const strCfgFile As String = "Cfg.json"
    Const strCfgKey As String = "SQLServerAudit"

    Public lstAddresses As New List(Of String)
    Public lstAddressesHistory As New List(Of String)
    Public dtIp As DataTable

    ' Until a settings file is read, these are FrmCfg's designer defaults.
    Public strMUser As String = ""
    Public strMPass As String = ""
    Public strMAddr As String = "192.168.0.1"
    Public strMList As String = "Blacklist"
    Public strTimeOut As String = "24:00"
    Public strCmdBlacklist As String = ""
    Public intCountFailedLogin As Integer = 5
    Public bolRunCmd As Boolean = False
    Public strMExcludedIPs As String = ""
    Public strCmdPSBlacklist As String = "New-NetFirewallRule -RemoteAddress $ipaddress -DisplayName ""Block Remote $ipaddress"" -Direction inbound -Profile Any -Action Block"
    Public intSystem As Integer = 1
    Public bolSave As Boolean

    Sub Main()
        Application.EnableVisualStyles()
        Dim f As New FrmAudit
        ' Mono recreates a window whose ShowInTaskbar changes after its handle exists.
        f.ShowInTaskbar = False
        Application.Run(f)
    End Sub

    Public Sub ReadCFGData()
        'Lee la configuracion
        If Not IO.File.Exists(strCfgFile) Then Exit Sub

        Try
            Dim cfg As CfgData = JsonConvert.DeserializeObject(Of CfgData)(IO.File.ReadAllText(strCfgFile))
            strMUser = cfg.User
            strMPass = Encryption.Decrypt(cfg.Password, strCfgKey)
            strMAddr = cfg.Ipaddress
            strMList = cfg.List
            strTimeOut = cfg.Timeout
            strCmdBlacklist = cfg.CmdValue
            intCountFailedLogin = cfg.FailedValue
            bolRunCmd = cfg.RunCmdValue
            strMExcludedIPs = cfg.ExcludedIPs
            strCmdPSBlacklist = cfg.PSCmdValue
            intSystem = cfg.System
        Catch ex As Exception
        End Try
    End Sub

    Public Function SaveCfgData() As Boolean
        'Guarda la configuracion
        Try
            Dim cfg As New CfgData With {
                .User = strMUser,
                .Password = Encryption.Encrypt(strMPass, strCfgKey),
                .Ipaddress = strMAddr,
                .List = strMList,
                .Timeout = strTimeOut,
                .CmdValue = strCmdBlacklist,
                .FailedValue = intCountFailedLogin,
                .RunCmdValue = bolRunCmd,
                .ExcludedIPs = strMExcludedIPs,
                .PSCmdValue = strCmdPSBlacklist,
                .System = intSystem
            }
            IO.File.WriteAllText(strCfgFile, JsonConvert.SerializeObject(cfg, Formatting.Indented))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
