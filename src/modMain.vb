''' <summary>
''' Starts the program: takes the account-set number and database name from appSettings, points
''' clsCN at that database, and shows frmGongJu modally until it closes.
''' </summary>
Module modMain
    Public MyName As String
    '帐套号，反启用时删除 ufSystem 中该帐套的模块登记
    Public ZhangTaoHao As String
    Public ErrColor As Color = Color.Red
    Public OKColor As Color = Color.Blue

    Public Sub Main()
        '帐套号和帐套数据库名取自配置文件；SQL Server 连接由 clsCN 从配置文件读取
        ZhangTaoHao = ConfigurationManager.AppSettings("ZhangTaoHao")
        clsCN.DBName = ConfigurationManager.AppSettings("ZhangTaoKu")

        Dim frm As New frmGongJu
        frm.ShowDialog()
    End Sub
End Module
