' Tests of the list, 反启用, 帮 助 and 关 闭, run through Sub Main, frmGongJu and clsCN, against the SQL Server
' stand-in; run.sh starts it on STANDIN_DATA and each test rebuilds its databases from STANDIN_SCRIPT.
Public Class GongJuTests
    Private ReadOnly Data As String = Environment.GetEnvironmentVariable("STANDIN_DATA")

    Public Sub New()
        ' xUnit creates a new instance for each test, so every test starts from freshly built
        ' databases, including the table that the refusal test drops.
        SqlStandIn.RunScript(Data, File.ReadAllText(Environment.GetEnvironmentVariable("STANDIN_SCRIPT")))
    End Sub

    ' Runs Sub Main and Job on its window once it shows; closes the window a second later if Job
    ' left it open. True when the window was closed before that.
    Private Function RunMain(ByVal Job As Action(Of frmGongJu)) As Boolean
        Dim frm As frmGongJu = Nothing
        Dim Err As Exception = Nothing
        Dim Ticks As Integer = 0
        ' The WinForms timer ticks on the UI thread inside ShowDialog's message loop while Main is
        ' blocked. Tick 1 comes after about 100 ms and runs Job, and tick 10 comes after about 1 s
        ' and forces a close.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Ticks += 1
                               If Ticks = 1 Then
                                   Try
                                       ' Single throws unless exactly one visible frmGongJu
                                       ' exists. That exception, like any assertion failure in
                                       ' Job, is stored in Err instead of escaping the timer
                                       ' handler.
                                       frm = Application.OpenForms.OfType(Of frmGongJu)().Single(Function(f) f.Visible)
                                       Job(frm)
                                   Catch ex As Exception
                                       Err = ex
                                   End Try
                               ElseIf Ticks = 10 Then
                                   frm.Close()
                               End If
                           End Sub
        t.Start()
        Try
            ' Main returns only when frmGongJu closes, either through Job or at tick 10.
            Main()
        Finally
            t.Stop()
        End Try
        ' Rethrows with the original stack trace, so a failed assertion inside Job fails the test.
        If Err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Err).Throw()
        ' A window closed by Job stops the timer before tick 10, giving True. A window forced shut
        ' at tick 10 leaves Ticks at 10, giving False.
        Return Ticks < 10
    End Function

    Private Function Query(ByVal Db As String, ByVal Sql As String) As String()
        Dim Rows As New List(Of String)
        Using Conn As New SqliteConnection("Data Source=" + Path.Combine(Data, Db + ".db")), cmd As New SqliteCommand(Sql, Conn)
            Conn.Open()
            Using dr As SqliteDataReader = cmd.ExecuteReader()
                Do While dr.Read()
                    Rows.Add(dr.GetString(0))
                Loop
            End Using
        End Using
        Return Rows.ToArray()
    End Function

    <Fact>
    Public Sub StartListsTheSixModulesWithTheirStartDates()
        Dim Rows As String() = Nothing
        ' Each item becomes "name code date". The expected 采购系统 row shows 未启用 in place of a date.
        RunMain(Sub(frm) Rows = frm.lvMoKuai.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text + " " + i.SubItems(1).Text + " " + i.SubItems(2).Text).ToArray())
        Assert.Equal({"总帐系统 GL 2024-01-01", "工资系统 WA 2024-02-01", "固定资产 FA 2024-03-01", "采购系统 PU 未启用", "销售系统 SA 2024-01-15", "存货核算 IA 2024-04-01"}, Rows)
    End Sub

    <Fact>
    Public Sub UnEnableClearsTheStartDateAndTheRegistrationTwiceInOneWindow()
        RunMain(Sub(frm)
                    ' Item 2 (固定资产) and then item 0 (总帐系统) are processed to check that a second
                    ' 反启用 works in the same window. Deselecting after each one leaves only one
                    ' item selected at a time.
                    For Each i As Integer In {2, 0}
                        frm.lvMoKuai.Items(i).Selected = True
                        frm.btQueDing.PerformClick()
                        Assert.Equal("反启用" + frm.lvMoKuai.Items(i).Text + "成功。", frm.lbMsg.Text)
                        Assert.Equal(OKColor, frm.lbMsg.ForeColor)
                        frm.lvMoKuai.Items(i).Selected = False
                    Next
                End Sub)
        Assert.Equal({"GL01:NULL", "GL02:12", "WA05:2024-02-01", "FA03:", "FA05:", "FA06:", "PU122:NULL", "SA143:2024-01-15", "IA07:2024-04-01"},
                     Query("ZT001", "SELECT cSysID || cID || ':' || ifnull(cValue, 'NULL') FROM accinformation"))
        ' The remaining 002GL row shows that the deletion touches only the configured account
        ' set's registrations.
        Assert.Equal({"001WA", "001SA", "001IA", "002GL"}, Query("ufSystem", "SELECT cAcc_Id || cSub_Id FROM ua_account_sub"))
    End Sub

    <Fact>
    Public Sub UnEnableRefusesNothingSelectedANotEnabledModuleAndAFailedStatement()
        RunMain(Sub(frm)
                    ' Dropping the table makes the next statement fail, so ExecSQL returns False
                    ' and the form reports failure.
                    Query("ZT001", "DROP TABLE accinformation")
                    frm.lvMoKuai.Items(0).Selected = True
                    frm.btQueDing.PerformClick()
                    Assert.Equal("反启用总帐系统失败！", frm.lbMsg.Text)
                    Assert.Equal(ErrColor, frm.lbMsg.ForeColor)
                    frm.lvMoKuai.Items(0).Selected = False
                    frm.btQueDing.PerformClick()
                    Assert.Equal("请选择需要反启用的模块。", frm.lbMsg.Text)
                    frm.lvMoKuai.Items(3).Selected = True
                    frm.btQueDing.PerformClick()
                    Assert.Equal("采购系统尚未启用，不需要反启用。", frm.lbMsg.Text)
                End Sub)
        ' All six registrations remain, so none of the three refused attempts deleted anything.
        Assert.Equal(6, Query("ufSystem", "SELECT cSub_Id FROM ua_account_sub").Length)
    End Sub

    <Fact>
    Public Sub HelpOpensTheInfoWindow()
        RunMain(Sub(frm)
                    frm.btHelp.PerformClick()
                    ' Single fails the test unless exactly one frmXinXi is open after the click.
                    Dim XinXi As frmXinXi = Application.OpenForms.OfType(Of frmXinXi)().Single()
                    XinXi.Close()
                End Sub)
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheWindow()
        ' True only if the button closed the window before RunMain's one-second timeout.
        Assert.True(RunMain(Sub(frm) frm.btQuXiao.PerformClick()))
    End Sub
End Class
