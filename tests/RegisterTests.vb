' The law library, templates, clients, injury claims and the other registers.
Public Class RegisterTests

    ''' <summary>
    ''' Each test starts from a fresh database.
    ''' </summary>
    Public Sub New()
        Fresh()
    End Sub

    ''' <summary>
    ''' Adds and saves one library entry with its subject, type, category and first keyword.
    ''' </summary>
    Private Shared Sub Law(subject As String, kind As String, category As String, Optional keyword As String = "")
        Dim r = DataTables("案例法规库").AddNew()
        r("主题") = subject : r("类型") = kind : r("分类") = category : r("关键词1") = keyword
        r.Save()
    End Sub

    ''' <summary>
    ''' Gives the shown subjects, sorted and comma-joined, or "" when none shows.
    ''' </summary>
    Private Shared Function Subjects() As String
        Return String.Join(",", Tables("案例法规库").Rows.Select(Function(r) CStr(r("主题"))).OrderBy(Function(s) s))
    End Function

    <Fact>
    Public Sub LibraryTreeAndQueryFilter()
        Dim cat = DataTables("法规库分类").AddNew()
        ' Category 民法 goes under 法规 and is saved before the library opens.
        cat("上级") = "法规" : cat("名称") = "民法"
        DataTables("法规库分类").Save()
        Law("合同法", "法规", "民法", "合同")
        Law("借款判例", "案例", "判例", "借款")
        ' While unregistered, the form says so, keeps Button1 and Button2 off, and opens with no
        ' entries shown.
        Assert.Equal({"此功能注册后才可使用!"}, Open("法规库"))
        Assert.False(Ctl("法规库", "Button1").Enabled)
        Assert.False(Ctl("法规库", "Button2").Enabled)
        Assert.Equal("", Subjects())
        Dim tree As SWF.TreeView = Ctl("法规库", "TreeView1")
        ' The first child of the second top node is 民法, so only the entry in that category shows.
        tree.SelectedNode = tree.Nodes(1).Nodes(0)
        Assert.Equal("合同法", Subjects())
        ' The first top node shows both entries.
        tree.SelectedNode = tree.Nodes(0)
        Assert.Equal("借款判例,合同法", Subjects())
        Ctl("法规库", "TextBox1").Text = "借款"
        ' The keyword query finds 借款判例 by its keyword.
        Click("法规库", "查询")
        Assert.Equal("借款判例", Subjects())
        Ctl("法规库", "ComboBox1").Text = "法规"
        ' Adding type 法规 rules out 借款判例, which is a case, so nothing shows.
        Click("法规库", "查询")
        Assert.Equal("", Subjects())
        Ctl("法规库", "TextBox1").Text = ""
        ' With the keyword cleared, the type alone leaves 合同法.
        Click("法规库", "查询")
        Assert.Equal("合同法", Subjects())
    End Sub

    <Fact>
    Public Sub LibraryEntryEditChecksAndCancel()
        Dim cat = DataTables("法规库分类").AddNew()
        ' Category 刑法 is added without saving, yet the picker below offers it as its first node's
        ' first child.
        cat("上级") = "法规" : cat("名称") = "刑法"
        Law("旧主题", "法规", "民法", "词")
        Open("法规库")
        ' An empty filter lists the one entry, so 编辑 opens it.
        Tables("案例法规库").Filter = ""
        Click("法规库", "编辑")
        Ctl("法规编辑", "TextBox1").Text = ""
        ' Saving checks in turn the subject, then at least one of the keyword boxes, then the
        ' category.
        Assert.Equal({"请输入--主题内容"}, Click("法规编辑", "保存"))
        Ctl("法规编辑", "TextBox1").Text = "新主题"
        Ctl("法规编辑", "TextBox3").Text = ""
        Assert.Equal({"请至少输入一个关键词!"}, Click("法规编辑", "保存"))
        ' A keyword in TextBox4 is enough even though TextBox3 is empty.
        Ctl("法规编辑", "TextBox4").Text = "词2"
        Ctl("法规编辑", "DropBox1").Text = ""
        Assert.Equal({"请选择一个分类!"}, Click("法规编辑", "保存"))
        Ctl("法规编辑", "DropBox1").OpenDropdown()
        Dim tree As SWF.TreeView = Ctl("法规分类选择", "TreeView1")
        tree.SelectedNode = tree.Nodes(0).Nodes(0)
        Assert.Equal({"保存成功"}, Click("法规编辑", "保存"))
        Click("法规库", "编辑")
        Ctl("法规编辑", "TextBox1").Text = "不要的改动"
        ' Cancel drops the change to the subject.
        Click("法规编辑", "取消")
        Reload()
        ' After Reload, the entry keeps the saved subject and the category 刑法.
        Assert.Equal("新主题|刑法", DataTables("案例法规库").DataRows(0)("主题") & "|" & DataTables("案例法规库").DataRows(0)("分类"))
    End Sub

    <Fact>
    Public Sub LawsAttachedToCase()
        NewCase("甲案")
        Open("案件信息")
        Click("案件信息", "编辑")
        Click("案件编辑", "增加4")
        ' 增加4 opens 案件法规 on a new entry of type 法规, and cancel removes that entry.
        Assert.Equal("法规", Tables("案件信息.案例法规库").Current("类型"))
        Click("案件法规", "取消")
        Assert.Empty(Tables("案件信息.案例法规库").Rows)
        Click("案件编辑", "增加4")
        Ctl("案件法规", "TextBox1").Text = "民法典第667条"
        Assert.Equal({"请至少输入一个关键词!"}, Click("案件法规", "保存"))
        Ctl("案件法规", "TextBox3").Text = "借款"
        Ctl("案件法规", "DropBox1").OpenDropdown()
        ' The first child of the picker's first node gives the category 合同纠纷.
        Dim tree As SWF.TreeView = Ctl("案由选择2", "TreeView1")
        tree.SelectedNode = tree.Nodes(0).Nodes(0)
        Assert.Equal({"保存成功"}, Click("案件法规", "保存"))
        Assert.Equal("合同纠纷", DataTables("案例法规库").DataRows(0)("分类"))
        ' Deleting from the case form removes the entry from the database.
        Assert.Equal({"案例法规已删除!"}, Click("案件编辑", "删除4"))
        Reload()
        Assert.Empty(DataTables("案例法规库").DataRows)
    End Sub

    <Theory>
    <InlineData("法规库分类")>
    <InlineData("受理机关")>
    Public Sub NamedListAddSaveDelete(form As String)
        ' Runs once for each list form named above; both use the same buttons and a 名称 column.
        Open(form)
        Click(form, "增加")
        ' A new row with no name is refused.
        Assert.Equal({"名称不允许为空!"}, Click(form, "保存"))
        Tables(form).Current("名称") = "第一"
        Click(form, "增加")
        Tables(form).Current("名称") = "第二"
        Assert.Equal({"保存成功!"}, Click(form, "保存"))
        ' Delete removes the current row, 第二, so only 第一 is left after Reload.
        Click(form, "删除")
        Reload()
        Assert.Equal({"第一"}, DataTables(form).DataRows.Select(Function(r) CStr(r("名称"))))
    End Sub

    <Fact>
    Public Sub WorkflowTemplates()
        Open("流程模板")
        ' When opened on its own, the template form hides Button4.
        Assert.False(Ctl("流程模板", "Button4").Visible)
        Click("流程模板", "新增")
        Ctl("模板编辑", "模板名称").Text = "民事一审"
        Click("模板编辑", "增加")
        Tables("工作流程模板.模板明细").Current("流程节点") = "立案"
        Click("模板编辑", "增加")
        ' Delete removes the second, empty detail row before saving.
        Click("模板编辑", "删除")
        Click("模板编辑", "保存")
        Click("流程模板", "编辑")
        Ctl("模板编辑", "模板名称").Text = "不要"
        ' Cancel drops the rename.
        Click("模板编辑", "取消")
        Reload()
        Assert.Equal("民事一审", DataTables("工作流程模板").DataRows(0)("模板名称"))
        Assert.Equal({"立案"}, DataTables("模板明细").DataRows.Select(Function(r) CStr(r("流程节点"))))
        NewCase("甲案")
        Open("案件信息")
        Click("案件信息", "编辑")
        Click("案件编辑", "模板")
        ' When opened from a case's edit form, Button4 shows. While unregistered, it only gives a
        ' message and adds no progress rows.
        Assert.True(Ctl("流程模板", "Button4").Visible)
        Assert.Equal({"模板功能只有注册用户才能使用!"}, Click("流程模板", "Button4"))
        Assert.Empty(Tables("案件信息.案件进展").Rows)
        Click("流程模板", "删除")
        ' The template deleted here is checked after the project exits and loads again.
        Syscmd.Project.Exit()
        Reload()
        Assert.Empty(DataTables("工作流程模板").DataRows)
    End Sub

    <Fact>
    Public Sub ClientsWorkRecordsAndLoans()
        Open("顾问单位")
        Click("顾问单位", "新增")
        ' The client form checks the name, then the phone.
        Assert.Equal({"请输入单位名称!"}, Click("顾问单位编辑", "保存"))
        Ctl("顾问单位编辑", "TextBox1").Text = "甲公司"
        Assert.Equal({"请输入联系电话!"}, Click("顾问单位编辑", "保存"))
        Ctl("顾问单位编辑", "TextBox8").Text = "123"
        Assert.Equal({"保存成功!"}, Click("顾问单位编辑", "保存"))
        Click("顾问单位", "新增1")
        ' The work record form checks the type, then the content.
        Assert.Equal({"请选择【事务类型】!"}, Click("工作记录编辑", "保存"))
        Ctl("工作记录编辑", "ComboBox1").Text = "咨询"
        Assert.Equal({"请输入【工作内容】!"}, Click("工作记录编辑", "保存"))
        Ctl("工作记录编辑", "TextBox3").Text = "合同审查"
        Ctl("工作记录编辑", "开始时间").Value = New Date(2026, 3, 5, 9, 0, 0)
        Ctl("工作记录编辑", "结束时间").Value = New Date(2026, 3, 5, 10, 30, 0)
        ' 9:00 to 10:30 gives a duration of 90 minutes.
        Assert.Equal(90.0, Tables("顾问单位.工作记录").Current("工作时长"))
        Assert.Equal({"保存成功!"}, Click("工作记录编辑", "保存"))
        Click("顾问单位", "新增2")
        ' The loan form checks the lender, then the case name, and cancel leaves no loan row.
        Assert.Equal({"请输入【贷款方】"}, Click("贷款案件编辑", "保存"))
        Ctl("贷款案件编辑", "贷款方").Text = "某银行"
        Assert.Equal({"请输入【案件名称】"}, Click("贷款案件编辑", "保存"))
        Click("贷款案件编辑", "取消")
        Assert.Empty(Tables("顾问单位.贷款案件").Rows)
        Click("顾问单位", "编辑1")
        Ctl("工作记录编辑", "TextBox3").Text = "不要"
        Click("工作记录编辑", "取消")
        ' Cancel brings back the saved content.
        Assert.Equal("合同审查", Tables("顾问单位.工作记录").Current("工作内容"))
        ' Delete asks first: No keeps the record and Yes removes it.
        Click("顾问单位", "删除1", SWF.DialogResult.No)
        Assert.Single(Tables("顾问单位.工作记录").Rows)
        Click("顾问单位", "删除1", SWF.DialogResult.Yes)
        Assert.Empty(Tables("顾问单位.工作记录").Rows)
        Click("顾问单位", "新增")
        Ctl("顾问单位编辑", "TextBox1").Text = "乙律所"
        Click("顾问单位编辑", "取消")
        Ctl("顾问单位", "TextBox1").Text = "甲"
        ' The query by the name part 甲 leaves one client, which is then deleted with Yes.
        Click("顾问单位", "查询")
        Assert.Single(Tables("顾问单位").Rows)
        Click("顾问单位", "删除", SWF.DialogResult.Yes)
        Reload()
        Assert.Empty(DataTables("顾问单位").DataRows)
        ' After Reload, no client and no work record remain.
        Assert.Empty(DataTables("工作记录").DataRows)
    End Sub

    <Fact>
    Public Sub RateTableDeleteAsks()
        Open("利率表")
        Click("利率表", "增加")
        Tables("利率表").Current("六月内") = 4.35
        Assert.Equal({"保存成功!"}, Click("利率表", "保存"))
        ' Delete asks first, and No keeps the row.
        Click("利率表", "删除", SWF.DialogResult.No)
        Assert.Single(Tables("利率表").Rows)
        Click("利率表", "删除", SWF.DialogResult.Yes)
        Reload()
        Assert.Empty(DataTables("利率表").DataRows)
    End Sub

    <Fact>
    Public Sub InjuryClaims()
        Open("人损赔偿")
        ' Disability grade 1 gives index 100 and grade 10 gives 10, before any entry is made.
        Assert.Equal({100.0, 10.0}, {DataTables("伤残指数").Find("伤残等级=1")("赔偿指数"), DataTables("伤残指数").Find("伤残等级=10")("赔偿指数")})
        Click("人损赔偿", "工伤参数")
        ' The work injury figures give 27 months of allowance for grade 1.
        Assert.Equal(27, DataTables("工伤参数").Find("伤残等级=1")("伤残补助金月数"))
        Click("人损赔偿", "新增")
        Ctl("人损赔偿编辑", "受害人").Text = "王五"
        Ctl("人损赔偿编辑", "DateTimePicker1").Value = New Date(2026, 1, 1)
        Ctl("人损赔偿编辑", "DateTimePicker2").Value = New Date(2026, 1, 31)
        Ctl("人损赔偿编辑", "DateTimePicker3").Value = New Date(2026, 1, 1)
        Ctl("人损赔偿编辑", "DateTimePicker4").Value = New Date(2026, 1, 10)
        ' Days count both ends: 1 to 31 January is 31 - 1 + 1 = 31 days off work, and 1 to 10
        ' January is 10 days of care.
        Assert.Equal({31, 10}, {Tables("人损赔偿").Current("误工天数"), Tables("人损赔偿").Current("护理天数")})
        Click("人损赔偿编辑", "增加")
        Click("人损赔偿编辑", "增加")
        Click("人损赔偿编辑", "删除")
        ' Two dependants are added and the current one is deleted, leaving one.
        Assert.Single(Tables("人损赔偿.被抚养人").Rows)
        Forms("人损赔偿编辑").Close()
        ' The row is saved from the table once the editor is closed.
        Tables("人损赔偿").Save()
        Click("人损赔偿", "编辑")
        Ctl("人损赔偿编辑", "受害人").Text = "不要"
        Click("人损赔偿编辑", "取消")
        ' Cancel restores the victim's name.
        Assert.Equal("王五", Tables("人损赔偿").Current("受害人"))
        Click("人损赔偿", "删除", SWF.DialogResult.Yes)
        Reload()
        Assert.Empty(DataTables("人损赔偿").DataRows)
    End Sub

    <Fact>
    Public Sub BaseFiguresUploadGated()
        ' While unregistered, opening says so and keeps the upload Button3 off.
        Assert.Equal({"此功能注册后才可使用!"}, Open("计算基数"))
        Assert.False(Ctl("计算基数", "Button3").Enabled)
        Click("计算基数", "增加")
        Tables("计算参数").Current("省份") = "江苏"
        Click("计算基数", "增加")
        Assert.Equal({"保存成功!"}, Click("计算基数", "保存"))
        ' Two rows are saved, only one with a province. Delete removes the current one, the
        ' second, leaving one.
        Click("计算基数", "删除")
        Reload()
        Assert.Single(DataTables("计算参数").DataRows)
    End Sub
End Class
