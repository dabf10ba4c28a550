' Lists six accounting modules with the start value each one stores in the accinformation table,
' and lets the user reset one selected module. On load, the form takes its title from the
' executable name, builds three list columns and fills the list through AddlvMoKuai. The confirm
' button reads the module code and status back from the selected row's subitems, so the column
' order set on load must match those indexes. A reset first clears the module's accinformation
' value. It then switches clsCN.DBName to delete the account's module row and restores DBName from
' the ZhangTaoKu setting.
Partial Class frmGongJu

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub frmGongJu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Replace strips ".exe" (case-sensitive). LastIndexOf is zero-based and Mid is one-based,
        ' so adding 2 starts right after the last backslash: "C:\Tools\Abc.exe" becomes
        ' "C:\Tools\Abc", the last backslash is at index 8, Mid from 10 gives "Abc".
        MyName = Replace(Application.ExecutablePath, ".exe", "")
        MyName = Mid(MyName, MyName.LastIndexOf("\") + 2)
        Me.Text = MyName

        ' btQueDing_Click reads SubItems(1) as the code and SubItems(2) as the status, so these
        ' columns must stay in this order.
        lvMoKuai.View = View.Details
        lvMoKuai.Columns.Add("模块名称", 140, HorizontalAlignment.Left)
        lvMoKuai.Columns.Add("代码", 100, HorizontalAlignment.Left)
        lvMoKuai.Columns.Add("当前状态", 100, HorizontalAlignment.Right)

        AddlvMoKuai()
    End Sub

    Private Sub AddlvMoKuai()
        ' Clearing first keeps repeated calls from duplicating rows.
        lvMoKuai.Items.Clear()

        Dim Sql As String
        Dim Conn As SqlClient.SqlConnection
        Dim dr As SqlClient.SqlDataReader
        Dim MBD As String

        Dim lvi As New ListViewItem

        'GL
        lvi.Text = "总帐系统"
        lvi.SubItems.Add("GL")
        ' One connection serves all six lookups and is closed at the end; each reader is closed
        ' before the next GetDR call on the same Conn.
        Conn = clsCN.ConnSQL
        Sql = "SELECT cValue FROM accinformation WHERE cSysID = 'GL' and cName = 'dGLStartDate'"
        dr = clsCN.GetDR(Sql, Conn)
        ' When no row matches, MBD keeps its earlier value; here it is still unassigned, which
        ' compares equal to "" in VB, so the module shows as not enabled.
        If dr.Read Then
            MBD = Trim(dr("cValue").ToString)
        End If
        dr.Close()
        If MBD = "" Then
            MBD = "未启用"
        End If
        ' Any non-empty cValue is shown as stored, so the status column holds raw text rather than
        ' a parsed date.
        lvi.SubItems.Add(MBD)
        lvMoKuai.Items.Add(lvi)
        lvi = Nothing

        'WA
        lvi = New ListViewItem
        lvi.Text = "工资系统"
        lvi.SubItems.Add("WA")

        ' Reset so a previous module's value cannot carry over when this query returns no row.
        MBD = ""
        Sql = "SELECT cValue FROM accinformation WHERE cSysID = 'WA' and cName = 'dWAStartDate'"
        dr = clsCN.GetDR(Sql, Conn)
        If dr.Read Then
            MBD = Trim(dr("cValue").ToString)
        End If
        dr.Close()
        If MBD = "" Then
            MBD = "未启用"
        End If
        lvi.SubItems.Add(MBD)
        lvMoKuai.Items.Add(lvi)
        lvi = Nothing

        'FA
        lvi = New ListViewItem
        lvi.Text = "固定资产"
        lvi.SubItems.Add("FA")

        MBD = ""
        Sql = "SELECT cValue FROM accinformation WHERE cSysID = 'FA' and cName = 'dStartDate'"
        dr = clsCN.GetDR(Sql, Conn)
        If dr.Read Then
            MBD = Trim(dr("cValue").ToString)
        End If
        dr.Close()
        If MBD = "" Then
            MBD = "未启用"
        End If
        lvi.SubItems.Add(MBD)
        lvMoKuai.Items.Add(lvi)
        lvi = Nothing

        'PU
        lvi = New ListViewItem
        lvi.Text = "采购系统"
        lvi.SubItems.Add("PU")

        MBD = ""
        ' PU and SA are looked up by cID rather than cName, matching the keys their reset
        ' statements in btQueDing_Click use.
        Sql = "SELECT cValue FROM accinformation WHERE cSysID = 'PU' and cID = '122'"
        dr = clsCN.GetDR(Sql, Conn)
        If dr.Read Then
            MBD = Trim(dr("cValue").ToString)
        End If
        dr.Close()
        If MBD = "" Then
            MBD = "未启用"
        End If
        lvi.SubItems.Add(MBD)
        lvMoKuai.Items.Add(lvi)
        lvi = Nothing

        'SA
        lvi = New ListViewItem
        lvi.Text = "销售系统"
        lvi.SubItems.Add("SA")

        MBD = ""
        Sql = "SELECT cValue FROM accinformation WHERE cSysID = 'SA' and cID = '143'"
        dr = clsCN.GetDR(Sql, Conn)
        If dr.Read Then
            MBD = Trim(dr("cValue").ToString)
        End If
        dr.Close()
        If MBD = "" Then
            MBD = "未启用"
        End If
        lvi.SubItems.Add(MBD)
        lvMoKuai.Items.Add(lvi)
        lvi = Nothing

        'IA
        lvi = New ListViewItem
        lvi.Text = "存货核算"
        lvi.SubItems.Add("IA")

        MBD = ""
        Sql = "SELECT cValue FROM accinformation WHERE cSysID = 'IA' and cName = 'dIAStartDate'"
        dr = clsCN.GetDR(Sql, Conn)
        If dr.Read Then
            MBD = Trim(dr("cValue").ToString)
        End If
        dr.Close()
        If MBD = "" Then
            MBD = "未启用"
        End If
        lvi.SubItems.Add(MBD)
        lvMoKuai.Items.Add(lvi)
        lvi = Nothing
        Conn.Close()
    End Sub

    Private Sub btQueDing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQueDing.Click
        ' Only the first selected item is used below.
        If lvMoKuai.SelectedItems.Count = 0 Then
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = "请选择需要反启用的模块。"
            lvMoKuai.Focus()
            Exit Sub
        End If

        Dim Conn As SqlClient.SqlConnection
        Dim Sql As String
        Dim MoKuai As String
        Dim MKDM As String
        Dim QYZT As String

        MoKuai = Me.lvMoKuai.SelectedItems.Item(0).Text
        MKDM = Me.lvMoKuai.SelectedItems.Item(0).SubItems(1).Text
        QYZT = Me.lvMoKuai.SelectedItems.Item(0).SubItems(2).Text

        '判断当前模块是否启用
        If QYZT = "未启用" Then
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = MoKuai + "尚未启用，不需要反启用。"
            lvMoKuai.Focus()
            Exit Sub
        End If

        ' Each code listed by AddlvMoKuai has a case here.
        Select Case MKDM
            Case "GL"
                Sql = "UPDATE accinformation SET cValue = NULL WHERE cSysID = 'GL' and cID = '01'"
            Case "WA"
                Sql = "UPDATE accinformation SET cValue = NULL WHERE cSysID = 'WA' and cID = '05'"
            Case "FA"
                ' FA writes an empty string over three rows instead of NULL; both read back as ""
                ' after ToString and Trim, so the list shows either as not enabled.
                Sql = "UPDATE accinformation SET cValue = '' WHERE cSysID = 'FA' and cID in ('03','05','06')"
            Case "PU"
                Sql = "UPDATE accinformation SET cValue = NULL WHERE cSysID = 'PU' and cID = '122'"
            Case "SA"
                Sql = "UPDATE accinformation SET cValue = NULL WHERE cSysID = 'SA' and cID = '143'"
            Case "IA"
                Sql = "UPDATE accinformation SET cValue = NULL WHERE cSysID = 'IA' and cName = 'dIAStartDate'"
        End Select

        ' On failure the method exits before DBName is changed, so nothing needs restoring.
        If clsCN.ExecSQL(Sql) = False Then
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = "反启用" + MoKuai + "失败！"
            Exit Sub
        End If

        ' The delete targets the ufSystem database; DBName is set back to the account set's
        ' database afterwards.
        clsCN.DBName = "ufSystem"
        Conn = clsCN.ConnSQL

        ' Single quotes are doubled so ZhangTaoHao and MKDM stay inside their string literals.
        Sql = "DELETE FROM ua_account_sub WHERE cacc_id = '" + Replace(ZhangTaoHao, "'", "''") + "' AND cSub_ID = '" + Replace(MKDM, "'", "''") + "'"

        If clsCN.ExecSQL(Sql) Then
            lbMsg.ForeColor = OKColor
            lbMsg.Text = "反启用" + MoKuai + "成功。"
        Else
            lbMsg.ForeColor = ErrColor
            lbMsg.Text = "反启用" + MoKuai + "失败！"
        End If
        ' Runs whether or not the delete succeeded, so later clsCN calls go back to the account
        ' set's database.
        clsCN.DBName = ConfigurationManager.AppSettings("ZhangTaoKu")
        Conn.Close()
    End Sub

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
        ' A new, modeless instance opens on every click.
        Dim frm As New frmXinXi
        frm.Show()
    End Sub
End Class
