<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAudit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAudit))
        Me.LstData = New System.Windows.Forms.ListBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LblCountIP = New System.Windows.Forms.Label()
        Me.LblCount = New System.Windows.Forms.Label()
        Me.TmrIP = New System.Windows.Forms.Timer(Me.components)
        Me.BtnData = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LstData
        '
        Me.LstData.FormattingEnabled = True
        Me.LstData.Location = New System.Drawing.Point(12, 39)
        Me.LstData.Name = "LstData"
        Me.LstData.Size = New System.Drawing.Size(516, 277)
        Me.LstData.TabIndex = 1
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "SQL Audit"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Abrir"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Cerrar"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(453, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Cfg"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'LblCountIP
        '
        Me.LblCountIP.AutoSize = True
        Me.LblCountIP.Location = New System.Drawing.Point(12, 320)
        Me.LblCountIP.Name = "LblCountIP"
        Me.LblCountIP.Size = New System.Drawing.Size(127, 13)
        Me.LblCountIP.TabIndex = 3
        Me.LblCountIP.Text = "Blocked IPs: 999,999"
        '
        'LblCount
        '
        Me.LblCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblCount.Location = New System.Drawing.Point(453, 320)
        Me.LblCount.Name = "LblCount"
        Me.LblCount.Size = New System.Drawing.Size(75, 15)
        Me.LblCount.TabIndex = 4
        Me.LblCount.Text = "999,999"
        Me.LblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnData
        '
        Me.BtnData.Location = New System.Drawing.Point(12, 12)
        Me.BtnData.Name = "BtnData"
        Me.BtnData.Size = New System.Drawing.Size(75, 23)
        Me.BtnData.TabIndex = 5
        Me.BtnData.Text = "Data"
        Me.BtnData.UseVisualStyleBackColor = True
        '
        'FrmAudit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 343)
        Me.Controls.Add(Me.BtnData)
        Me.Controls.Add(Me.LblCount)
        Me.Controls.Add(Me.LblCountIP)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LstData)
        Me.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAudit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Audit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LstData As ListBox
    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents ContextMenu1 As ContextMenu
    Friend WithEvents MenuItem1 As MenuItem
    Friend WithEvents MenuItem2 As MenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents LblCountIP As Label
    Friend WithEvents LblCount As Label
    Friend WithEvents TmrIP As Timer
    Friend WithEvents BtnData As Button
End Class
