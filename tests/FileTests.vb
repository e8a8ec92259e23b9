' Excel, Word letters, mail and links.
Public Class FileTests

    ''' <summary>
    ''' Each test gets a fresh database and empty mail and opened logs, as in the other test
    ''' classes.
    ''' </summary>
    Public Sub New()
        Fresh()
    End Sub

    ''' <summary>
    ''' The xdg-open script that Harness puts first on PATH appends what the program opens to the
    ''' Opened log. The wait gives started processes time to write, and a missing log means nothing
    ''' was opened.
    ''' </summary>
    Private Shared Function OpenedLines() As String()
        Threading.Thread.Sleep(1000)
        Return If(IO.File.Exists(Opened), IO.File.ReadAllLines(Opened), {})
    End Function

    <Fact>
    Public Sub ExportCasesWritesCaptionsRowsAndDates()
        NewCase("甲案", "判决送达时间", New Date(2026, 4, 6))
        Open("案件信息")
        Dim file = Temp("cases.xls")
        ' Cancelling the save dialog writes no file.
        Click("案件信息", "导出", SWF.DialogResult.Cancel)
        Assert.False(IO.File.Exists(file))
        Click("案件信息", "导出", file)
        Dim sheet = New XLS.Book(file).Sheets(0)
        ' Row 0 holds the captions, and the first case starts on row 1.
        Assert.Equal({"案号", "案件名称"}, {sheet(0, 0).Text, sheet(0, 1).Text})
        Assert.Equal("甲案", sheet(1, 1).Text)
        ' The date reads back as 2026-04-06 in the column at the table's index for 判决送达时间.
        Assert.Equal("2026-04-06", sheet(1, Tables("案件信息").Cols("判决送达时间").Index).Text)
        ' Row 2 is empty because only one case exists.
        Assert.Equal("", sheet(2, 1).Text)
    End Sub

    <Fact>
    Public Sub ImportCasesAndTheirMoney()
        Dim file = Temp("import.xls")
        Dim book As New XLS.Book
        Dim sheet = book.Sheets(0)
        ' Row 0 stays empty as the header row. Columns 1, 5, 6, 11 and 42 hold the name, party,
        ' date text, amount and money back.
        For i = 1 To 2
            sheet(i, 1).Value = "导入案" & i
            sheet(i, 5).Value = "当事人" & i
            sheet(i, 6).Value = "2025-06-0" & i
            ' Row 2 gets 1000.01 * 2 = 2000.02, which is checked below.
            sheet(i, 11).Value = 1000.01 * i
            ' Only row 2 has money back, 300. The empty cell in row 1 adds no money row, so
            ' exactly one row is found below.
            sheet(i, 42).Value = If(i = 2, 300, "")
        Next
        book.Save(file)
        Open("案件信息")
        Assert.Equal({"共导入【2】条数据"}, Click("案件信息", "导入", file))
        Reload()
        Dim second = DataTables("案件信息").Find("案件名称='导入案2'")
        ' The date text 2025-06-02 is stored as a date.
        Assert.Equal(New Date(2025, 6, 2), second("受理日期"))
        Assert.Equal(2000.02, second("标的额"))
        Assert.Equal(300.0, DataTables("收回案件款").Find("案件ID=" & second("_Identify"))("收回本金"))
        Assert.Single(DataTables("收回案件款").DataRows)
    End Sub

    <Fact>
    Public Sub ExportWorkRecords()
        Dim client = Tables("顾问单位").AddNew()
        client("单位名称") = "甲公司"
        Dim work = Tables("顾问单位.工作记录").AddNew()
        work("工作内容") = "审查" : work("开始时间") = New Date(2026, 2, 1, 9, 0, 0)
        Open("顾问单位")
        Dim file = Temp("work.xls")
        ' The work record was added but never saved, yet the export still holds it, with its start
        ' time reading back as 2026-02-01.
        Click("顾问单位", "导出", file)
        Dim sheet = New XLS.Book(file).Sheets(0)
        Assert.Equal("2026-02-01", sheet(1, Tables("顾问单位.工作记录").Cols("开始时间").Index).Text)
    End Sub

    <Fact>
    Public Sub WordLettersFromTheCurrentCase()
        ' The case's opposing party is set here, and the letters join the case's party to it.
        NewCase("甲案", "对方当事人", "某银行")
        Open("案件信息")
        ' The letter to the court needs 诉讼地位 to be set first.
        Assert.Equal({"请先选择【诉讼地位】"}, Click("案件信息", "所函"))
        Click("案件信息", "委托书(单位)")
        Dim letter = ProjectPath & "Reports/张三授权委托书.doc"
        Assert.Contains("张三与某银行", IO.File.ReadAllText(letter))
        ' The personal form writes over the same file as the unit form.
        Click("案件信息", "委托书(个人)")
        Assert.Contains("委托人：张三", IO.File.ReadAllText(letter))
        Tables("案件信息").Current("诉讼地位") = "被上诉人"
        Click("案件信息", "所函")
        ' An appellee in the case gives 被告方 in the letter.
        Assert.Contains("被告方", IO.File.ReadAllText(ProjectPath & "Reports/张三所函.doc"))
        ' Three documents are opened from Reports: the letter of authority twice and the letter to
        ' the court once.
        Assert.Equal(3, OpenedLines().Count(Function(l) l.StartsWith(ProjectPath & "Reports")))
    End Sub

    <Fact>
    Public Sub InjuryReportFromTemplate()
        Open("人损赔偿")
        Click("人损赔偿", "新增")
        Tables("人损赔偿").Current("受害人") = "王五"
        Tables("人损赔偿").Current("医疗费") = 1234.5
        Click("人损赔偿", "赔偿报表")
        Dim sheet = New XLS.Book(ProjectPath & "Reports/人身损害赔偿.xls").Sheets(0)
        ' Row 0, column 1 reads empty, the victim fills row 1, and the fee fills row 5.
        Assert.Equal({"", "王五", "1234.5"}, {sheet(0, 1).Text, sheet(1, 1).Text, sheet(5, 1).Text})
        Assert.Contains(ProjectPath & "Reports/人身损害赔偿.xls", OpenedLines())
    End Sub

    <Fact>
    Public Sub MailCaseWithItsProgress()
        Dim c = NewCase("甲案")
        Dim p = DataTables("案件进展").AddNew()
        p("案件ID") = c("_Identify") : p("案件进展") = "立案"
        Open("案件信息")
        ' Cancelling the address box sends nothing.
        Click("案件信息", "发送邮件", SWF.DialogResult.Cancel)
        Assert.Empty(IO.Directory.GetFiles(MailFolder))
        ' The text answer goes into the input box. The mail then holds the address and the case's
        ' progress in brackets.
        Click("案件信息", "发送邮件", "client@example.com")
        Assert.Contains("client@example.com", Mail())
        Assert.Contains("【立案】", Mail())
    End Sub

    <Fact>
    Public Sub LinksToolsAndPages()
        Open("律师助手")
        Click("律师助手", "法律文书")
        Click("律师助手", "网站服务")
        Click("律师助手", "Word模板")
        Click("律师助手", "计算器")
        Open("关于")
        Click("关于", "帮助文章")
        Click("关于", "软件注册")
        Click("软件注册", "购买")
        ' The five entries come from the clicks above, with one address twice. They are compared
        ' sorted, so only which entries appear and how many times counts.
        Assert.Equal({"https://www.fatianshi.cn/legaloffice?source=PARTNER_ID", "https://partner.fatianshi.cn?source=PARTNER_ID", ProjectPath & "Attachments", "https://zhuanlan.zhihu.com/p/38568553", "https://partner.fatianshi.cn?source=PARTNER_ID"}.OrderBy(Function(x) x), OpenedLines().OrderBy(Function(x) x))
        CurrentTable = Tables("案件信息")
        ' The calculator answers with the result in a message, and a broken expression gives an
        ' error message.
        Assert.Equal({"1+2 = 3"}, Click("律师助手", "计算器", "1+2"))
        Assert.StartsWith("算式有误", Click("律师助手", "计算器", "12*(3").Single())
        Click("律师助手", "计算器", "")
        Click("律师助手", "法律服务")
        ' The web forms load their pages into their browsers.
        Assert.Equal("https://partner.fatianshi.cn?source=PARTNER_ID", Ctl("法律服务", "webbrowser1").Address)
        Click("律师助手", "使用帮助")
        Assert.StartsWith("http://www.vendor.example/", Ctl("使用帮助", "WebBrowser1").Address)
    End Sub
End Class
