' Stand-in for a Mikrotik router's RouterOS command line, run by the stand-in's OpenSSH server as the
' login user's forced command (stubs/mikrotik.sh), which hands it the command in
' SSH_ORIGINAL_COMMAND. It plays the firewall address list, kept in address-list.txt in the user's
' home directory:
'   /ip firewall address-list add list=<list> address=<address> timeout=<timeout>
'   /ip firewall address-list print
' Anything else answers RouterOS's "bad command name" error.
Module RouterOS
    Const strListFile As String = "address-list.txt"

    Function Main() As Integer
        Dim words As String() = If(Environment.GetEnvironmentVariable("SSH_ORIGINAL_COMMAND"), "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If words.Length = 4 AndAlso String.Join(" ", words) = "/ip firewall address-list print" Then
            Console.WriteLine("Flags: X - disabled, D - dynamic")
            Console.WriteLine(" #   LIST             ADDRESS           TIMEOUT")
            Dim entries As String() = If(IO.File.Exists(strListFile), IO.File.ReadAllLines(strListFile), {})
            For i As Integer = 0 To entries.Length - 1
                Dim entry As String() = entries(i).Split(vbTab)
                Console.WriteLine(" {0,-3} {1,-16} {2,-17} {3}", i, entry(0), entry(1), entry(2))
            Next
            Return 0
        End If
        If words.Length > 4 AndAlso String.Join(" ", words.Take(4)) = "/ip firewall address-list add" Then
            Dim values As Dictionary(Of String, String) = words.Skip(4).Select(Function(w) w.Split({"="c}, 2)).
                ToDictionary(Function(p) p(0), Function(p) p.Last)
            Dim value = Function(name As String) If(values.ContainsKey(name), values(name), "")
            IO.File.AppendAllText(strListFile, String.Join(vbTab, value("list"), value("address"), value("timeout")) & vbLf)
            Return 0
        End If
        Console.WriteLine("bad command name {0} (line 1 column 1)", words.FirstOrDefault)
        Return 1
    End Function
End Module
