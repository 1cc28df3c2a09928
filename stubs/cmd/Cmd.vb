' Stand-in for Windows' cmd.exe as FrmAudit.AddToBan uses it, to run the Windows Firewall's
' New-NetFirewallRule: "cmd.exe /c New-NetFirewallRule -RemoteAddress <address> -DisplayName <name>
' -Direction <direction> ... -Action <action>". It records the rule in FirewallRules.txt in the
' working directory, prints it and exits 0. Any other command is refused as cmd refuses it.
Module Cmd
    Function Main(args As String()) As Integer
        Dim words As String() = args.Skip(1).ToArray
        If words.Length > 0 AndAlso words(0).Equals("New-NetFirewallRule", StringComparison.OrdinalIgnoreCase) Then
            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 1 To words.Length - 2 Step 2
                values(words(i).TrimStart("-"c)) = words(i + 1)
            Next
            Dim value = Function(name As String) If(values.ContainsKey(name), values(name), "")
            Dim rule As String = String.Format("RemoteAddress={0}; DisplayName={1}; Direction={2}; Action={3}",
                                               value("RemoteAddress"), value("DisplayName"), value("Direction"), value("Action"))
            IO.File.AppendAllText("FirewallRules.txt", rule & Environment.NewLine)
            Console.WriteLine(rule)
            Return 0
        End If
        Console.Error.WriteLine("'{0}' is not recognized as an internal or external command,", words.FirstOrDefault)
        Console.Error.WriteLine("operable program or batch file.")
        Return 1
    End Function
End Module
