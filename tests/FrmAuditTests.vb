Imports Newtonsoft.Json.Linq

Public Class FrmAuditTests

    <Fact>
    Sub StartReadsHistoryAndTableAndRegistersTheLogonTask()
        NewWorkDir()
        ' The history comes padded and out of order, and is expected back trimmed and sorted; its
        ' two lines, not the table's single unbanned row, give the count of 2.
        File.WriteAllLines("IPLogs.log", {" 10.2.2.2 ", "10.1.1.1"})
        File.WriteAllText("IPList.json", "[{""ip"":""10.1.1.1"",""date"":""2026-12-01T10:00:00Z"",""status"":0}]")
        Using fresh As New FrmAudit
            ' A form never shown has registered no task, and the new directory has no Tasks
            ' folder, so False is expected.
            Assert.False(fresh.List_task())
        End Using
        Using f = Start()
            Assert.True(f.List_task())
            Assert.Equal({"10.1.1.1", "10.2.2.2"}, File.ReadAllLines("IPLogs.log"))
            Assert.Equal("Blocked IPs: 2", f.LblCountIP.Text)
            Assert.Equal("10.1.1.1", mVars.dtIp.Rows(0)("ip"))
            ' Once loaded, the task starts the program in its own folder.
            f.Create_task()
            Dim action As JToken = JObject.Parse(File.ReadAllText("Tasks/SQLServerAudit.json"))("Actions")(0)
            Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), action("WorkingDirectory").ToString)
        End Using
    End Sub

    <Fact>
    Sub FailedLoginsAreCountedToTheThreshold()
        NewWorkDir()
        mVars.intCountFailedLogin = 3
        mVars.bolRunCmd = False
        Using f = Start()
            AppendRecords("Application", Failed18456, Failed18456, Failed18456)
            WaitFor(Function() Shown(f).Contains("No CMD configured."))
            Assert.Equal(3, File.ReadAllLines("SQLAudit.log").Count(Function(l) l.EndsWith("[CLIENT: 10.1.2.3]")))
            Assert.Equal({1, 2, 3}, Shown(f).Where(Function(l) l.StartsWith("MSSQL - 10.1.2.3 : ")).Select(Function(l) CInt(l.Split(" "c)(4))))
            ' The command step comes once, when the count reaches the threshold of 3, not once per
            ' record.
            Assert.Single(Shown(f), "No CMD configured.")
        End Using
    End Sub

    <Fact>
    Sub BannedAddressesOtherQualifiersAndRdpRecordsAreNotCounted()
        NewWorkDir()
        mVars.intCountFailedLogin = 5
        File.WriteAllText("IPList.json", "[{""ip"":""10.1.2.3"",""date"":""" & DateTime.UtcNow.ToString("o") & """,""status"":1}]")
        Using f = Start()
            AppendRecords("Application", Failed18456, Failed18456.Replace("49152", "0"), Failed18456.Replace("10.1.2.3", "10.9.9.9"))
            ' Waiting for the one counted address makes the Application records be read before the
            ' Security record is added.
            WaitFor(Function() mVars.lstAddresses.Count = 1)
            AppendRecords("Security", "4625 0 An account failed to log on.")
            WaitFor(Function() File.ReadAllLines("SQLAudit.log").Last.EndsWith(" - RDP"))
            Assert.Equal({"10.9.9.9"}, mVars.lstAddresses)
            Assert.Equal(2, File.ReadAllLines("SQLAudit.log").Length)
        End Using
    End Sub

    <Fact>
    Sub TimerLiftsBansOlderThanTheBanLength()
        NewWorkDir()
        File.WriteAllText("IPList.json", "[{""ip"":""10.1.2.3"",""date"":""" & DateTime.UtcNow.AddMinutes(-2).ToString("o") & """,""status"":1}," &
                                         "{""ip"":""10.4.4.4"",""date"":""" & DateTime.UtcNow.ToString("o") & """,""status"":1}]")
        Using f = Start()
            f.TmrIP.Interval = 100
            WaitFor(Function() Shown(f).Contains("IP: 10.1.2.3 Removed from temp list."))
            Dim rows As JArray = JArray.Parse(File.ReadAllText("IPList.json"))
            ' The two-minute-old ban drops to status 0 while the one made just now stays at 1.
            Assert.Equal({0, 1}, rows.Select(Function(r) CInt(r("status"))))
        End Using
    End Sub

End Class
