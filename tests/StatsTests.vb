' Statistics, charts and the interest calculator.
Public Class StatsTests

    Public Sub New()
        Fresh()
    End Sub

    ''' <summary>
    ''' Joins the given columns of each row with "|" and the rows with ";", so a whole grid compares
    ''' as one string.
    ''' </summary>
    Private Shared Function Rows(table As String, ParamArray cols() As String) As String
        Return String.Join(";", Tables(table).Rows.Select(Function(r) String.Join("|", cols.Select(Function(c) CStr(r(c))))))
    End Function

    ''' <summary>
    ''' Exports through the button to a temp .xls file and returns the text of the first sheet's
    ''' top-left cell.
    ''' </summary>
    Private Shared Function Header(form As String, button As String) As String
        Dim file = Temp(button & ".xls")
        Click(form, button, file)
        Return New XLS.Book(file).Sheets(0)(0, 0).Text
    End Function

    <Fact>
    Public Sub CaseMoneyByMonthQuarterYearAndReceived()
        Dim a = NewCase("甲案", "受理日期", New Date(2025, 3, 10), "标的额", 1000)
        NewCase("乙案", "受理日期", New Date(2025, 3, 20), "标的额", 500)
        NewCase("丙案", "受理日期", New Date(2025, 7, 1), "标的额", 200)
        ' Two payments on case 甲案, on March 15 and 16, each with principal plus 10 interest. They
        ' give 张 50+10=60 and 李 100+10=110 in the March query.
        For Each m In {New Object() {15, "李", 100}, New Object() {16, "张", 50}}
            Dim p = DataTables("收回案件款").AddNew()
            p("案件ID") = a("_Identify") : p("收回日期") = New Date(2025, 3, CInt(m(0))) : p("执行收回人") = m(1) : p("收回本金") = m(2) : p("收回利息") = 10
        Next
        DataTables("收回案件款").Save()
        Open("数据统计")
        Ctl("数据统计", "NumericComboBox1").Value = 2025
        Click("数据统计", "统计1")
        ' March sums 1000+500=1500 and July holds 200. The year row (month 0) is 1700, and the
        ' grand row (year 0, month 0) is also 1700.
        Assert.Equal("2025|3|1500;2025|7|200;2025|0|1700;0|0|1700", Rows("数据统计_Table1", "年", "月", "诉讼本金"))
        Ctl("数据统计", "NumericComboBox2").Value = 2025
        Click("数据统计", "统计2")
        ' Quarter 1 holds the March cases (1500) and quarter 3 the July case (200); quarter 0 is
        ' the 1700 total.
        Assert.Equal("1|1500;3|200;0|1700", Rows("数据统计_Table2", "季度", "诉讼本金"))
        Click("数据统计", "统计3")
        Assert.Equal("2025|1700;0|1700", Rows("数据统计_Table3", "年", "诉讼本金"))
        Ctl("数据统计", "DateTimePicker1").Value = New Date(2025, 3, 1)
        Ctl("数据统计", "DateTimePicker2").Value = New Date(2025, 3, 31)
        Click("数据统计", "查询")
        Assert.Equal("张|60;李|110", Rows("数据统计_Table4", "执行收回人", "回款合计"))
        Assert.Equal({"年", "季度", "年", "收回日期"}, {Header("数据统计", "导出1"), Header("数据统计", "导出2"), Header("数据统计", "导出3"), Header("数据统计", "导出4")})
    End Sub

    <Fact>
    Public Sub CasesByCauseBarChart()
        NewCase("甲案", "案由分类", "借款")
        NewCase("乙案", "案由分类", "借款")
        NewCase("丙案", "案由分类", "买卖")
        Open("案件信息")
        Click("案件信息", "案件统计")
        Dim bars = CType(Ctl("案件统计", "Chart1"), WinForm.Chart).Points
        ' Each bar is cause:count:label, with the label equal to the count. 买卖 (1) comes before 借款
        ' (2).
        Assert.Equal({"买卖:1:1", "借款:2:2"}, bars.Select(Function(p) p.X & ":" & p.Y & ":" & p.Label))
    End Sub

    <Fact>
    Public Sub ClientReportHoursFeesChartsAndCrossTable()
        Dim client = Tables("顾问单位").AddNew()
        client("单位名称") = "甲公司" : client("顾问费") = 1000
        For Each w In {New Object() {"咨询", New Date(2026, 1, 5), 90, 100}, New Object() {"诉讼代理", New Date(2025, 12, 5), 150, 200}}
            Dim r = Tables("顾问单位.工作记录").AddNew()
            r("事务类型") = w(0) : r("开始时间") = w(1) : r("工作时长") = w(2) : r("收费金额") = w(3)
        Next
        DataTables("顾问单位").Save()
        DataTables("工作记录").Save()
        Open("顾问单位")
        Click("顾问单位", "顾问报表")
        Assert.Equal("顾问单位:  甲公司", Ctl("顾问报表", "Label1").Text)
        Ctl("顾问报表", "DateTimePicker1").Value = New Date(2025, 12, 1)
        Click("顾问报表", "统计")
        ' 90+150 minutes give 4 hours. Fees are the retainer 1000 plus 100+200, which is 1300, and
        ' 1300/4 = 325 per hour.
        Assert.Equal({"工作时长:4小时", "总费用:1300元", "工时费:325元/小时"}, {Ctl("顾问报表", "Label4").Text, Ctl("顾问报表", "Label5").Text, Ctl("顾问报表", "Label6").Text})
        Dim months = CType(Ctl("顾问报表", "Chart1"), WinForm.Chart).Points
        Assert.Equal({0.0, 2.5}, months.Skip(10).Select(Function(p) p.Y))
        Dim pie = CType(Ctl("顾问报表", "Chart2"), WinForm.Chart).Points
        ' Slice shares come from minutes: 90/240 = 37.5% and 150/240 = 62.5%.
        Assert.Equal({"咨询(1.5小时) 37.5%", "诉讼代理(2.5小时) 62.5%"}, pie.Select(Function(p) p.Legend & " " & p.Label))
        Assert.Equal("2025年_12月_数量", Tables("顾问报表_Table1").Cols(1).Name)
        ' The cross table has one column per month and a totals row. 咨询 has 1 record in January
        ' 2026; 诉讼代理 has none there, with its 2.5 hours from December. Totals are 4 hours and 2
        ' records.
        Assert.Equal("咨询|1|1.5|1;诉讼代理|0|2.5|1;合计|1|4|2", Rows("顾问报表_Table1", "事务类型", "2026年_1月_数量", "合计_工作时长", "合计_数量"))
        Assert.Equal("事务类型", Header("顾问报表", "导出"))
    End Sub

    <Fact>
    Public Sub YearlyIncome()
        NewCase("甲案", "受理日期", New Date(2025, 5, 1), "标的额", 10000, "代理费", 800, "扣除税费", 50)
        ' A 2024 case must be left out of the 2025 figures, so only one case is counted.
        NewCase("旧案", "受理日期", New Date(2024, 5, 1), "标的额", 99999)
        Dim client = DataTables("顾问单位").AddNew()
        client("顾问费") = 3000
        Dim work = DataTables("工作记录").AddNew()
        work("开始时间") = New Date(2025, 2, 1) : work("收费金额") = 200
        Open("工作统计")
        Ctl("工作统计", "ComboBox1").Text = "2025"
        Click("工作统计", "统计")
        ' Income is 3000 retainer + 200 work fee = 3200. The total 3950 is the 800 agency fee plus
        ' 3200, less 50 tax.
        Assert.Equal({"1件", "10000元", "800元", "50元", "3200元", "3950元"}, {"Label7", "Label8", "Label9", "Label10", "Label13", "Label11"}.Select(Function(n) CStr(Ctl("工作统计", n).Text)))
    End Sub

    <Fact>
    Public Sub InterestByRatePeriods()
        For Each p In {New Object() {New Date(2024, 1, 1), New Date(2024, 6, 30), 4.0}, New Object() {New Date(2024, 7, 1), New Date(2024, 12, 31), 3.5}}
            Dim r = DataTables("利率表").AddNew()
            r("调整日期") = p(0) : r("截止日期") = p(1) : r("六月内") = p(2) : r("六月至一年") = 9
        Next
        Open("欠款利息计算")
        Ctl("欠款利息计算", "NumericComboBox1").Value = 10000
        Ctl("欠款利息计算", "NumericComboBox2").Value = 1
        Ctl("欠款利息计算", "DateTimePicker1").Value = New Date(2024, 5, 1)
        Ctl("欠款利息计算", "DateTimePicker2").Value = New Date(2024, 8, 31)
        Click("欠款利息计算", "计算")
        ' The range is split at the rate change. May 1–June 30 is 61 days: 10000×4%×61/360 =
        ' 67.78. July 1–August 31 is 62 days at 3.5%, which is 60.28. These lines show a 360-day
        ' year.
        Assert.Equal("4|61|67.78;3.5|62|60.28", Rows("欠款利息计算_Table1", "期间利率", "期间天数", "期间利息"))
        Dim grid = Tables("欠款利息计算_Table1").Grid
        ' The subtotal label is found as a sibling control named after the grid plus "_Subtotal".
        ' It sums to 123 days and 67.78+60.28 = 128.06.
        Assert.Equal("总计: 期间天数 123  期间利息 128.06", grid.Parent.Controls(grid.Name & "_Subtotal").Text)
        Dim file = Temp("interest.xls")
        Click("欠款利息计算", "导出", file)
        ' Row 2 of the export, the second period, must start on the date of the rate change.
        Assert.Equal("2024-07-01", New XLS.Book(file).Sheets(0)(2, 0).Text)
        Click("欠款利息计算", "利率表")
        Assert.True(Forms("利率表").Opened)
    End Sub
End Class
