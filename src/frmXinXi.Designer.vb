Partial Class frmXinXi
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

    Friend WithEvents lbXinXi As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbXinXi = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lbXinXi
        '
        Me.lbXinXi.Location = New System.Drawing.Point(16, 16)
        Me.lbXinXi.Name = "lbXinXi"
        Me.lbXinXi.Size = New System.Drawing.Size(360, 96)
        Me.lbXinXi.TabIndex = 0
        Me.lbXinXi.Text = "本工具用于对帐套中已启用的模块进行反启用：清除该模块在帐套数据库中的启用日期，" + _
            "并删除 ufSystem 中该帐套的模块登记。" + vbCrLf + vbCrLf + "注意：在进行模块反启用之前，请先作好帐套备份！"
        '
        'frmXinXi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(392, 128)
        Me.Controls.Add(Me.lbXinXi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmXinXi"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "信息"
        Me.ResumeLayout(False)

    End Sub

End Class
