<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmCfg
    Inherits System.Windows.Forms.Form

    'Form Overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCfg))
        Me.TxbUser = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxbPass = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxbIpAddress = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxbList = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxbTimeOut = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxbCmd = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxbLogins = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxbExcludedIPs = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxbPSCmd = New System.Windows.Forms.TextBox()
        Me.CboType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxbUser
        '
        Me.TxbUser.Location = New System.Drawing.Point(15, 38)
        Me.TxbUser.Name = "TxbUser"
        Me.TxbUser.Size = New System.Drawing.Size(49, 20)
        Me.TxbUser.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Username"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(83, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Password"
        '
        'TxbPass
        '
        Me.TxbPass.Location = New System.Drawing.Point(86, 38)
        Me.TxbPass.Name = "TxbPass"
        Me.TxbPass.Size = New System.Drawing.Size(70, 20)
        Me.TxbPass.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(266, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Fw IPAddress"
        '
        'TxbIpAddress
        '
        Me.TxbIpAddress.Location = New System.Drawing.Point(269, 38)
        Me.TxbIpAddress.Name = "TxbIpAddress"
        Me.TxbIpAddress.Size = New System.Drawing.Size(100, 20)
        Me.TxbIpAddress.TabIndex = 4
        Me.TxbIpAddress.Text = "192.168.0.1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(386, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Add to List"
        '
        'TxbList
        '
        Me.TxbList.Location = New System.Drawing.Point(389, 38)
        Me.TxbList.Name = "TxbList"
        Me.TxbList.Size = New System.Drawing.Size(100, 20)
        Me.TxbList.TabIndex = 6
        Me.TxbList.Text = "Blacklist"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(502, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Timeout"
        '
        'TxbTimeOut
        '
        Me.TxbTimeOut.Location = New System.Drawing.Point(505, 38)
        Me.TxbTimeOut.Name = "TxbTimeOut"
        Me.TxbTimeOut.Size = New System.Drawing.Size(37, 20)
        Me.TxbTimeOut.TabIndex = 8
        Me.TxbTimeOut.Text = "24:00"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Firewall Cmd"
        '
        'TxbCmd
        '
        Me.TxbCmd.Location = New System.Drawing.Point(15, 87)
        Me.TxbCmd.Name = "TxbCmd"
        Me.TxbCmd.Size = New System.Drawing.Size(702, 20)
        Me.TxbCmd.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(169, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Failed Logins"
        '
        'TxbLogins
        '
        Me.TxbLogins.Location = New System.Drawing.Point(172, 38)
        Me.TxbLogins.Name = "TxbLogins"
        Me.TxbLogins.Size = New System.Drawing.Size(29, 20)
        Me.TxbLogins.TabIndex = 12
        Me.TxbLogins.Text = "5"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(15, 12)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(170, 17)
        Me.CheckBox1.TabIndex = 14
        Me.CheckBox1.Text = "Run CMD on failed logins"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(729, 33)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 15
        Me.Button1.Text = "Save"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(548, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "HH:mm"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TxbIpAddress)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TxbList)
        Me.GroupBox1.Controls.Add(Me.TxbPass)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TxbUser)
        Me.GroupBox1.Controls.Add(Me.TxbTimeOut)
        Me.GroupBox1.Controls.Add(Me.TxbLogins)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TxbCmd)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 100)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(809, 126)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Mikrotik"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Exclude IPs"
        '
        'TxbExcludedIPs
        '
        Me.TxbExcludedIPs.Location = New System.Drawing.Point(15, 65)
        Me.TxbExcludedIPs.Name = "TxbExcludedIPs"
        Me.TxbExcludedIPs.Size = New System.Drawing.Size(439, 20)
        Me.TxbExcludedIPs.TabIndex = 17
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.TxbPSCmd)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 232)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(809, 81)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Windows Firewall"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 22)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(79, 13)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "Firewall Cmd"
        '
        'TxbPSCmd
        '
        Me.TxbPSCmd.Location = New System.Drawing.Point(10, 38)
        Me.TxbPSCmd.Name = "TxbPSCmd"
        Me.TxbPSCmd.Size = New System.Drawing.Size(789, 20)
        Me.TxbPSCmd.TabIndex = 10
        Me.TxbPSCmd.Text = "New-NetFirewallRule -RemoteAddress $ipaddress -DisplayName ""Block Remote $ipaddre" &
    "ss"" -Direction inbound -Profile Any -Action Block"
        '
        'CboType
        '
        Me.CboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboType.FormattingEnabled = True
        Me.CboType.Items.AddRange(New Object() {"Mikrotik", "Windows Firewall"})
        Me.CboType.Location = New System.Drawing.Point(194, 31)
        Me.CboType.Name = "CboType"
        Me.CboType.Size = New System.Drawing.Size(121, 21)
        Me.CboType.TabIndex = 19
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(191, 13)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(97, 13)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Firewall System"
        '
        'FrmCfg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(828, 320)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.CboType)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TxbExcludedIPs)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCfg"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmCfg"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TxbUser As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TxbPass As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxbIpAddress As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TxbList As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxbTimeOut As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TxbCmd As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TxbLogins As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TxbExcludedIPs As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label17 As Label
    Friend WithEvents TxbPSCmd As TextBox
    Friend WithEvents CboType As ComboBox
    Friend WithEvents Label10 As Label
End Class
