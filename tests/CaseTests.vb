' The base: start, the case register and its forms, backup, update and the licence gate.
Public Class CaseTests

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test starts from Fresh: no
    ''' database file, no mail in the pickup folder, no opened log, and the project loaded anew.
    ''' </summary>
    Public Sub New()
        Fresh()
    End Sub

    <Fact>
    Public Sub StartShowsGreetingCountsAndDueCases()
        Open("主窗口")
        ' With no cases yet, both counters read zero and the reminder list is empty.
        Assert.Equal({"0件", "0万元"}, {Ctl("提醒", "Label8").Text, Ctl("提醒", "Labelm").Text})
        Assert.Empty(Tables("提醒").Rows)
        Dim today = Date.Today
        ' This open case gives three reminders: a hearing tomorrow, a proof deadline in three
        ' days, and a planned step tomorrow through the progress row added below. Its win and the
        ' 50000 recovered make the counters read 1件 and 5万元, since 50000 / 10000 = 5.
        Dim c = NewCase("借款案", "开庭时间", today.AddDays(1).AddHours(10), "案件结果", "胜诉", "客户挽回损失", 50000, "举证期限日", today.AddDays(3))
        ' The judgment was served five days ago and the reminder shows 10 days left, so its
        ' deadline falls 15 days after service.
        NewCase("买卖案", "案件类型", "民事", "判决送达时间", today.AddDays(-5), "扩展1", "进行中")
        ' A closed case gives no reminder and is not counted. Only the two open cases make 2件, and
        ' this hearing tomorrow is not among the four reminders.
        NewCase("旧案", "开庭时间", today.AddDays(1).AddHours(10), "扩展1", "已结案")
        Dim p = DataTables("案件进展").AddNew()
        ' The step belongs to the case through 案件ID, which holds the case row's _Identify.
        p("案件ID") = c("_Identify") : p("案件进展") = "调取证据" : p("计划开始时间") = today.AddDays(1).AddHours(9)
        DataTables("案件进展").Save()
        ' Reload loads the saved rows again, as at program start. The main window then opens and
        ' brings up the reminder form.
        Reload()
        Open("主窗口")
        Assert.True(Forms("提醒").Opened)
        Assert.Equal("律师 律师 您好!", Ctl("提醒", "Label3").Text)
        Assert.Contains(today.ToString("M月d日"), CStr(Ctl("提醒", "Label4").Text))
        Assert.Equal("2件", Ctl("提醒", "Label8").Text)
        Assert.Equal("1件", Ctl("提醒", "Labelwin").Text)
        Assert.Equal("5万元", Ctl("提醒", "Labelm").Text)
        ' Each reminder reads as case name, a colon and its text, so the checks below match on
        ' prefixes and one suffix.
        Dim due = Tables("提醒").Rows.Select(Function(r) r("案件名称") & ":" & r("提醒事项")).ToList()
        Assert.Equal(4, due.Count)
        Assert.Contains(due, Function(s) s.StartsWith("借款案:于明天"))
        Assert.Contains(due, Function(s) s.StartsWith("借款案:举证期限于"))
        Assert.Contains(due, Function(s) s.StartsWith("买卖案:判决送达日") AndAlso s.EndsWith("还有10天!"))
        Assert.Contains(due, Function(s) s.StartsWith("借款案:调取证据计划于明天"))
        Forms("提醒").Close()
        ' Closing the reminder form empties the reminder table.
        Assert.Empty(DataTables("提醒").DataRows)
    End Sub

    <Fact>
    Public Sub QueryFiltersByNameNumberYearAndStatus()
        ' The first case has 民初 in its number and the second has it only in its remarks. Both turn
        ' up for the number query below, so that query also looks at the remarks.
        NewCase("甲借款案", "案号", "(2025)民初1号", "受理日期", New Date(2025, 3, 1))
        NewCase("乙买卖案", "备注", "民初2号", "受理日期", New Date(2024, 5, 1))
        NewCase("丙借款案", "受理日期", New Date(2024, 6, 1), "扩展1", "已结案")
        Open("案件信息")
        Assert.Equal({"甲借款案", "乙买卖案"}, Tables("案件信息").Rows.Select(Function(r) CStr(r("案件名称"))))
        Dim query = Function(name As String, number As String, year As String, state As String)
                        Ctl("案件信息", "TextBox11").Text = name
                        Ctl("案件信息", "TextBox14").Text = number
                        Ctl("案件信息", "ComboBox1").Text = year
                        Ctl("案件信息", "ComboBox2").Text = state
                        Click("案件信息", "查询")
                        ' The names are sorted before joining, so the checks do not rest on the
                        ' grid's row order.
                        Return String.Join(",", Tables("案件信息").Rows.Select(Function(r) CStr(r("案件名称"))).OrderBy(Function(s) s))
                    End Function
        Assert.Equal("丙借款案,甲借款案", query("借款", "", "", ""))
        Assert.Equal("乙买卖案,甲借款案", query("", "民初", "", ""))
        Assert.Equal("丙借款案,乙买卖案", query("", "", "2024", ""))
        Assert.Equal("丙借款案", query("", "", "", "已结案"))
        ' Name, year and status combine, and the status 结案 still finds the case marked 已结案.
        Assert.Equal("丙借款案", query("借款", "", "2024", "结案"))
        ' With every box empty, the query lists all three cases, the closed one included.
        Assert.Equal("丙借款案,乙买卖案,甲借款案", query("", "", "", ""))
    End Sub

    <Fact>
    Public Sub AddCaseInCaseForm()
        ' The existing case's source becomes the only entry of the source list on the edit form.
        NewCase("旧案", "案件来源", "老客户")
        Open("案件信息")
        Click("案件信息", "新增")
        Assert.True(Forms("案件编辑").Opened)
        ' 新增 opens the edit form on a new row that is already set to civil and in progress.
        Assert.Equal("民事", Tables("案件信息").Current("案件类型"))
        Assert.Equal("进行中", Tables("案件信息").Current("扩展1"))
        Assert.Equal("老客户", Ctl("案件编辑", "ComboBox1").ComboList)
        Ctl("案件编辑", "DropBox1").OpenDropdown()
        Dim tree As WinForm.TreeView = Ctl("案由选择", "TreeView1")
        ' Picking a node three levels down closes the picker and writes its cause into the row.
        tree.SelectedNode = CType(tree, SWF.TreeView).Nodes(0).Nodes(0).Nodes(0)
        Assert.False(Forms("案由选择").Opened)
        Assert.Equal("借款合同纠纷", Tables("案件信息").Current("案由分类"))
        ' Saving checks the name first and then the defendant, giving one message per click.
        Assert.Equal({"请输入案件名称!"}, Click("案件编辑", "保存"))
        Ctl("案件编辑", "案件名称").Text = "新案"
        Assert.Equal({"请输入被告借款人!"}, Click("案件编辑", "保存"))
        Ctl("案件编辑", "当事人").Text = "李四"
        Ctl("案件编辑", "受理日期").Value = New Date(2026, 1, 10)
        Ctl("案件编辑", "开庭时间").Value = New Date(2026, 2, 1, 9, 0, 0)
        ' 增加3 adds an opposing party row under the new case, and it is saved with the case.
        Click("案件编辑", "增加3")
        Tables("案件信息.对方当事人").Current("名称") = "某银行"
        Assert.Equal({"保存成功!"}, Click("案件编辑", "保存"))
        Click("案件信息", "新增")
        ' A second new case starts without the hearing time entered for the first.
        Assert.Equal(DBNull.Value, Ctl("案件编辑", "开庭时间").Value)
        Ctl("案件编辑", "案件名称").Text = "乙案"
        Ctl("案件编辑", "当事人").Text = "林某"
        Ctl("案件编辑", "受理日期").Value = New Date(2026, 5, 20)
        Ctl("案件编辑", "开庭时间").Value = New Date(2026, 2, 1, 9, 0, 0)
        Ctl("案件编辑", "法官").Text = "刘法官"
        Assert.Equal({"保存成功!"}, Click("案件编辑", "保存"))
        Reload()
        Dim saved = DataTables("案件信息").Find("案件名称='新案'")
        ' The first case kept its cause and has no judge, so the judge set on the second case did
        ' not reach it.
        Assert.Equal("借款合同纠纷|", saved("案由分类") & "|" & saved("法官"))
        ' Both cases saved the same hearing time.
        Assert.Equal(saved("开庭时间"), DataTables("案件信息").Find("法官='刘法官'")("开庭时间"))
        ' The opposing party links to its case by 案件ID.
        Assert.Equal(saved("_Identify"), DataTables("对方当事人").Find("名称='某银行'")("案件ID"))
        Open("案件信息")
        Tables("案件信息").Filter = "案件名称='新案'"
        Click("案件信息", "编辑")
        ' Deleting the party from the edit form is written at once, so after Reload none is left.
        Click("案件编辑", "删除3")
        Reload()
        Assert.Empty(DataTables("对方当事人").DataRows)
    End Sub

    <Fact>
    Public Sub ClosingCaseFormDropsNamelessCase()
        Open("案件信息")
        Click("案件信息", "新增")
        Forms("案件编辑").Close()
        ' A new case that is closed without a name is not kept.
        Assert.Empty(DataTables("案件信息").DataRows)
    End Sub

    <Fact>
    Public Sub DeleteCase()
        NewCase("要删的案")
        Open("案件信息")
        ' Only one message box shows, so the delete does not ask first; a confirmation box would
        ' have been recorded too.
        Assert.Equal({"案件已删除!"}, Click("案件信息", "删除"))
        Reload()
        Assert.Empty(DataTables("案件信息").DataRows)
    End Sub

    <Fact>
    Public Sub ProgressItemsAddSaveDelete()
        NewCase("甲案")
        Open("案件信息")
        Click("案件信息", "编辑")
        ' The form is closed and opened again before editing, so the edits below run on a reopened
        ' form.
        Forms("案件编辑").Close()
        Click("案件信息", "编辑")
        Click("案件编辑", "增加1")
        ' A progress row with no text is refused.
        Assert.Equal({"案件进展不允许为空!"}, Click("案件编辑", "保存1"))
        Tables("案件信息.案件进展").Current("案件进展") = "立案"
        Click("案件编辑", "增加1")
        Tables("案件信息.案件进展").Current("案件进展") = "开庭"
        Assert.Equal({"保存成功!"}, Click("案件编辑", "保存1"))
        ' The delete removes the current row, the last one added, so only 立案 is left, both in the
        ' grid and in the database.
        Assert.Equal({"案件进展已删除!"}, Click("案件编辑", "删除1"))
        Assert.Equal(1, Tables("案件信息.案件进展").Grid.Rows.Count)
        Reload()
        Assert.Equal({"立案"}, DataTables("案件进展").DataRows.Select(Function(r) CStr(r("案件进展"))))
    End Sub

    <Fact>
    Public Sub MoneyReceivedAddSaveDelete()
        Dim c = NewCase("甲案")
        Open("案件信息")
        Click("案件信息", "编辑")
        Click("案件编辑", "增加2")
        Tables("案件信息.收回案件款").Current("收回本金") = 1000
        Click("案件编辑", "增加2")
        ' Both rows save, the second one empty.
        Assert.Equal({"已保存!"}, Click("案件编辑", "保存2"))
        ' Deleting the current, empty row leaves only the 1000 recovered, summed over the case's
        ' rows.
        Assert.Equal({"已删除!"}, Click("案件编辑", "删除2"))
        Reload()
        Assert.Equal(1000.0, DataTables("收回案件款").Compute("Sum(收回本金)", "案件ID=" & c("_Identify")))
    End Sub

    ''' <summary>
    ''' Gives the visible columns in display order, joined with "|", for example 案件名称|案号|当事人 after
    ''' the layout below.
    ''' </summary>
    Private Shared Function Shown(t As Table) As String
        Return String.Join("|", t.Grid.Columns.Cast(Of SWF.DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name))
    End Function

    <Fact>
    Public Sub ColumnLayoutSavedShownAndMoved()
        ' The layout file in the project folder is removed before and after this test, so no other
        ' test reads or leaves a saved layout.
        IO.File.Delete(ProjectPath & "setcol.txt")
        NewCase("甲案")
        Open("案件信息")
        Dim t = Tables("案件信息")
        ' Names alternate with widths, and the columns left out end up hidden.
        t.SetColVisibleWidth("案件名称|200|案号|80|当事人|90")
        Assert.Equal({"列位置已保存!"}, Click("案件信息", "保存列位置"))
        Forms("案件信息").Close()
        Open("案件信息")
        ' The saved layout comes back when the form opens again.
        Assert.Equal("案件名称|200|案号|80|当事人|90", t.GetColVisibleWidth())
        Assert.Equal("案件名称|案号|当事人", Shown(t))
        Assert.Equal("计划完成时间", Shown(Tables("案件信息_Table2")).Split("|"c)(4))
        ' The move buttons act on the current table's current column, here 案号.
        CurrentTable = t
        t.Grid.CurrentCell = t.Grid.Rows(0).Cells("案号")
        ' 左移 moves 案号 one place left, before 案件名称.
        Click("案件信息", "左移")
        Assert.Equal("案号|案件名称|当事人", Shown(t))
        Click("案件信息", "右移")
        ' Two moves right take 案号 from first place to last: 案号|案件名称|当事人, then 案件名称|案号|当事人, then
        ' 案件名称|当事人|案号.
        Click("案件信息", "右移")
        Assert.Equal("案件名称|当事人|案号", Shown(t))
        Click("案件信息", "显示列")
        ' After 显示列, the layout string has one name and one width for each column, so half its
        ' parts equals the column count. For example, 20 columns give 40 parts.
        Assert.Equal(t.Cols.Count, t.GetColVisibleWidth().Split("|"c).Length \ 2)
        IO.File.Delete(ProjectPath & "setcol.txt")
    End Sub

    <Fact>
    Public Sub BackupAndRestore()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "lawyer-backup")
        IO.Directory.CreateDirectory(folder)
        NewCase("备份前的案")
        Open("数据备份")
        ' A string answer goes to the folder browser as its selected path.
        Assert.Equal({"备份完成!"}, Click("数据备份", "备份", folder))
        ' Answering No to the restore question leaves the data as it is.
        Click("数据备份", "还原", SWF.DialogResult.No)
        NewCase("备份后的案")
        ' The answers are Yes to the question, then the folder. The case added after the backup is
        ' gone once the restore is done.
        Assert.Equal({"还原数据将使用备份覆盖现有数据库,是否确认?", "还原完成!"}, Click("数据备份", "还原", SWF.DialogResult.Yes, folder))
        Reload()
        Assert.Equal({"备份前的案"}, DataTables("案件信息").DataRows.Select(Function(r) CStr(r("案件名称"))))
    End Sub

    <Fact>
    Public Sub PreservationOpensAndReloads()
        ' The row is added in memory only, and the form opens showing no rows.
        Dim r = DataTables("保全信息").AddNew()
        r("案件名称") = "未存的行"
        Open("保全信息")
        Assert.Empty(Tables("保全信息").Rows)
    End Sub

    <Fact>
    Public Sub UpdateAddsMissingTablesAndColumns()
        ' The table and the column are dropped through the program's own connection, so the update
        ' below has both to add back.
        Dim cmd As New SQLCommand With {.ConnectionName = "lawyer", .CommandText = "DROP TABLE [利率表]"}
        cmd.ExecuteNonQuery()
        cmd.CommandText = "ALTER TABLE [提醒] DROP COLUMN [提醒事项]"
        cmd.ExecuteNonQuery()
        ' Opening the update form adds them back, reports, and closes the form.
        Assert.Equal({"更新完成,请重启软件!"}, Open("系统更新"))
        Assert.False(Forms("系统更新").Opened)
        Reload()
        Assert.True(DataTables("利率表").Base.Columns.Contains("五年以上"))
        Assert.True(DataTables("提醒").Base.Columns.Contains("提醒事项"))
    End Sub

    <Fact>
    Public Sub UnregisteredKeepsGatedButtonsOff()
        ' While unregistered, checkreg gives "0", and it still does for the values of type 1 and
        ' type 2 set below.
        Assert.Equal("0", Functions.Execute("checkreg"))
        Open("案件信息")
        ' The gated Button4 stays off while unregistered.
        Assert.False(Ctl("案件信息", "Button4").Enabled)
        Dim user = Tables("用户").Rows(0)
        user("rtype") = "1" : user("rcode") = "bm90LWEta2V5"
        Assert.Equal("0", Functions.Execute("checkreg"))
        user("rtype") = "2" : user("uid") = "U1"
        Assert.Equal("0", Functions.Execute("checkreg"))
    End Sub
End Class
