<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.DgvIp = New System.Windows.Forms.DataGridView()
        Me.TxbAddress = New System.Windows.Forms.TextBox()
        Me.BtnLookup = New System.Windows.Forms.Button()
        Me.TxbInfo = New System.Windows.Forms.TextBox()
        CType(Me.DgvIp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DgvIp
        '
        Me.DgvIp.AllowUserToAddRows = False
        Me.DgvIp.AllowUserToDeleteRows = False
        Me.DgvIp.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DgvIp.Location = New System.Drawing.Point(12, 12)
        Me.DgvIp.MultiSelect = False
        Me.DgvIp.Name = "DgvIp"
        Me.DgvIp.ReadOnly = True
        Me.DgvIp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgvIp.Size = New System.Drawing.Size(360, 320)
        Me.DgvIp.TabIndex = 0
        '
        'TxbAddress
        '
        Me.TxbAddress.Location = New System.Drawing.Point(384, 12)
        Me.TxbAddress.Name = "TxbAddress"
        Me.TxbAddress.Size = New System.Drawing.Size(200, 20)
        Me.TxbAddress.TabIndex = 1
        '
        'BtnLookup
        '
        Me.BtnLookup.Location = New System.Drawing.Point(590, 10)
        Me.BtnLookup.Name = "BtnLookup"
        Me.BtnLookup.Size = New System.Drawing.Size(75, 23)
        Me.BtnLookup.TabIndex = 2
        Me.BtnLookup.Text = "Lookup"
        Me.BtnLookup.UseVisualStyleBackColor = True
        '
        'TxbInfo
        '
        Me.TxbInfo.Location = New System.Drawing.Point(384, 39)
        Me.TxbInfo.Multiline = True
        Me.TxbInfo.Name = "TxbInfo"
        Me.TxbInfo.ReadOnly = True
        Me.TxbInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxbInfo.Size = New System.Drawing.Size(281, 293)
        Me.TxbInfo.TabIndex = 3
        '
        'FrmData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 344)
        Me.Controls.Add(Me.TxbInfo)
        Me.Controls.Add(Me.BtnLookup)
        Me.Controls.Add(Me.TxbAddress)
        Me.Controls.Add(Me.DgvIp)
        Me.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.Name = "FrmData"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data"
        CType(Me.DgvIp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DgvIp As DataGridView
    Friend WithEvents TxbAddress As TextBox
    Friend WithEvents BtnLookup As Button
    Friend WithEvents TxbInfo As TextBox
End Class
