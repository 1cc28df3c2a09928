''' <summary>
''' Loads the stored settings into the controls when the form opens and, on Button1, writes the
''' controls back and saves them. SaveData fills the shared settings and puts SaveCfgData's result
''' in bolSave, which Button1 checks before closing.
''' </summary>
Public Class FrmCfg
    Dim bolClick As Boolean = False

    Private Sub FrmCfg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CboType.SelectedIndex = 1
        TxbPass.UseSystemPasswordChar = True
        ReadCFGData()
        TxbUser.Text = strMUser
        TxbPass.Text = strMPass
        TxbIpAddress.Text = strMAddr
        TxbList.Text = strMList
        TxbTimeOut.Text = strTimeOut
        TxbCmd.Text = strCmdBlacklist
        TxbLogins.Text = intCountFailedLogin.ToString
        CheckBox1.Checked = bolRunCmd
        TxbExcludedIPs.Text = strMExcludedIPs
        TxbPSCmd.Text = strCmdPSBlacklist
        CboType.SelectedIndex = intSystem
    End Sub

    Public Sub SaveData()
        strMUser = TxbUser.Text
        strMPass = TxbPass.Text
        strMAddr = TxbIpAddress.Text
        strMList = TxbList.Text
        strTimeOut = TxbTimeOut.Text
        strCmdBlacklist = TxbCmd.Text
        ' Only the excluded-IP text is trimmed; the other fields are stored exactly as typed.
        strMExcludedIPs = TxbExcludedIPs.Text.Trim
        strCmdPSBlacklist = TxbPSCmd.Text
        intSystem = CboType.SelectedIndex
        ' Text that is not numeric falls back to 5, so "abc" gives 5 and "3" gives 3.
        If IsNumeric(TxbLogins.Text) Then
            intCountFailedLogin = CInt(TxbLogins.Text)
        Else
            intCountFailedLogin = 5
        End If
        bolRunCmd = CheckBox1.Checked
        bolSave = SaveCfgData()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SaveData()
        ' If the save fails, the form stays open with its edits.
        If bolSave Then Me.Close()
    End Sub

    Private Sub Label2_DoubleClick(sender As Object, e As EventArgs) Handles Label2.DoubleClick
        ' bolClick starts False, so the first double-click shows the password and the next one
        ' masks it again.
        TxbPass.UseSystemPasswordChar = bolClick
        bolClick = Not (bolClick)
    End Sub

End Class
