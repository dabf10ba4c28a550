Partial Class frmGongJu
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbMsg As System.Windows.Forms.Label
    Friend WithEvents btQuXiao As System.Windows.Forms.Button
    Friend WithEvents btQueDing As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lvMoKuai As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btHelp As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGongJu))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lbMsg = New System.Windows.Forms.Label
        Me.btQuXiao = New System.Windows.Forms.Button
        Me.btQueDing = New System.Windows.Forms.Button
        Me.lvMoKuai = New System.Windows.Forms.ListView
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btHelp = New System.Windows.Forms.Button
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(8, 240)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 8)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        '
        'lbMsg
        '
        Me.lbMsg.Location = New System.Drawing.Point(8, 224)
        Me.lbMsg.Name = "lbMsg"
        Me.lbMsg.Size = New System.Drawing.Size(440, 16)
        Me.lbMsg.TabIndex = 30
        '
        'btQuXiao
        '
        Me.btQuXiao.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btQuXiao.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btQuXiao.Location = New System.Drawing.Point(248, 256)
        Me.btQuXiao.Name = "btQuXiao"
        Me.btQuXiao.Size = New System.Drawing.Size(80, 24)
        Me.btQuXiao.TabIndex = 33
        Me.btQuXiao.Text = "关 闭(&X)"
        '
        'btQueDing
        '
        Me.btQueDing.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btQueDing.Location = New System.Drawing.Point(136, 256)
        Me.btQueDing.Name = "btQueDing"
        Me.btQueDing.Size = New System.Drawing.Size(80, 24)
        Me.btQueDing.TabIndex = 32
        Me.btQueDing.Text = "反启用(&E)"
        '
        'lvMoKuai
        '
        Me.lvMoKuai.FullRowSelect = True
        Me.lvMoKuai.Location = New System.Drawing.Point(16, 24)
        Me.lvMoKuai.Name = "lvMoKuai"
        Me.lvMoKuai.Size = New System.Drawing.Size(400, 152)
        Me.lvMoKuai.TabIndex = 34
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lvMoKuai)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 184)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "请选择需要反启用的模块"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("楷体_GB2312", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(432, 24)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "注意：在进行模块反启用之前，请先作好帐套备份！"
        '
        'btHelp
        '
        Me.btHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btHelp.Location = New System.Drawing.Point(16, 256)
        Me.btHelp.Name = "btHelp"
        Me.btHelp.Size = New System.Drawing.Size(80, 24)
        Me.btHelp.TabIndex = 37
        Me.btHelp.Text = "帮 助(&H)"
        '
        'frmGongJu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btQuXiao
        Me.ClientSize = New System.Drawing.Size(458, 288)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbMsg)
        Me.Controls.Add(Me.btQuXiao)
        Me.Controls.Add(Me.btQueDing)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGongJu"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "财务通－反启用模块"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
