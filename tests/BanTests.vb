Imports Renci.SshNet

''' <summary>
''' Each test bans through AddToBan, then checks where the ban should land: the router's list over
''' SSH or FirewallRules.txt, then the table, IPList.json and IPLogs.log.
''' </summary>
Public Class BanTests
    ' The router stand-in's login, as .ci/run starts it: stubs/mikrotik.sh admin secret
    Const RouterUser As String = "admin"
    Const RouterPass As String = "secret"

    <Fact>
    Sub BanOverSshReachesTheRouterAddressList()
        NewWorkDir()
        ' mVars keeps what earlier tests left, so each field the ban reads is set here; intSystem
        ' 0 picks the SSH router.
        mVars.intSystem = 0
        mVars.strMAddr = "127.0.0.1"
        mVars.strMUser = RouterUser
        mVars.strMPass = RouterPass
        mVars.strMList = "Blacklist"
        mVars.strTimeOut = "24:00"
        mVars.strCmdBlacklist = "/ip firewall address-list add list=$list address=$ipaddress timeout=$timeout"
        mVars.strMExcludedIPs = ""
        ' The last octet runs 1 to 254; a random address keeps the print check from matching an
        ' entry an earlier run left in the router's list.
        Dim address As String = "10.200." & New Random().Next(256) & "." & New Random().Next(1, 255)
        Using f = Start()
            Assert.True(f.AddToBan(address, "MSSQL"))
            Assert.Contains("Mikrotik added address=" & address & " to: Blacklist", Shown(f))
        End Using
        Using router As New SshClient("127.0.0.1", RouterUser, RouterPass)
            router.Connect()
            Dim listed As String = router.RunCommand("/ip firewall address-list print").Result
            ' Dots are escaped to match literally and ' +' takes the column padding, so the line
            ' must read Blacklist, the address, then 24:00 from $list and $timeout.
            Assert.Matches(" Blacklist +" & address.Replace(".", "\.") & " +24:00", listed)
        End Using
        Assert.Equal(1, mVars.dtIp.Select("ip = '" & address & "' AND status = 1").Length)
        Assert.Contains(address, File.ReadAllText("IPList.json"))
        Assert.Contains(address, File.ReadAllLines("IPLogs.log"))
    End Sub

    <Fact>
    Sub BanThroughTheFirewallRecordsTheRule()
        NewWorkDir()
        UseFirewallStandIn()
        ' An excluded address covers neither a longer one nor, after its semicolon, every address.
        mVars.strMExcludedIPs = "10.1.2.3;"
        Using f = Start()
            Assert.True(f.AddToBan("10.1.2.30", "MSSQL"))
            Assert.Contains("Codigo Proceso: 0", Shown(f))
            ' A command that fails is no ban.
            mVars.strCmdPSBlacklist = "Set-NetFirewallRul -RemoteAddress $ipaddress"
            Assert.False(f.AddToBan("10.1.2.31", "MSSQL"))
            Assert.Contains("Codigo Proceso: 1", Shown(f))
            Assert.DoesNotContain("Windows firewall added address=10.1.2.31 to blocked addresses", Shown(f))
        End Using
        Assert.Equal({"RemoteAddress=10.1.2.30; DisplayName=Block Remote 10.1.2.30; Direction=inbound; Action=Block"}, File.ReadAllLines("FirewallRules.txt"))
        Assert.Equal(0, mVars.dtIp.Select("ip = '10.1.2.31'").Length)
    End Sub

    <Fact>
    Sub InvalidAndExcludedAddressesAreNotSent()
        NewWorkDir()
        UseFirewallStandIn()
        mVars.strMExcludedIPs = "192.168.;10.1."
        Using f = Start()
            Assert.False(f.AddToBan("not-an-ip", "MSSQL"))
            Assert.False(f.AddToBan("10.1.2.3", "MSSQL"))
            Assert.Contains("Invalid address=not-an-ip", Shown(f))
            Assert.Contains("Excluded address=10.1.2.3", Shown(f))
        End Using
        Assert.False(File.Exists("FirewallRules.txt"))
        Assert.Equal(0, mVars.dtIp.Rows.Count)
    End Sub

    ''' <summary>
    ''' Windows Firewall is chosen, and cmd.exe on PATH is the stand-in built beside the tests.
    ''' </summary>
    Sub UseFirewallStandIn()
        mVars.intSystem = 1
        mVars.strCmdPSBlacklist = "New-NetFirewallRule -RemoteAddress $ipaddress -DisplayName ""Block Remote $ipaddress"" -Direction inbound -Profile Any -Action Block"
        Dim output As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Dim cmdDir As String = Path.Combine(output.Parent.Parent.Parent.Parent.FullName, "stubs", "cmd", "bin", output.Parent.Name, output.Name)
        ' Prepending puts this cmd.exe ahead of any other, and the check keeps repeated calls from
        ' adding it again.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(cmdDir) Then
            Environment.SetEnvironmentVariable("PATH", cmdDir & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
    End Sub
End Class
