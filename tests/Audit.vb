' The program keeps its state in mVars and its files in the working directory, so tests run one at
' a time, each in a new working directory.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Audit
    Public Const Failed18456 As String = "18456 49152 Login failed for user 'sa'. Reason: Password did not match. [CLIENT: 10.1.2.3]"

    Sub NewWorkDir()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "sqlaudit-" & Guid.NewGuid.ToString("N"))).FullName
    End Sub

    ''' <summary>
    ''' This starts FrmAudit as Sub Main does, with its logon task already registered so that Load
    ''' does not ask for it.
    ''' </summary>
    Function Start() As FrmAudit
        Dim f As New FrmAudit With {.ShowInTaskbar = False}
        f.Create_task()
        f.Show()
        Return f
    End Function

    Function Shown(f As FrmAudit) As String()
        Application.DoEvents()
        Return f.LstData.Items.Cast(Of String).Select(Function(s) s.Substring(s.IndexOf(">>/> ") + 5)).ToArray
    End Function

    Sub WaitFor(done As Func(Of Boolean))
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        While Not done() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Assert.True(done())
    End Sub

    Sub AppendRecords(log As String, ParamArray records As String())
        File.AppendAllLines(Path.Combine("EventLog", log & ".log"), records)
    End Sub
End Module
