Public Class SettingsAndDataTests
    ' The IP information stand-in, as .ci/run starts it: mono stubs/ipapi/.../ipapi.exe 8045
    Const IpApiUrl As String = "http://127.0.0.1:8045"

    <Fact>
    Sub SettingsDialogSavesAndReadsBackWithThePasswordHidden()
        NewWorkDir()
        Using dlg As New FrmCfg
            dlg.Show()
            dlg.TxbPass.Text = "contraseña-s3cret"
            dlg.TxbLogins.Text = "7"
            dlg.CboType.SelectedIndex = 0
            dlg.CheckBox1.Checked = True
            dlg.SaveData()
        End Using
        Assert.True(mVars.bolSave)
        Assert.DoesNotContain("contraseña-s3cret", File.ReadAllText("Cfg.json"))
        mVars.strMPass = ""
        mVars.intCountFailedLogin = 1
        mVars.intSystem = 1
        mVars.bolRunCmd = False
        Using dlg As New FrmCfg
            dlg.Show()
            Assert.Equal("contraseña-s3cret", dlg.TxbPass.Text)
            Assert.Equal("7", dlg.TxbLogins.Text)
            Assert.Equal(0, dlg.CboType.SelectedIndex)
            Assert.True(dlg.CheckBox1.Checked)
        End Using
    End Sub

    <Fact>
    Sub SettingsDialogStaysOpenWhenItCannotSave()
        NewWorkDir()
        ' A folder named Cfg.json makes the write throw, so saving fails and the dialog is
        ' expected to stay open.
        Directory.CreateDirectory("Cfg.json")
        Using dlg As New FrmCfg
            dlg.Show()
            dlg.Button1.PerformClick()
            Assert.False(mVars.bolSave)
            Assert.True(dlg.Visible)
        End Using
    End Sub

    <Fact>
    Sub LookupFillsIpQueryFromTheService()
        Dim q As IpQuery = FrmData.QueryIp(IpApiUrl, "8.8.8.8")
        Assert.Equal(200, q.status)
        Assert.InRange(q.RateLimit, 0, 44)
        Assert.InRange(q.x_ttl, 1, 60)
        Assert.Equal("success", q.ipInfo.status)
        Assert.Equal("8.8.8.8", q.ipInfo.query)
    End Sub

    <Fact>
    Sub LookupOfAPrivateAddressFails()
        Dim q As IpQuery = FrmData.QueryIp(IpApiUrl, "10.1.2.3")
        Assert.Equal("fail", q.ipInfo.status)
        Assert.Equal("private range", q.ipInfo.message)
        Assert.Equal("10.1.2.3", q.ipInfo.query)
    End Sub
End Class
