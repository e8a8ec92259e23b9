Option Compare Text

Imports Foxtable

Public Module UserCode

    ''' <summary>
    ''' Discards the unsaved edits of the current 工作流程模板 row and closes the form. Az2S5pPy4htbMfh7G
    ''' is the matching save path, so the template editor has one way to commit and one way to back
    ''' out. It expects a current row to exist.
    ''' </summary>
    Sub Ags6w8iuc2WbS1gaf(e As Foxtable.ControlEventArgs)
        Tables("工作流程模板").Current.Reject()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Reloads the 保全信息 data table whenever this form event fires, so the form shows the stored
    ''' rows rather than what was loaded earlier in the session.
    ''' </summary>
    Sub ABNBq7vNN7W3RVpBz(e As Foxtable.FormEventArgs)
        DataTables("保全信息").Load(True)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole 顾问报表 view for the current 顾问单位 from the two date pickers. It fills three
    ''' summary labels, then a monthly chart fed by the scratch table 统计, then a pie chart fed by
    ''' the grouped table 统计表1, and finally a cross table shown in 顾问报表_Table1. Each chart clears
    ''' its series before adding new ones, so pressing again does not stack series.
    ''' </summary>
    Sub A39E1YebbBFyOO8i9(e As Foxtable.ControlEventArgs)
        Dim starttime As Date = e.Form.Controls("DateTimePicker1").value
        Dim endtime As Date = e.Form.Controls("DateTimePicker2").value
        ' The end picker holds a day. Moving it one day forward and comparing with <= below lets
        ' records started at any time on the chosen end day be counted; for example, an entry at
        ' 17:30 on the end day lies before the shifted bound of 00:00 the next day.
        endtime = endtime.AddDays(1)
        ' Sums the minutes in 工作时长 through the 顾问单位.工作记录 relation, so only the work records of the
        ' currently selected unit count, limited to a 开始时间 inside the range.
        Dim total As Integer = Tables("顾问单位.工作记录").Compute("Sum(工作时长)", "开始时间>='" & starttime & "' and 开始时间<='" & endtime & "'")
        ' Turns minutes into hours with one decimal. For example, 130 minutes gives 2.1666…, which
        ' is shown as 2.2.
        Dim hours As Double = Round2(total / 60, 1)
        e.Form.Controls("Label4").text = "工作时长:" & hours & "小时"
        ' The current unit's 顾问费 is a flat amount. It is added once to the fees charged in the
        ' range, whatever range is picked; Label5 shows that sum and Label6 divides it by the
        ' hours.
        Dim gwf As Double = Tables("顾问单位").Current("顾问费")
        Dim fy As Double = Tables("顾问单位.工作记录").Compute("Sum(收费金额)", "开始时间>='" & starttime & "' and 开始时间<='" & endtime & "'")
        e.Form.Controls("Label5").text = "总费用:" & gwf + fy & "元"
        ' With zero hours the rate falls back to 0 instead of dividing. Otherwise, for example, a
        ' 6000 fee plus 900 in charges over 23 hours gives 6900 / 23 = 300.0 per hour.
        Dim gsf As Double = If(hours = 0, 0, Round2((gwf + fy) / hours, 1))
        e.Form.Controls("Label6").text = "工时费:" & gsf & "元/小时"
        '每月工作时长
        Dim builder1 As New Foxtable.DataTableBuilder("统计")
        ' Creates the scratch table 统计 with one row per month. The chart below reads from it, and
        ' it is rebuilt on each press.
        builder1.AddDef("月份", GetType(Integer), 32)
        builder1.AddDef("工作时长", GetType(Double))
        builder1.Build()
        ' The monthly chart always covers January to December of the start picker's year,
        ' independent of the end picker. A range that crosses into a second year charts only the
        ' first year.
        Dim year As Integer = starttime.Year
        For m As Integer = 1 To 12
            Dim firstDate As New Date(year, m, 1)
            Dim lastdate As New Date(year, m, DateTime.DaysInMonth(year, m))
            ' The upper bound becomes the first day of the following month; for month 12 that is
            ' January of the next year. This mirrors the shifted <= bound used for the range
            ' filter above.
            lastdate = lastdate.AddDays(1)
            Dim r As DataRow = DataTables("统计").AddNew
            r("月份") = m
            r("工作时长") = Tables("顾问单位.工作记录").Compute("Sum(工作时长)", "开始时间>='" & firstDate & "' and 开始时间<='" & lastdate & "'")
            ' Converts the stored minute sum to hours with one decimal, in place. For example, 300
            ' minutes becomes 5.0, so the Y values read in hours, as the chart header says.
            r("工作时长") = Round2(r("工作时长") / 60, 1)

        Next
        Dim chart1 As WinForm.Chart = e.Form.Controls("Chart1")
        chart1.VisualEffect = True
        chart1.HeaderText = "每月工作时长(小时)"
        chart1.DataSource = "统计"
        ' Clearing before adding keeps exactly one series bound to 月份 and 工作时长, however often the
        ' button is pressed.
        chart1.SeriesList.Clear()
        Dim series1 As WinForm.ChartSeries = chart1.SeriesList.Add()
        series1.X.DataField = "月份"
        series1.Y.DataField = "工作时长"
        series1.DataLabelText = "{#YVAL}"

        '工作报表
        Dim builder As New Foxtable.GroupTableBuilder("统计表1", DataTables("工作记录"))
        ' Groups by 事务类型 and sums 工作时长 per group. The base table here is the whole 工作记录 table
        ' rather than the relation, which is why the filter below must add 单位ID explicitly.
        builder.Groups.AddDef("事务类型")
        builder.Totals.AddDef("工作时长")
        ' Limits the group table to rows whose 单位ID equals the current 顾问单位's _Identify, within
        ' the same shifted date range, so the pie agrees with the labels above.
        builder.Filter = "单位ID=" & CStr(Tables("顾问单位").Current("_Identify")) & " and 开始时间>='" & starttime & "' and 开始时间<='" & endtime & "'"
        builder.Build()
        Dim tjbtable As Table = Tables("统计表1")
        '计算工作总时长
        Dim total2 As Integer = tjbtable.Compute("Sum(工作时长)")
        Dim chart2 As WinForm.Chart = e.Form.Controls("Chart2")
        chart2.VisualEffect = True
        chart2.ChartType = ChartTypeEnum.Pie
        chart2.SeriesList.Clear()
        For Each row2 As Foxtable.Row In tjbtable.Rows
            Dim series2 As WinForm.ChartSeries = chart2.SeriesList.Add()
            ' Each 事务类型 row becomes its own one-point series, so the pie gets one slice per group,
            ' and the legend lists each group with its hours.
            series2.Length = 1
            ' The legend shows hours (minutes / 60, one decimal), while the Y value and the
            ' percentage stay in minutes. For example, a group of 90 out of 270 minutes is
            ' labelled "(1.5小时)" with 33.33%.
            series2.Text = row2("事务类型") & "(" & Round2(row2("工作时长") / 60, 1) & "小时)"
            series2.Y(0) = row2("工作时长")
            '保留两位小数
            series2.DataLabelText = Math.Round((row2("工作时长") * 100 / total2), 2) & "%"
        Next
        chart2.LegendVisible = True
        chart2.LegendCompass = CompassEnum.East

        '交叉报表
        Dim sqlblder As New SQlCrossTableBuilder("统计表2", "工作记录")
        ' Runs on the "lawyer" connection and joins 工作记录.单位ID to 顾问单位._Identify, so the cross
        ' table can use the unit's columns.
        sqlblder.ConnectionName = "lawyer"
        sqlblder.AddTable("工作记录", "单位ID", "顾问单位", "_Identify")
        sqlblder.HGroups.AddDef("事务类型")
        ' Columns are split first by the year of 开始时间 and then by month within that year, with
        ' 事务类型 down the side. Each cell carries a record count and the total hours.
        sqlblder.VGroups.AddDef("开始时间", DateGroupEnum.Year, "{0}年")
        sqlblder.VGroups.AddDef("开始时间", "{0}月")
        sqlblder.Totals.AddDef("单位ID", AggregateEnum.Count, "数量")
        ' Hours per cell are computed inside the query as minutes / 60, rounded to one decimal;
        ' for example, 150 minutes gives 2.5.
        sqlblder.Totals.AddExp("工作时长", "Round([工作时长]/60,1)")

        sqlblder.HorizontalTotal = True
        sqlblder.VerticalTotal = True
        ' Uses the same unit and date conditions as the grouped table. Here the dates are wrapped
        ' in #, because this filter goes into the query the builder sends to the database, while
        ' the in-memory filters above use quoted strings.
        sqlblder.Filter = "单位ID=" & CStr(Tables("顾问单位").Current("_Identify")) & " and 开始时间>=#" & starttime & "# and 开始时间<=#" & endtime & "#"
        ' The built result replaces whatever 顾问报表_Table1 showed before. AWTrWPJ2AIcw3Rgw7 exports
        ' from this same grid.
        Tables("顾问报表_Table1").DataSource = sqlblder.BuildDataSource()


    End Sub

    ''' <summary>
    ''' Loads the article list for 律师资料 from the server named by the "law" connection string. The
    ''' hlink column fetched here is what A2MX1YfF4hUk8WcOQ later opens in the browser.
    ''' </summary>
    Sub AHTepYGsbWNLqfLZZ(e As Foxtable.FormEventArgs)
        '律之星服务器连接地址
        Dim resourcelink As String = ConfigurationManager.ConnectionStrings("law").ConnectionString

        ' If the server cannot be reached, the handler shows a message and stops before
        ' registering a connection or querying, leaving the grid as it was.
        If Not Connections.TryConnect(resourcelink) Then
            MessageBox.Show("服务器无法连通!请检查网络,或稍后再试!")
            Return
        End If

        '设置注册表
        If Not Connections.Contains("sqldb") Then
            ' Contains checks the name only. Whichever handler first adds "sqldb" in a session
            ' fixes its connection string, and later handlers that read another configuration
            ' entry reuse that first registration.
            Connections.Add("sqldb", resourcelink)
        End If

        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "sqldb"
        ' The server columns are renamed to the captions the grid shows. _Identify and hlink are
        ' fetched as well, but only the two captioned columns get widths below.
        sqlcmd.CommandText = "select titile as 文章标题,content as 简介,hlink,_Identify from lszl"
        Dim resultdt As DataTable = sqlcmd.ExecuteReader()
        Tables("律师资料_Table1").DataSource = resultdt
        ' The argument alternates column name and width: "name|width|name|width".
        Tables("律师资料_Table1").SetColVisibleWidth("文章标题|300|简介|500")
    End Sub

    '列位置保存
    Sub AmeNK91aBBHJwdCcd(e As Foxtable.ControlEventArgs)
        ' Captures the visible 案件信息 columns and their widths as one string and writes it to
        ' setcol.txt in the project folder, replacing earlier content. As9lS9dnfOly3zj8R reads the
        ' same file back when the case form loads.
        Dim str As String = Tables("案件信息").GetColVisibleWidth
        FileSys.WriteAllText(ProjectPath & "setcol.txt", str, False)
        MessageBox.Show("列位置已保存!")
    End Sub

    Sub AN5sFHpXUdKEbWgjK(e As Foxtable.FormEventArgs)
        Dim Browser As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        ' Points the embedded browser at a fixed page each time this form event fires.
        Browser.Address = "http://www.vendor.example/lvshiziliao/2018/0417/78.html"

    End Sub

    '删除案件收款
    Sub AfQyCyFotqVTLqkVw(e As Foxtable.ControlEventArgs)
        ' Asks for confirmation first. Only Yes goes on, and if no row is current nothing happens.
        Dim result As DialogResult
        result = MessageBox.Show("确定要删除当前数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim table As Table = Tables("顾问单位.贷款案件")
            If Not table.Current Is Nothing Then
                table.Current.Delete()
                ' Saving the whole 贷款案件 data table straight after Delete commits the removal at
                ' once, instead of leaving it pending until a later save.
                DataTables("贷款案件").Save()
            End If
            table = Nothing
        End If
    End Sub

    '显示列
    Sub ApM7kxnFH2BT5ktdm(e As Foxtable.ControlEventArgs)
        Foxtable.Syscmd.Column.UnHide()
    End Sub

    Sub AkKqW2uzW8Gch411k(e As Foxtable.ControlEventArgs)
        Tables("案件信息.收回案件款").AddNew()
    End Sub

    '撤消【贷款案件】
    Sub AOAvaB9bWj1jNCsBH(e As Foxtable.ControlEventArgs)
        ' Discards the unsaved changes of the current 顾问单位.贷款案件 row and closes the form.
        ' A8i7SFmrdE5hCCM32 is the matching save path.
        Dim r As Row = Tables("顾问单位.贷款案件").Current
        r.Reject()
        e.Form.Close()

    End Sub

    Sub AvRVPV77lHyTpOHZL(e As Foxtable.ControlEventArgs)
        Tables("利率表").AddNew()
    End Sub

    '导出
    Sub ApbIIT0xpwMWmgMN6(e As Foxtable.ControlEventArgs)
        ' Exports every column and row of 欠款利息计算_Table1, the interest breakdown that
        ' A20afziSg1AkgkNpB builds, to a .xls file the user names. Choosing Cancel in the dialog
        ' skips everything.
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            Dim tb As Table = Tables("欠款利息计算_Table1")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            ' Sheet row 0 holds the column captions, so every data row is written one row lower
            ' than its grid index.
            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                ' Grid row r, column c goes to sheet cell (r + 1, c). Because sheet column c
                ' matches grid column c, the column indexes from tb.Cols can style sheet columns
                ' below.
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next
            '设置工作表列的样式
            sheet.Cols(tb.Cols("期间起始日").Index).Style = style1
            ' Reuses the named grid columns' indexes as sheet column indexes to apply the
            ' yyyy-MM-dd format to both period dates. Both column names must exist in the grid.
            sheet.Cols(tb.Cols("期间终止日").Index).Style = style1

            ' Nothing is written to disk until this Save. The file goes to the exact path chosen
            ' in the dialog.
            book.Save(dialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Sets defaults for the statistics controls: both year boxes get the current year, and the
    ''' date range runs from one month ago to today. ANJqY8ix1zBhckONX, AErhIG5nEr5cYE7FF and
    ''' A5jSXr1bINHlN2azp read controls with these names when pressed.
    ''' </summary>
    Sub AjjeHgP2z495ZlCZt(e As Foxtable.FormEventArgs)
        e.Form.Controls("NumericComboBox1").value = Date.Today.Year
        e.Form.Controls("NumericComboBox2").value = Date.Today.Year
        ' AddMonths(-1) keeps the day of the month where it can. When the previous month is
        ' shorter, it clamps to that month's last day.
        e.Form.Controls("DateTimePicker1").value = Date.Today.AddMonths(-1)
        e.Form.Controls("DateTimePicker2").value = Date.Today
    End Sub

    Sub Ae6U5RdZrv68WriRZ(e As Foxtable.ControlEventArgs)
        Forms("软件注册").Open()
    End Sub

    Sub AIeqbhvq3g4wVwh5S(e As Foxtable.ControlEventArgs)
        Tables("案件信息.案件进展").AddNew()
    End Sub

    '注册用户
    Sub AqnBaiFSy2Xm25y2n(e As Foxtable.ControlEventArgs)
        '检查填写的内容 
        Dim username As String = e.Form.Controls("TextBox1").text
        ' Registers a new user. It collects six text boxes, checks them in order, encrypts the
        ' password, inserts one row on the server and then copies the account into the local 用户
        ' table. The 推荐 field in TextBox6 is the only optional one.
        Dim pwd As String = e.Form.Controls("TextBox4").text
        Dim confirmpwd As String = e.Form.Controls("TextBox5").text
        Dim email As String = e.Form.Controls("TextBox2").text
        Dim lvsuo As String = e.Form.Controls("TextBox3").text
        Dim tjr As String = e.Form.Controls("TextBox6").text
        ' The checks run in sequence, and the first empty or wrong field shows its message and
        ' returns. Nothing reaches the server until every check passes.
        If username = "" Then
            MessageBox.Show("请填写律师姓名!")
            Return
        End If
        If pwd = "" Then
            MessageBox.Show("密码不允许为空!")
            Return
        End If
        If confirmpwd = "" Then
            MessageBox.Show("请填写确认密码!")
            Return
        End If
        If email = "" Then
            MessageBox.Show("请填写邮箱!")
            Return
        End If
        If lvsuo = "" Then
            MessageBox.Show("请填写律所!")
            Return
        End If
        ' Under Option Compare Text at the top of the file, this <> ignores letter case, so "Abc"
        ' and "abc" are treated as the same password here.
        If pwd <> confirmpwd Then
            MessageBox.Show("两次输入的密码不一样,请修改!")
            Return
        End If
        ' Only the presence of "@" is tested here; APTAP6UIGA1YVX8j9 applies a stricter test that
        ' also needs a dot after it.
        If Not email.Contains("@") Then
            MessageBox.Show("邮箱地址格式不正确!")
            Return
        End If

        Dim pwd2 As String
        ' The password is encrypted before it leaves the form. That same text is stored on the
        ' server and in the local 用户 row, and A5zIv8soko3e9E9Ly checks logins by encrypting the
        ' typed old password with the same key pair.
        pwd2 = EncryptText(pwd, "ENCRYPT_KEY", "ENCRYPT_KEY")
        '律之星服务器连接地址
        Dim resourcelink As String = ConfigurationManager.ConnectionStrings("law").ConnectionString

        If Not Connections.TryConnect(resourcelink) Then
            MessageBox.Show("注册服务器无法连通!请检查网络,或稍后再试!")
            Return
        End If

        '设置注册表
        If Not Connections.Contains("sqldb") Then
            Connections.Add("sqldb", resourcelink)
        End If

        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "sqldb"
        ' Builds one INSERT. Each free-text value has its single quotes doubled so it stays inside
        ' its SQL literal, regtime comes from the server's getdate(), and cid records this
        ' machine's ComputerId.
        sqlcmd.CommandText = "insert into reguser(username,pwd,email,lvsuo,regtime,cid,tjr) values('" & Replace(username, "'", "''") & "','" & pwd2 & "','" & Replace(email, "'", "''") & "','" & Replace(lvsuo, "'", "''") & "',getdate(),'" & ComputerId & "','" & Replace(tjr, "'", "''") & "')"
        Dim result As Integer = sqlcmd.ExecuteNonQuery()
        ' Exactly one affected row counts as success. Any other count leaves the local user row
        ' untouched and shows no message.
        If result = 1 Then
            '设置用户
            Dim row As Row = Tables("用户").Rows(0)
            row("用户名") = username
            row("密码") = pwd2
            row("email") = email
            row("cid") = ComputerId
            row("reg") = True
            ' After saving the local row, the registration day is stored encrypted under the
            ' current user's registry key, using the same key pair as the password.
            row.Save()
            '设置注册表
            Registry.SetValue("HKEY_CURRENT_USER\Software\lawyer", "regdate", EncryptText(Date.Today, "ENCRYPT_KEY", "ENCRYPT_KEY"))
            MessageBox.Show("用户注册成功!请重新运行程序!")
            ' The project exits after a successful registration, so the new user state takes
            ' effect on the next start.
            Syscmd.Project.Exit()
            Return

        End If

    End Sub

    Sub AUmaMbdzjwXJDAQZl(e As Foxtable.ControlEventArgs)
        Tables("法规库分类").AddNew()
    End Sub

    Sub ApX1IS5pcbNdZ7iSA(e As Foxtable.ControlEventArgs)
        Forms("服务器基数").Open()
    End Sub

    Sub A4RJBNxV9gLMSc84l(e As Foxtable.ControlEventArgs)
        Dim m As New Foxtable.Process
        ' Opens a fixed web address with the system's default handler through Foxtable.Process.
        m.File = "https://www.fatianshi.cn/legaloffice?source=PARTNER_ID"
        m.Start()

    End Sub

    Sub AUCIIOOEuz3XyRV1w(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            ' Uses the same export pattern as ApbIIT0xpwMWmgMN6, here for 数据统计_Table4, whose rows
            ' come from the receipt query in A5jSXr1bINHlN2azp. Only 收回日期 gets the date format.
            Dim tb As Table = Tables("数据统计_Table4")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next
            '设置工作表列的样式
            sheet.Cols(tb.Cols("收回日期").Index).Style = style1

            book.Save(dialog.FileName)
        End If
    End Sub

    Sub AbfNlTVFXYYuWyVr1(e As Foxtable.ControlEventArgs)
        ' Closing discards the current linked 案例法规库 row only when its 主题 is empty, which is the
        ' case for a row added by AXNT3grEwnbS10NAF and never filled. A row that has a subject is
        ' left as it is.
        If Tables("案件信息.案例法规库").Current("主题") = "" Then
            Dim r As Row = Tables("案件信息.案例法规库").Current
            r.Reject()
        End If
        e.Form.Close()

    End Sub

    Sub And7TFBnojOHJFYfA(e As Foxtable.ControlEventArgs)
        ' Save handler for the case-linked 案例法规库 entry. ArazoCQH6A9lCCGDO runs the same three
        ' checks for the top-level 案例法规库 table.
        Dim type As String = e.Form.Controls("DropBox1").text
        Dim content As String = e.Form.Controls("TextBox1").text
        Dim keywords1 As String = e.Form.Controls("TextBox3").text
        Dim keywords2 As String = e.Form.Controls("TextBox4").text
        Dim keywords3 As String = e.Form.Controls("TextBox5").text
        '检查数据
        If content = "" Then
            MessageBox.Show("请输入--主题内容")
            Return
        End If
        ' Rejects only when all three keyword boxes are empty; any single keyword is enough.
        If keywords1 = "" And keywords2 = "" And keywords3 = "" Then
            MessageBox.Show("请至少输入一个关键词!")
            Return
        End If

        If type = "" Then
            MessageBox.Show("请选择一个分类!")
            Return
        End If
        ' Saves only the current row of the relation table, so other pending rows in it stay
        ' unsaved.
        Tables("案件信息.案例法规库").Current.Save()
        MessageBox.Show("保存成功")
        e.Form.Close()
    End Sub

    Sub A2MX1YfF4hUk8WcOQ(e As Foxtable.FormEventArgs)
        Dim Browser As WinForm.WebBrowser = e.Form.Controls("WebBrowser1")
        ' Navigates to the hlink of the article selected in 律师资料_Table1, as loaded by
        ' AHTepYGsbWNLqfLZZ.
        Browser.Address = Tables("律师资料_Table1").Current("hlink")
    End Sub

    '每日新增提醒
    Sub Ayn99jwcjSYE5Mv9N(e As Foxtable.FormEventArgs)
        '需要统计的案件
        Dim result As List(Of DataRow)

        '删除已有的今日提醒
        For Each item As DataRow In DataTables("提醒").DataRows
            ' Deletes every existing reminder first, so after this handler 提醒 holds only the
            ' reminders computed for today.
            item.Delete()
        Next

        ' dt1 holds the cases and dt2 the case progress. Progress rows point to their case through
        ' 案件ID, which equals the case's _Identify.
        Dim dt1 As DataTable = DataTables("案件信息")
        Dim dt2 As DataTable = DataTables("案件进展")

        '提醒表
        Dim tixing As Table = Tables("提醒")

        ' DayOfWeek numbers Sunday as 0, which is why the array starts with 星期日; a Wednesday (3)
        ' picks 星期三.
        Dim weekday() As String = {"星期日", "星期一", "星期二", "星期三", "星期四", "星期五", "星期六"}
        e.Form.Controls("Label3").text = Tables("用户").Rows(0)("用户名") & " 律师 您好!"
        e.Form.Controls("Label4").text = "今天是: " & Format(Date.Today, "D") & "  " & weekday(Date.Today.DayOfWeek)

        '统计案件信息
        '进行中的案件
        Dim jxzcount As Integer = dt1.Compute("count(_Identify)", " [扩展1]='进行中'")
        ' Only cases whose 扩展1 is exactly 进行中 count as in progress. The same condition gates every
        ' case reminder below.
        e.Form.Controls("Label8").text = jxzcount & "件"
        ' Cases count as won when 案件结果 is 胜诉 or 调解我方优势, whatever their 扩展1.
        Dim winJJcount As Integer = dt1.Compute("count(_Identify)", " [案件结果]='胜诉' Or [案件结果]='调解我方优势'")
        e.Form.Controls("Labelwin").text = winJJcount & "件"
        '挽回损失(万)
        Dim winmoney As Double = dt1.Compute("sum(客户挽回损失)")
        ' Shows the sum in units of 10,000 with two decimals; for example, 1,234,567 displays as
        ' 123.46万元.
        e.Form.Controls("Labelm").text = Round2(winmoney / 10000, 2) & "万元"




        '提醒未来2天开庭的案件
        result = dt1.Select("[开庭时间]<'" & Date.Today.AddDays(2) & " 18:00' and [开庭时间]>'" & Date.Today.AddDays(2) & " 05:00' and [扩展1]='进行中'")
        ' Lists hearings two days from today that fall strictly between 05:00 and 18:00, one
        ' reminder each. A hearing at exactly 18:00 or outside that window is not listed.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            tixing.Current("提醒事项") = "于后天" & CStr(row("开庭时间")) & "开庭,请提前准备!"
        Next

        '提醒未来1天开庭的案件
        result = dt1.Select("[开庭时间]<'" & Date.Today.AddDays(1) & " 18:00' and [开庭时间]>'" & Date.Today.AddDays(1) & " 05:00' and [扩展1]='进行中'")
        ' Uses the same window one day ahead, so a given hearing shows up here one day after it
        ' appeared in the two-day list.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            tixing.Current("提醒事项") = "于明天" & CStr(row("开庭时间")) & "开庭,请提前准备!"
        Next

        '提醒举证期限到期的案件
        result = dt1.Select("[举证期限日]='" & Date.Today.AddDays(3) & "' and [扩展1]='进行中'")
        ' Deadlines match by equality with the day three days ahead, so each 举证期限日 produces a
        ' reminder on exactly one day. A stored value that carries a time of day does not match.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            tixing.Current("提醒事项") = "举证期限于" & CStr(row("举证期限日")) & "到期,请提前准备!"
        Next

        '提醒查封到期的案件
        result = dt1.Select("[查封截止日]='" & Date.Today.AddDays(3) & "' and [扩展1]='进行中'")
        ' 查封截止日 here, and 冻结截止日 and 扣押截止日 below, follow the same exactly-three-days-ahead rule.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            tixing.Current("提醒事项") = "查封截止于" & CStr(row("查封截止日")) & "到期,请提前准备!"
        Next

        '提醒冻结到期的案件
        result = dt1.Select("[冻结截止日]='" & Date.Today.AddDays(3) & "' and [扩展1]='进行中'")
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            tixing.Current("提醒事项") = "冻结截止于" & CStr(row("冻结截止日")) & "到期,请提前准备!"
        Next

        '提醒扣押到期的案件
        result = dt1.Select("[扣押截止日]='" & Date.Today.AddDays(3) & "' and [扩展1]='进行中'")
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            tixing.Current("提醒事项") = "扣押截止于" & CStr(row("扣押截止日")) & "到期,请提前准备!"
        Next

        '提醒民事案件上诉状和申请书的案件
        result = dt1.Select("([案件类型]='民事' Or [案件类型]='行政诉讼') and [判决送达时间]>='" & Date.Today.AddDays(-15) & "' and [扩展1]='进行中'")
        ' Covers civil and administrative judgments served within the last 15 days.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            Dim outday As TimeSpan = Date.Today - CDate(row("判决送达时间"))
            ' Days left in the 15-day count. For example, a judgment served 4 days ago gives 15 −
            ' 4 = 11, and one served today gives 15.
            Dim nn As Integer = 15 - outday.Days
            tixing.Current("提醒事项") = "判决送达日:" & CStr(row("判决送达时间")) & ",距离上诉截止还有" & nn & "天!"
        Next

        '提醒民事案件申请复议的案件
        result = dt1.Select("([案件类型]='民事' Or [案件类型]='行政诉讼') and [裁定送达时间]>='" & Date.Today.AddDays(-10) & "' and [扩展1]='进行中'")
        ' Rulings in the same case types use a 10-day count; one served 3 days ago shows 7.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            Dim outday As TimeSpan = Date.Today - CDate(row("裁定送达时间"))
            Dim nn As Integer = 10 - outday.Days
            tixing.Current("提醒事项") = "裁定送达日:" & CStr(row("裁定送达时间")) & ",距离上诉截止还有" & nn & "天!"
        Next

        '提醒刑事案件上诉状和申请书的案件
        result = dt1.Select("[案件类型]='刑事' and [判决送达时间]>='" & Date.Today.AddDays(-10) & "' and [扩展1]='进行中'")
        ' Criminal judgments use a 10-day count, computed the same way.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            Dim outday As TimeSpan = Date.Today - CDate(row("判决送达时间"))
            Dim nn As Integer = 10 - outday.Days
            tixing.Current("提醒事项") = "判决送达日:" & CStr(row("判决送达时间")) & ",距离上诉截止还有" & nn & "天!"
        Next

        '提醒刑事案件申请复议的案件
        result = dt1.Select("[案件类型]='刑事' and [裁定送达时间]>='" & Date.Today.AddDays(-5) & "' and [扩展1]='进行中'")
        ' Criminal rulings use a 5-day count; one served 2 days ago shows 3.
        For Each row As DataRow In result
            tixing.AddNew()
            tixing.Current("案件名称") = row("案件名称")
            Dim outday As TimeSpan = Date.Today - CDate(row("裁定送达时间"))
            Dim nn As Integer = 5 - outday.Days
            tixing.Current("提醒事项") = "裁定送达日:" & CStr(row("裁定送达时间")) & ",距离上诉截止还有" & nn & "天!"
        Next

        '案件进展计划完成不在计划时间
        result = dt2.Select("[计划开始时间]<'" & Date.Today.AddDays(1) & " 23:00' and [计划开始时间]>'" & Date.Today.AddDays(1) & " 03:00'")
        ' Lists progress items planned to start tomorrow, strictly between 03:00 and 23:00.
        For Each row As DataRow In result
            ' Looks up the owning case by 案件ID. A progress row whose case no longer exists is
            ' skipped instead of producing a reminder without a case name.
            Dim currentCase As DataRow = dt1.Find("_Identify=" & CStr(row("案件ID")))
            If currentCase Is Nothing Then Continue For
            tixing.AddNew()
            tixing.Current("案件名称") = currentCase("案件名称")
            tixing.Current("提醒事项") = row("案件进展") & "计划于明天" & CStr(row("计划开始时间")) & "开始,请提前准备!"
        Next

        ' Lists progress items whose planned completion falls two days ahead, in the same
        ' 03:00–23:00 window.
        result = dt2.Select("[计划完成时间]<'" & Date.Today.AddDays(2) & " 23:00' and [计划完成时间]>'" & Date.Today.AddDays(2) & " 03:00'")
        For Each row As DataRow In result
            Dim currentCase As DataRow = dt1.Find("_Identify=" & CStr(row("案件ID")))
            If currentCase Is Nothing Then Continue For
            tixing.AddNew()
            tixing.Current("案件名称") = currentCase("案件名称")
            tixing.Current("提醒事项") = row("案件进展") & "计划于后天" & CStr(row("计划完成时间")) & "结束,请尽快完成工作!"
        Next

    End Sub

    Sub Ag1ayGqGRjSd9c5KA(e As Foxtable.FormEventArgs)
        '删除已有的今日提醒
        For Each item As DataRow In DataTables("提醒").DataRows
            ' Clears all reminders the same way Ayn99jwcjSYE5Mv9N does before refilling, so no
            ' reminder rows are left once this form event fires.
            item.Delete()
        Next
    End Sub

    Sub AwwBAentBuyHELKJp(e As Foxtable.ControlEventArgs)
        ' Removes the current 模板明细 row without saving. The removal is committed when
        ' Az2S5pPy4htbMfh7G saves 模板明细.
        Dim table As Table = Tables("工作流程模板.模板明细")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
        End If
    End Sub

    Sub AqFoEpyBTYwNVqetC(e As Foxtable.ControlEventArgs)
        Tables("工作流程模板.模板明细").AddNew()
    End Sub

    '数据还原
    Sub A2CsTq9rgBMngcVFS(e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        ' Restore asks first because it replaces the live database file.
        result = MessageBox.Show("还原数据将使用备份覆盖现有数据库,是否确认?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim dialog As New FolderBrowserDialog
            dialog.Description = "选择备份文件存放的文件夹"
            If dialog.ShowDialog = DialogResult.OK Then
                Dim sPath As String = dialog.SelectedPath

                ' Copies lawyer.mdb from the chosen folder over the project's copy, overwriting
                ' it. The folder must hold a file with exactly that name, as written by the backup
                ' handler Aj1N72ZxaUfYU4IfP.
                FileSys.CopyFile(System.IO.Path.Combine(sPath, "lawyer.mdb"), ProjectPath & "lawyer.mdb", True)
                MessageBox.Show("还原完成!")
            End If
        End If
    End Sub

    '刷新列表 
    Sub A5EQuZpg42CMkU0HD(e As Foxtable.ControlEventArgs)
        ' The first row with an empty 名称 stops the handler, so nothing in 法规库分类 is saved until
        ' every name is filled.
        For Each row As DataRow In DataTables("法规库分类").DataRows
            If row("名称") = "" Then
                MessageBox.Show("名称不允许为空!")
                Return
            End If
        Next
        DataTables("法规库分类").Save()
        MessageBox.Show("保存成功!")
    End Sub

    Sub AsASIvPfjkV9B0PME(e As Foxtable.FormEventArgs)
        ' Builds "Y|Y-1|…|Y-10" from the current year Y: eleven selectable years, newest first.
        Dim sysyear As Integer = Date.Today.Year
        Dim yearlist As String = sysyear
        For i As Integer = 1 To 10
            Dim year1 As Integer = sysyear - i
            yearlist = yearlist & "|" & year1
        Next
        e.Form.Controls("ComboBox1").ComboList = yearlist
    End Sub

    Sub Aj1N72ZxaUfYU4IfP(e As Foxtable.ControlEventArgs)
        '备份
        Dim dialog As New FolderBrowserDialog
        dialog.Description = "选择备份文件存放的文件夹"
        If dialog.ShowDialog = DialogResult.OK Then
            Dim sPath As String = dialog.SelectedPath
            ' Writes lawyer.mdb into the chosen folder, overwriting an older backup of the same
            ' name there. A2CsTq9rgBMngcVFS restores from that same file name.
            FileSys.CopyFile(ProjectPath & "lawyer.mdb", System.IO.Path.Combine(sPath, "lawyer.mdb"), True)
            MessageBox.Show("备份完成!")
        End If
    End Sub

    Sub AYQpjCDiWo8RX5iDj(e As Foxtable.ControlEventArgs)
        ' Fills the Excel template from Attachments with Build and saves the result under Reports
        ' with a fixed name, so each run reuses that path. The saved file is then opened with its
        ' default program.
        Dim book As New Foxtable.XLS.Book(Foxtable.ProjectPath & "Attachments\人身损害赔偿模板.xls")
        Dim path As String = Foxtable.ProjectPath & "Reports\人身损害赔偿.xls"
        book.Build()
        book.Save(path)

        Dim m As New Foxtable.Process
        m.File = path
        m.Start()
    End Sub

    Sub AyUa4tJ8KvcUhkAcV(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            ' Exports the current unit's 工作记录 rows. 开始时间 and 结束时间 get the yyyy-MM-dd format, so
            ' the sheet shows only the date part of those columns.
            Dim tb As Table = Tables("顾问单位.工作记录")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next
            '设置工作表列的样式
            sheet.Cols(tb.Cols("开始时间").Index).Style = style1
            sheet.Cols(tb.Cols("结束时间").Index).Style = style1

            book.Save(dialog.FileName)
        End If
    End Sub

    Sub AnSxLFjeRKWzyMjHV(e As Foxtable.ControlEventArgs)
        ' Names the output file after the 当事人 followed by 所函, so generating again for the same
        ' client reuses the same path under Reports.
        Dim dfdw As String = Tables("案件信息").Current.Item("当事人") & "所函"
        Dim _template As String

        Dim currentcase As Row = Tables("案件信息").Current

        ' 原告 or 上诉人 selects the plaintiff-side template, and 被告 or 被上诉人 the defendant-side one. An
        ' empty value stops with a prompt, and any other value falls back to the plaintiff-side
        ' template.
        If currentcase("诉讼地位") = "原告" Or currentcase("诉讼地位") = "上诉人" Then
            _template = ProjectPath & "Attachments\律师事务所函原告.doc"
        ElseIf currentcase("诉讼地位") = "被告" Or currentcase("诉讼地位") = "被上诉人" Then
            _template = ProjectPath & "Attachments\律师事务所函被告.doc"
        ElseIf currentcase("诉讼地位") = "" Then
            MessageBox.Show("请先选择【诉讼地位】")
            Return
        Else
            _template = ProjectPath & "Attachments\律师事务所函原告.doc"
        End If

        Dim _path As String = Foxtable.ProjectPath & "Reports\" & dfdw & ".doc"
        Dim w As Foxtable.WordReport
        w = New Foxtable.WordReport(Foxtable.Tables("案件信息"), _template, _path)
        ' Fills the template from the current case row only, then shows the result.
        w.BuildOne(currentcase)
        w.Show()
    End Sub

    Sub AlPTsF6FT1Lx4ABaf(e As Foxtable.ControlEventArgs)
        ' Counts days inclusively from DateTimePicker1 to the sender's value: the same day gives 1
        ' and the next day gives 2. The count is stored as text in 误工天数.
        Dim datestart As Date = e.Form.Controls("DateTimePicker1").value
        Dim dateend As Date = e.Sender.value
        Dim sc As Integer = (dateend - datestart).Days + 1
        Tables("人损赔偿").Current("误工天数") = CStr(sc)
    End Sub

    Sub AKFiTGwegCoa2Sma2(e As Foxtable.ControlEventArgs)
        ' Saves every pending 收回案件款 row of the current case in one call.
        Tables("案件信息.收回案件款").Save()
        MessageBox.Show("已保存!")
    End Sub

    Sub A5bC9Z5BDAbMurVhb(e As Foxtable.FormEventArgs)
        ' Runs the project function "updatetable", then exits, so the program starts again only
        ' after the update has run.
        Functions.Execute("updatetable")
        MessageBox.Show("更新完成,请重启软件!")
        Syscmd.Project.Exit()
    End Sub

    Sub AMLcxa1vuEIxlpnjh(e As Foxtable.FormEventArgs)
        ' Works on the underlying browser control so that script error dialogs are suppressed
        ' before navigating to the fixed address.
        Dim browser = e.Form.Controls("webbrowser1").basecontrol
        browser.ScriptErrorsSuppressed = True
        browser.navigate("https://partner.fatianshi.cn?source=PARTNER_ID")
    End Sub

    Sub AkSxf7NFdG0nP7uIK(e As Foxtable.ControlEventArgs)
        Dim key As String = e.Form.Controls("TextBox1").text
        Dim filter As String
        ' filter is assigned only when text was entered. Typed quotes are doubled, and a unit
        ' matches when its 单位名称 contains the text anywhere.
        If key <> "" Then
            filter = "单位名称 like '%" & Replace(key, "'", "''") & "%'"
        End If

        DataTables("顾问单位").LoadFilter = filter
        DataTables("顾问单位").Load()
    End Sub

    Sub AX7I8TmjUvuROSW5k(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            ' Exports the quarterly table that AErhIG5nEr5cYE7FF builds. No column in it gets the
            ' date style.
            Dim tb As Table = Tables("数据统计_Table2")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next

            book.Save(dialog.FileName)
        End If
    End Sub

    Sub AG4UkO6ALrgrWEEqc(e As Foxtable.FormEventArgs)
        ' Seeds 工伤参数 through the project function "gscs" only when the table is empty, so existing
        ' parameters are not touched by this event.
        If Tables("工伤参数").Rows.Count = 0 Then
            Functions.Execute("gscs")
        End If
    End Sub

    Sub Ah2IPkN11nB1tiLEv(e As Foxtable.FormEventArgs)
        ' Sets the current linked entry's 类型 to 法规 each time this form event fires.
        Tables("案件信息.案例法规库").Current("类型") = "法规"

    End Sub

    Sub AOL2YN9GMOhJvhB1T(e As Foxtable.ControlEventArgs)
        ' Removes the current template without saving. Az2S5pPy4htbMfh7G saves the current
        ' template row and the 模板明细 table.
        Dim table As Table = Tables("工作流程模板")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
        End If
    End Sub

    Sub A6gOkpP9u5BTRO3LE(e As Foxtable.TreeViewEventArgs)
        ' Node levels follow the tree built from 一级|二级|三级|四级 in AVfvtwT6qaxpQCO0f and
        ' A51ViZs0SqzwhW0Kz. Level 1 stores 二级, level 2 stores 三级 and level 3 stores 四级. Top-level
        ' nodes do nothing, so the dropdown stays open until a deeper category is chosen.
        If e.Node.Level = 1 Then
            Dim currentCase As Row = Tables("案件信息").Current
            Dim dr As DataRow = e.Node.DataRow
            currentCase("案由分类") = dr("二级")
            ' Copies the shown value back from the row, so the dropdown text and the stored 案由分类
            ' always agree.
            e.Form.DropDownBox.Value = currentCase("案由分类")
            e.Form.DropDownBox.CloseDropdown()

        End If
        If e.Node.Level = 2 Then
            Dim currentCase As Row = Tables("案件信息").Current
            Dim dr As DataRow = e.Node.DataRow
            currentCase("案由分类") = dr("三级")
            e.Form.DropDownBox.Value = currentCase("案由分类")
            e.Form.DropDownBox.CloseDropdown()
        End If
        If e.Node.Level = 3 Then
            Dim currentCase As Row = Tables("案件信息").Current
            Dim dr As DataRow = e.Node.DataRow
            currentCase("案由分类") = dr("四级")
            e.Form.DropDownBox.Value = currentCase("案由分类")
            e.Form.DropDownBox.CloseDropdown()
        End If
    End Sub

    Sub AGXaBkX1jnzGcbU4L(e As Foxtable.ControlEventArgs)
        ' Discard path for the 顾问单位 editor. AyqSnxkICS7BMriou is the matching save path.
        Dim r As Row = Tables("顾问单位").Current
        r.Reject()
        e.Form.Close()
    End Sub

    Sub AWwCznj8M8NubOgfS(e As Foxtable.ControlEventArgs)
        Forms("案件统计").Open()
    End Sub

    Sub AJ7cCrOFTXx6Xtk8S(e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定要删除当前数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim table As Table = Tables("人损赔偿")
            If Not table.Current Is Nothing Then
                table.Current.Delete()
                DataTables("人损赔偿").Save()
            End If
            table = Nothing
        End If
    End Sub

    Sub AK9y9MRNtEKCchFZn(e As Foxtable.ControlEventArgs)
        ' Doubles quotes in the keyword before placing it inside the LIKE patterns. The type from
        ' the combo box is used as selected.
        Dim key As String = Replace(e.Form.Controls("TextBox1").text, "'", "''")
        Dim ltype As String = e.Form.Controls("ComboBox1").text
        Dim filter As String = ""
        ' The keyword is searched in 主题 and all three keyword columns. A type alone filters only
        ' on 类型, both combine with and, and neither leaves an empty filter that shows every row.
        If key <> "" Then
            filter = "([主题] like '%" & key & "%' or [关键词1] Like '%" & key & "%' or [关键词2] like '%" & key & "%' or [关键词3] like '%" & key & "%')"
        End If
        If ltype <> "" And key <> "" Then
            filter = filter & " and [类型] = '" & ltype & "'"
        ElseIf key = "" And ltype <> "" Then
            filter = "[类型] = '" & ltype & "'"
        End If
        Tables("案例法规库").Filter = filter
    End Sub

    Sub AwTsLlJDfIpJCOMTr(e As Foxtable.ControlEventArgs)
        Tables("计算参数").Save()
        MessageBox.Show("保存成功!")
    End Sub

    Sub AP2RSXK8Mx6FPE4Jx(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.OpenFileDialog
        '设置文件类型
        dialog.Filter = "EXCEL文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            ' Imports cases from the first sheet of the chosen .xls file. Row 0 is taken as
            ' headings, and each later row becomes a saved 案件信息 row.
            Dim path As String = dialog.FileName
            Dim book As New Foxtable.XLS.Book(path)

            Dim i As Integer '判断是否读完最后一行
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            i = 1
            Dim count As Integer '统计导入的行数
            ' The stop test looks at column 5 (当事人) only. A row with a blank 当事人 ends the import,
            ' even if filled rows follow it.
            Do Until sheet(i, 5).Text = ""
                Dim r As Row = Tables("案件信息").AddNew()
                r("案号") = sheet(i, 0).Text
                r("案件名称") = sheet(i, 1).Text
                r("案件类型") = sheet(i, 2).Text
                r("扩展1") = sheet(i, 3).Text
                r("案件来源") = sheet(i, 4).Text
                r("当事人") = sheet(i, 5).Text
                r("受理日期") = sheet(i, 6).Text
                r("当事人电话") = sheet(i, 7).Text
                r("对方当事人") = sheet(i, 8).Text
                r("代理阶段") = sheet(i, 9).Text
                r("诉讼请求") = sheet(i, 10).Text
                r("标的额") = sheet(i, 11).Text
                r("诉讼利息") = sheet(i, 12).Text
                r("贷款种类") = sheet(i, 13).Text
                r("受理机关") = sheet(i, 14).Text
                r("立案时间") = sheet(i, 15).Text
                r("法官") = sheet(i, 16).Text
                r("扩展2") = sheet(i, 17).Text
                r("开庭时间") = sheet(i, 18).Text
                r("扩展3") = sheet(i, 19).Text
                r("结案日期") = sheet(i, 20).Text
                r("当事人住址") = sheet(i, 21).Text
                r("备注") = sheet(i, 22).Text
                r("贷款逾期天数") = sheet(i, 23).Text
                r("诉讼费收取") = sheet(i, 24).Text
                r("诉讼费金额") = sheet(i, 25).Text
                r("公告费") = sheet(i, 26).Text
                r("补交诉讼费") = sheet(i, 27).Text
                r("案件结果") = sheet(i, 28).Text
                r("撤诉原因") = sheet(i, 29).Text
                r("约申请执行时间") = sheet(i, 30).Text
                r("退诉讼费金额") = sheet(i, 31).Text
                r("退公告费金额") = sheet(i, 32).Text
                r("执行立案时间") = sheet(i, 33).Text
                r("执行标的") = sheet(i, 34).Text
                r("执行利息") = sheet(i, 35).Text
                r("收回公告费") = sheet(i, 36).Text
                r("收回诉讼费") = sheet(i, 37).Text
                r("结案原因") = sheet(i, 38).Text
                r("剩余金额") = sheet(i, 39).Text
                r("利息") = sheet(i, 40).Text
                r("法院执行情况") = sheet(i, 41).Text
                ' Column 42 is skipped in this mapping because it is read below as the amount
                ' already recovered, so the mapping resumes at column 43.
                r("其他费用") = sheet(i, 43).Text
                r("费用名称") = sheet(i, 44).Text
                r("执行案号") = sheet(i, 45).Text
                r("执行法官") = sheet(i, 46).Text
                r("执行法官电话") = sheet(i, 47).Text
                ' Each case row is saved before its recovered amount is added.
                r.Save()

                ' Blank text counts as 0. Any positive value creates one 收回案件款 row dated today,
                ' with the amount as principal and zero interest.
                Dim skje As Double = If(sheet(i, 42).Text = "", 0, CDbl(sheet(i, 42).Text))
                If skje > 0 Then
                    '导入收回款
                    Dim r1 As Row = Tables("案件信息.收回案件款").AddNew()
                    r1("收回日期") = Date.Today
                    r1("收回本金") = skje
                    r1("收回利息") = 0
                    r1("备注") = "导入历史数据"
                    r1.Save()
                End If

                i = i + 1
                ' count starts from Integer's default of 0 and ends equal to the number of
                ' imported case rows.
                count = count + 1
            Loop
            MessageBox.Show("共导入【" & count & "】条数据")

        End If

    End Sub

    '删除“法规库分类”
    Sub AHwj3JBYR2djxTYDd(e As Foxtable.ControlEventArgs)
        ' Deletes and saves the current category at once, without asking for confirmation.
        Dim table As Table = Tables("法规库分类")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            DataTables("法规库分类").Save()
        End If
        table = Nothing
    End Sub

    Sub AlazfB0puyS0UdnII(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub As3H8jdBWM3kkBWJ4(e As Foxtable.ControlEventArgs)
        ' CurrentTable is Nothing when no table is active; the calculator opens only when there is
        ' one.
        If Not CurrentTable Is Nothing Then
            CurrentTable.OpenCalculator()
        End If

    End Sub

    Sub AWmVCO0B1w7CJrMyr(e As Foxtable.ControlEventArgs)
        Dim r As Row = Tables("顾问单位.工作记录").Current
        r.Reject()
        e.Form.Close()

    End Sub

    '注册和客户端菜单
    Sub ATVRLpV10vcBICza3(e As Foxtable.FormEventArgs)
        ' Shows Button4 only while the 案件编辑 form is open.
        If Forms("案件编辑").Opened Then
            e.Form.Controls("Button4").Visible = True
        Else
            e.Form.Controls("Button4").Visible = False
        End If

    End Sub

    '添加行
    Sub AjDUUUEapflRnWfXE(e As Foxtable.ControlEventArgs)
        Tables("案件信息.对方当事人").AddNew()
    End Sub

    Sub AcHkYls1QcEfGZNek(e As Foxtable.ControlEventArgs)
        Forms("找回密码").Open()
    End Sub

    Sub As9lS9dnfOly3zj8R(e As Foxtable.FormEventArgs)
        ' Default view: cases in progress plus those whose 扩展1 was never set, newest 受理日期 first.
        ' ComboBox2 is set to match, so the search in AEvuitJV7ScxfFAP1 starts from the same
        ' status.
        Tables("案件信息").Filter = "扩展1='进行中' or 扩展1 is null"
        e.Form.Controls("ComboBox2").value = "进行中"
        Tables("案件信息").Sort = "受理日期 DESC"
        DataTables("案件信息").AllowDragColumn = True
        Dim table1 As Table = Tables("案件信息_Table2")
        Dim table2 As Table = Tables("案件信息_Table4")
        ' Moves the two plan columns to positions 3 and 4 of 案件信息_Table2 on every load.
        table1.Cols("计划开始时间").Move(3)
        table1.Cols("计划完成时间").Move(4)
        Dim table As Table = Tables("案件信息")
        ' With no current case, the "False" filters show no rows in either side table. Otherwise
        ' both show only the rows whose 案件ID equals the current case's _Identify. This runs once,
        ' at load.
        If table.Current Is Nothing Then
            table1.Filter = "False"
            table2.Filter = "False"
        Else
            table1.Filter = "案件ID = " & table.Current("_Identify")
            table2.Filter = "案件ID = " & table.Current("_Identify")
        End If
        table = Nothing
        ' A "0" from checkreg disables Button4.
        If Functions.Execute("checkreg") = "0" Then
            e.Form.Controls("Button4").Enabled = False
        End If
        '加载案件选择的列
        Dim sysyear As Integer = Date.Today.Year
        ' Builds the same eleven-year list as AsASIvPfjkV9B0PME.
        Dim yearlist As String = sysyear
        For i As Integer = 1 To 10
            Dim year1 As Integer = sysyear - i
            yearlist = yearlist & "|" & year1
        Next
        e.Form.Controls("ComboBox1").ComboList = yearlist

        ' Restores the column layout saved by AmeNK91aBBHJwdCcd when that file exists; otherwise
        ' the default layout stays.
        If FileSys.FileExists(ProjectPath & "setcol.txt") Then
            Dim str As String = FileSys.ReadAllText(ProjectPath & "setcol.txt")
            Tables("案件信息").SetColVisibleWidth(str)
        End If

    End Sub

    Sub AezvCQgltMm8ZszaK(e As Foxtable.FormEventArgs)
        ' Gives a new or incomplete case the defaults 民事 and 进行中. 进行中 is the status that the
        ' reminder and statistics code count as active.
        If Tables("案件信息").Current("案件类型") = "" Then
            Tables("案件信息").Current("案件类型") = "民事"
        End If
        If Tables("案件信息").Current("扩展1") = "" Then
            Tables("案件信息").Current("扩展1") = "进行中"
        End If
        Dim comboBox1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")
        ' Offers the 案件来源 values already present in 案件信息 as the combo choices.
        comboBox1.ComboList = DataTables("案件信息").GetComboListString("案件来源")

        Dim tb As Table = Tables("案件信息.案件进展")

        ' Orders the progress columns as 待办, 完成 and the two plan times, right after the first
        ' column.
        tb.Cols("待办").Move(1)
        tb.Cols("完成").Move(2)
        tb.Cols("计划开始时间").Move(3)
        tb.Cols("计划完成时间").Move(4)

    End Sub

    Sub AYKIhkQaESTyDQJJB(e As Foxtable.FormEventArgs)
        ' When the case form closes, a current case with an empty 案件名称 is discarded, so a row
        ' added and left blank is not kept.
        If Tables("案件信息").Current("案件名称") = "" Then
            Dim r As Row = Tables("案件信息").Current
            r.Reject()
        End If
    End Sub

    Sub A56AmgcnU4wYJBI0j(e As Foxtable.ControlEventArgs)
        ' Adds a blank entry first, so the 法规编辑 form opens on it. AkQ1Txoq1m3CbCkqR discards it
        ' and ArazoCQH6A9lCCGDO saves it.
        Tables("案例法规库").AddNew()
        Forms("法规编辑").Open()
    End Sub

    Sub ALOdacVsrswUeen7E(e As Foxtable.TreeViewEventArgs)
        e.Form.DropDownBox.Value = e.Node.Text

        e.Form.DropDownBox.CloseDropdown()
    End Sub

    Sub Av1bTrXltEHvCQjIe(e As Foxtable.ControlEventArgs)
        ' Computes the inclusive day count for 护理天数 with the same rule as AlPTsF6FT1Lx4ABaf; dates
        ' three days apart give 4.
        Dim datestart As Date = e.Form.Controls("DateTimePicker3").value
        Dim dateend As Date = e.Sender.value
        Dim sc As Integer = (dateend - datestart).Days + 1
        Tables("人损赔偿").Current("护理天数") = CStr(sc)

    End Sub

    Sub A20iixrKAANGZmDrc(e As Foxtable.ControlEventArgs)
        ' Save handler for the case form. Both the case name and the party are required before
        ' anything is written.
        Dim casename As String = Tables("案件信息").Current("案件名称")
        Dim dsr As String = Tables("案件信息").Current("当事人")
        If casename = "" Then
            MessageBox.Show("请输入案件名称!")
            Return
        End If
        If dsr = "" Then
            MessageBox.Show("请输入被告借款人!")
            Return
        End If
        ' Saves the case row and its 对方当事人 rows locally before any upload, so a failed upload
        ' never loses local data.
        Tables("案件信息").Current.Save()
        Tables("案件信息.对方当事人").Save()

        '手机提醒上传服务器
        If Tables("手机提醒").Rows(0)("开启") = True Then
            ' Uploads only when reminders are switched on in the first 手机提醒 row. The email stored
            ' there keys every server record.
            Dim reg As String = Tables("手机提醒").Rows(0)("邮箱")
            Dim ktsj As DateTime

            ' An empty date is replaced by the fixed early date shown, so the server always
            ' receives a value for each of the three fields.
            If Tables("案件信息").Current.IsNull("开庭时间") Then
                ktsj = CDate("1990-1-1")
            Else
                ktsj = Tables("案件信息").Current("开庭时间")
            End If

            Dim pjsd As DateTime
            If Tables("案件信息").Current.IsNull("判决送达时间") Then
                pjsd = CDate("1990-1-1")
            Else
                pjsd = Tables("案件信息").Current("判决送达时间")
            End If
            Dim csd As DateTime
            If Tables("案件信息").Current.IsNull("裁定送达时间") Then
                csd = CDate("1990-1-1")
            Else
                csd = Tables("案件信息").Current("裁定送达时间")

            End If

            ' Connects to the server named "sa" in the configuration. If it cannot be reached, the
            ' data stays saved locally and the handler returns after a message.
            Dim server As String = ConfigurationManager.ConnectionStrings("sa").ConnectionString

            '设置softwebapi
            If Not Connections.TryConnect(server) Then
                MessageBox.Show("数据已保存!但服务器无法连通!提醒数据无法上传!")
                Return
            End If

            '设置注册表
            If Not Connections.Contains("sqldb") Then
                ' If another handler already registered "sqldb" this session, that earlier
                ' registration is kept and this one is not added.
                Connections.Add("sqldb", server)
            End If
            Dim count As Integer = 0
            Dim sqlcmd As New SQLCommand
            sqlcmd.ConnectionName = "sqldb"
            ' Checks whether this email already has a record for this case id. The count decides
            ' between insert and update.
            Dim cdtext As String = "select count(_Identify) from [cases] where email='" & Replace(reg, "'", "''") & "' and caseid =" & CStr(Tables("案件信息").Current("_Identify"))

            sqlcmd.CommandText = cdtext
            count = sqlcmd.ExecuteScalar
            If count = 0 Then
                ' The first upload stores the case name, case type and three dates. The update
                ' branch below changes only the dates.
                cdtext = "insert into [cases](email,caseid,casename,ktsj,pjsd,cdsd,casetype) values('" & Replace(reg, "'", "''") & "'," & CStr(Tables("案件信息").Current("_Identify")) & ",'" & Replace(Tables("案件信息").Current("案件名称") & "", "'", "''") & "','" & ktsj & "','" & pjsd & "','" & csd & "','" & Replace(Tables("案件信息").Current("案件类型") & "", "'", "''") & "')"
                sqlcmd.CommandText = cdtext
                ' Any count other than exactly one affected row is reported, but the handler still
                ' ends with the success message.
                If sqlcmd.ExecuteNonQuery <> 1 Then
                    MessageBox.Show("数据保存成功!但上传提醒数据失败!")
                End If
            Else
                cdtext = "UPDATE cases set ktsj='" & ktsj & "',pjsd='" & pjsd & "',cdsd='" & csd & "' where email ='" & Replace(reg, "'", "''") & "' and caseid=" & CStr(Tables("案件信息").Current("_Identify"))
                sqlcmd.CommandText = cdtext
                If sqlcmd.ExecuteNonQuery <> 1 Then
                    MessageBox.Show("数据保存成功!但上传提醒数据失败!")
                End If
            End If
        End If

        MessageBox.Show("保存成功!")

    End Sub

    Sub A90W3svGIxUtFD2dh(e As Foxtable.ControlEventArgs)

        ' Recovers a password. The username comes from the local 用户 row, and the typed email and
        ' firm must match a server registration under that username.
        Dim userrow As Row = Tables("用户").Rows(0)
        Dim uid As String
        Dim lvsuo As String
        Dim username As String
        Dim pwd As String
        uid = e.Form.Controls("TextBox1").text
        lvsuo = e.Form.Controls("TextBox2").text
        username = userrow("用户名")

        If uid = "" Then
            MessageBox.Show("请输入注册邮箱!")
            Return
        End If
        If lvsuo = "" Then
            MessageBox.Show("请输入注册律所!")
            Return
        End If

        ' Makes the new password from the first 8 characters of a GUID in "N" format, which is 32
        ' hex digits without hyphens, so it is 8 hex characters.
        pwd = Guid.NewGuid().ToString("N").Substring(0, 8)
        '决定调试或发布
        Dim resourcelink As String = ConfigurationManager.ConnectionStrings("law").ConnectionString
        If Not Connections.Contains("sqldb") Then
            Connections.Add("sqldb", resourcelink)
        End If
        Dim sqlcmd As New SQLCommand
        Dim mail As MailSender
        sqlcmd.ConnectionName = "sqldb"
        sqlcmd.CommandText = "select count(*) from reguser where username ='" & Replace(username, "'", "''") & "' and email='" & Replace(uid, "'", "''") & "' and lvsuo='" & Replace(lvsuo, "'", "''") & "'"
        ' A match count above zero sends the mail and replaces the password. Otherwise the failure
        ' message below is shown.
        If sqlcmd.ExecuteScalar > 0 Then
            mail = New MailSender
            mail.Host = "smtp.163.com"
            mail.Account = "mailuser"
            ' Reads the mail account's password from the application settings.
            mail.Password = ConfigurationManager.AppSettings("MailPassword")
            mail.From = "mailuser@mail.example"
            mail.To = uid
            mail.Title = "律之星找回密码邮件"
            mail.Content = "您的密码是" & pwd & ",请进入系统后尽快修改!"
            ' SendAsync returns before delivery, so the success message does not confirm that the
            ' mail arrived.
            mail.SendAsync()
            ' Only the local 用户 row gets the new password, encrypted as at registration, so the
            ' check in A5zIv8soko3e9E9Ly accepts it.
            userrow("密码") = EncryptText(pwd, "ENCRYPT_KEY", "ENCRYPT_KEY")
            userrow.Save()

            MessageBox.Show("验证成功,找回密码邮件已经发送,请注意查收!")
            Return
        End If

        MessageBox.Show("验证信息不正确,请重新输入!")

    End Sub

    '统计工作
    Sub A0Km2okefO5pHxN1d(e As Foxtable.ControlEventArgs)
        ' Yearly figures for the chosen year, which is turned into a range from its first to its
        ' last calendar day. The date literals are wrapped in # in these Compute filters.
        Dim anjcount As Integer
        Dim anjjecount As Double
        Dim anjshoufei As Double
        Dim anjzongsun As Double
        Dim income As Double
        Dim gwf As Double
        Dim workfee As Double
        Dim dt1 As DataTable = Datatables("案件信息")
        Dim dt2 As DataTable = Datatables("顾问单位")
        Dim dt3 As DataTable = Datatables("工作记录")
        Dim year As String = e.Form.Controls("ComboBox1").text
        If year = "" Then
            MessageBox.Show("请选择【年度】!")
            Return
        End If
        ' The year text becomes the Date constructor's year. An empty choice has already been
        ' stopped above.
        Dim starttime As DateTime = New Date(year, 1, 1)
        Dim endtime As New Date(year, 12, 31)

        '单位顾问_案件信息
        '案件数量
        anjcount = dt1.Compute("Count(案件名称)", "受理日期>=#" & starttime & "# and 受理日期<=#" & endtime & "#")
        e.Form.Controls("Label7").text = anjcount & "件"
        '案件金额
        anjjecount = dt1.Compute("Sum(标的额)", "受理日期>=#" & starttime & "# and 受理日期<=#" & endtime & "#")
        e.Form.Controls("Label8").text = anjjecount & "元"
        '总代理费
        anjzongsun = dt1.Compute("Sum(代理费)", "受理日期>=#" & starttime & "# and 受理日期<=#" & endtime & "#")
        e.Form.Controls("Label9").text = anjzongsun & "元"
        '实收
        anjshoufei = dt1.Compute("Sum(扣除税费)", "受理日期>=#" & starttime & "# and 受理日期<=#" & endtime & "#")
        e.Form.Controls("Label10").text = anjshoufei & "元"
        '总顾问费
        gwf = dt2.Compute("Sum(顾问费)")
        '工作时间
        workfee = dt3.Compute("Sum(收费金额)", "开始时间>=#" & starttime & "# and 开始时间<=#" & endtime & "#")
        ' Label13 adds the 顾问费 of all loaded units, with no year condition, to the year's charged
        ' work fees.
        e.Form.Controls("Label13").text = gwf + workfee & "元"

        ' Income is agency fees plus retainer plus work fees minus 扣除税费; for example, 50000 +
        ' 12000 + 3000 − 5000 = 60000.
        income = anjzongsun + gwf + workfee - anjshoufei
        e.Form.Controls("Label11").text = income & "元"
    End Sub

    '删除计算参数
    Sub AkkvBpsZoU0V3SV2h(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("计算参数")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            DataTables("计算参数").Save()
        End If
        table = Nothing
    End Sub

    Sub AtpsQNVZt8QOZxC0w(e As Foxtable.FormEventArgs)
        ' Shows this machine's ComputerId. Au8oB4cjAR1MwKTGw checks machine and USB codes against
        ' the same value.
        e.Form.Controls("TextBox1").Value = ComputerId
    End Sub

    Sub A7sX30Hiy6HA1qS18(e As Foxtable.FormEventArgs)
        ' Static keeps _first for the rest of the session, so the first entry is selected
        ' automatically only the first time. Later runs keep the user's choice.
        Static _first As Boolean

        Dim comboBox1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")
        Dim textBox3 As WinForm.TextBox = e.Form.Controls("TextBox3")

        Dim u As String

        ' An empty result from GetUPath leads to the not-detected message. A non-empty one becomes
        ' the combo list.
        u = Functions.Execute("GetUPath", "")
        If u <> "" Then
            comboBox1.ComboList = u
            If _first = False Then
                comboBox1.SelectedIndex = 0
                _first = True
            End If
            ' Puts the identifier that GetUID returns for the selected entry into TextBox3.
            textBox3.Value = Functions.Execute("GetUID", comboBox1.Value)
        Else
            textBox3.Value = "未检测到U盘!"
        End If


    End Sub

    Sub AsOv0ltcR1V56L6DX(e As Foxtable.ControlEventArgs)
        ' Discard path for the 人损赔偿 editor: unsaved changes of the current row are rejected before
        ' closing.
        Dim r As Row = Tables("人损赔偿").Current
        r.Reject()
        e.Form.Close()
    End Sub

    Sub AULg1jrZP2zbMgCDd(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("人损赔偿.被抚养人")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            Tables("人损赔偿.被抚养人").Save()
        End If
        table = Nothing
    End Sub

    Sub AkIz7FUw8Bdpxn3do(e As Foxtable.ControlEventArgs)
        Dim m As New Foxtable.Process
        ' Opens a fixed article address with the system's default handler.
        m.File = "https://zhuanlan.zhihu.com/p/38568553"
        m.Start()

    End Sub

    '手机提醒
    Sub APTAP6UIGA1YVX8j9(e As Foxtable.ControlEventArgs)
        ' Validates the address only when one is typed. An empty address is accepted only while
        ' the reminder checkbox is off.
        Dim reg As String = e.Form.Controls("TextBox2").value
        If reg <> "" Then
            If Not reg.Contains("@") Then
                MessageBox.Show("邮件格式不正确!")
                Return
            End If
            reg = reg.Substring(reg.IndexOf("@"))
            If Not reg.Contains(".") Then
                MessageBox.Show("邮件格式不正确!")
                Return
            End If

        ElseIf e.Form.Controls("CheckBox1").checked = True Then
            MessageBox.Show("请输入邮件地址!!")
            Return
        End If
        ' Writes the settings to the first 手机提醒 row and saves them at once. A20iixrKAANGZmDrc and
        ' AS1yPvkM8V0QFlT7q read them back.
        Tables("手机提醒").Rows(0)("邮箱") = e.Form.Controls("TextBox2").value
        Tables("手机提醒").Rows(0)("开启") = e.Form.Controls("CheckBox1").checked
        DataTables("手机提醒").Save()
        MessageBox.Show("设置已保存!")

    End Sub

    '案件报表_统计图表
    Sub Ai5kjuefPRqFFd2wk(e As Foxtable.FormEventArgs)


        ' Counts cases per 案由分类, counting 当事人 values, into 统计表1, and binds a bar chart to that
        ' table.
        Dim builder As New Foxtable.GroupTableBuilder("统计表1", DataTables("案件信息"))
        builder.Groups.AddDef("案由分类")

        builder.Totals.AddDef("当事人", AggregateEnum.Count, "数量")

        builder.Build()

        Dim chart1 As WinForm.Chart = e.Form.Controls("Chart1")
        chart1.DataSource = "统计表1"

        chart1.ChartType = ChartTypeEnum.Bar
        chart1.SeriesList.Clear()
        Dim series1 As WinForm.ChartSeries = chart1.SeriesList.Add()
        series1.X.DataField = "案由分类"
        series1.Y.DataField = "数量"
        series1.DataLabelText = "{#YVAL}"
        chart1.VisualEffect = True
    End Sub

    Sub AX90gOdNrubrYdCTv(e As Foxtable.ControlEventArgs)
        ' Unregistered installs, where checkreg returns "0", cannot import templates.
        If Functions.Execute("checkreg") = "0" Then
            MessageBox.Show("模板功能只有注册用户才能使用!")
            Return
        End If
        '导入案件进展模板到案件信息-案件进展
        'sqlcommand访问服务器
        Dim tid As Integer
        Dim table As Table = Tables("工作流程模板")
        If Not table.Current Is Nothing Then
            ' tid keeps its default of 0 when no template is current, and the query then asks for
            ' 模板ID=0.
            tid = table.Current("_Identify")
        End If
        table = Nothing
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "lawyer"
        ' Ordering by _Identify brings the template nodes back in _Identify order.
        sqlcmd.CommandText = "select * from {模板明细} where 模板ID=" & tid & " order by [_Identify]"
        Dim resultdt As DataTable = sqlcmd.ExecuteReader()
        If resultdt.DataRows.Count > 0 Then
            For Each dr As DataRow In resultdt.DataRows
                ' Each node becomes a new progress row of the current case holding only the node
                ' text. Nothing is saved here, which matches the prompt to edit and then save.
                Tables("案件信息.案件进展").AddNew()
                Tables("案件信息.案件进展").Current("案件进展") = dr("流程节点")
            Next
            MessageBox.Show("导入成功,可以进行编辑,保存!")
            e.Form.Close()
        Else
            MessageBox.Show("该模板没有流程节点,无法导入!")
        End If

    End Sub

    Sub ANJqY8ix1zBhckONX(e As Foxtable.ControlEventArgs)
        ' Takes cases accepted in the chosen year and groups them by the year and month of 受理日期,
        ' summing the money columns. 标的额, 执行标的 and 利息 appear under new captions.
        Dim year As Integer = e.Form.Controls("NumericComboBox1").value
        Dim starttime As DateTime = New Date(year, 1, 1)
        Dim endtime As New Date(year, 12, 31)
        '案件信息_按年月分组
        Dim builder As New Foxtable.GroupTableBuilder("统计表1", DataTables("案件信息"))
        builder.Filter = "受理日期 >= #" & starttime & "# And 受理日期 <= #" & endtime & "#"
        builder.Groups.AddDef("受理日期", DateGroupEnum.Year, "年")
        builder.Groups.AddDef("受理日期", "月")

        builder.Totals.AddDef("标的额", "诉讼本金")
        builder.Totals.AddDef("诉讼利息")
        builder.Totals.AddDef("诉讼标的合计")
        builder.Totals.AddDef("诉讼费金额")
        builder.Totals.AddDef("公告费")
        builder.Totals.AddDef("补交诉讼费")
        builder.Totals.AddDef("退诉讼费金额")
        builder.Totals.AddDef("退公告费金额")
        builder.Totals.AddDef("执行标的", "执行本金")
        builder.Totals.AddDef("执行利息")
        builder.Totals.AddDef("执行标的合计")
        builder.Totals.AddDef("收回公告费")
        builder.Totals.AddDef("收回诉讼费")
        builder.Totals.AddDef("收回案件款合计")
        builder.Totals.AddDef("剩余金额")
        builder.Totals.AddDef("利息", "剩余利息")
        builder.Totals.AddDef("其他费用")

        ' Adds subtotal rows for each group level to the built table.
        builder.Subtotal = True
        builder.Build()

        ' 数据统计_Table1 shows 统计表1, which A8yraGUAhFXnqdEnA exports.
        Tables("数据统计_Table1").DataSource = DataTables("统计表1")

    End Sub

    Sub Aw1oXRZCNjrRaPJhM(e As Foxtable.FormEventArgs)
        Dim treeview As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' Builds the category tree from 上级 and 名称, and puts a "显示所有行" node first.
        ' A4znr90720H5Hu2Jp treats that node as clearing the filter.
        treeview.BuildTree("法规库分类", "上级|名称")
        treeview.Nodes.Insert("显示所有行", 0)
        ' Filtering on a null _Identify starts the list with no rows shown until a node is chosen.
        Tables("案例法规库").Filter = "[_Identify] is null"
        If Functions.Execute("checkreg") = "0" Then
            MessageBox.Show("此功能注册后才可使用!")
            e.Form.Controls("Button1").Enabled = False
            e.Form.Controls("Button2").Enabled = False
        End If
    End Sub

    Sub AErhIG5nEr5cYE7FF(e As Foxtable.ControlEventArgs)
        Dim year As Integer = e.Form.Controls("NumericComboBox2").value
        Dim starttime As DateTime = New Date(year, 1, 1)
        Dim endtime As New Date(year, 12, 31)
        '案件信息_按季度分组
        Dim builder As New Foxtable.GroupTableBuilder("统计表2", DataTables("案件信息"))
        builder.Filter = "受理日期 >= #" & starttime & "# And 受理日期 <= #" & endtime & "#"
        ' Same totals as ANJqY8ix1zBhckONX, but grouped by quarter into 统计表2, which 数据统计_Table2
        ' shows.
        builder.Groups.AddDef("受理日期", DateGroupEnum.Quarter, "季度")
        builder.Totals.AddDef("标的额", "诉讼本金")
        builder.Totals.AddDef("诉讼利息")
        builder.Totals.AddDef("诉讼标的合计")
        builder.Totals.AddDef("诉讼费金额")
        builder.Totals.AddDef("公告费")
        builder.Totals.AddDef("补交诉讼费")
        builder.Totals.AddDef("退诉讼费金额")
        builder.Totals.AddDef("退公告费金额")
        builder.Totals.AddDef("执行标的", "执行本金")
        builder.Totals.AddDef("执行利息")
        builder.Totals.AddDef("执行标的合计")
        builder.Totals.AddDef("收回公告费")
        builder.Totals.AddDef("收回诉讼费")
        builder.Totals.AddDef("收回案件款合计")
        builder.Totals.AddDef("剩余金额")
        builder.Totals.AddDef("利息", "剩余利息")
        builder.Totals.AddDef("其他费用")

        builder.Subtotal = True
        builder.Build()

        Tables("数据统计_Table2").DataSource = DataTables("统计表2")

    End Sub

    Sub AkUZPbZ9cMBht6mxf(e As Foxtable.FormEventArgs)
        ' Seeds 伤残指数 through the project function "sczs" only when the table is empty.
        If Tables("伤残指数").Rows.Count = 0 Then
            Functions.Execute("sczs")
        End If
    End Sub

    Sub AkQ1Txoq1m3CbCkqR(e As Foxtable.ControlEventArgs)
        Dim r As Row = Tables("案例法规库").Current
        r.Reject()
        e.Form.Close()
    End Sub

    Sub AQleGjWYprJ7pmFCr(e As Foxtable.ControlEventArgs)
        '删除案件跟进内容
        Dim table As Table = Tables("案件信息.案件进展")
        ' Deletes and saves the current progress row at once. Server copies uploaded by
        ' AS1yPvkM8V0QFlT7q are not touched.
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            DataTables("案件进展").Save()
            MessageBox.Show("案件进展已删除!")
        End If
        table = Nothing
    End Sub

    '注册功能
    Sub Au8oB4cjAR1MwKTGw(e As Foxtable.ControlEventArgs)
        ' Tries three kinds of code in order: the machine code in TextBox2, the user code in
        ' TextBox4 and the USB code in TextBox5. The first non-empty one decides, and the handler
        ' returns after it.
        Dim code As String = e.Form.Controls("TextBox2").text
        Dim ucode As String = e.Form.Controls("TextBox4").text
        Dim uid As String = e.Form.Controls("TextBox3").text
        Dim scode As String = e.Form.Controls("TextBox5").text
        Dim lscode As String
        Dim userrow As Row
        userrow = Tables("用户").Rows(0)
        Dim myname As String
        myname = userrow("用户名")
        If code <> "" Then
            ' A machine code is accepted when it decrypts to this computer's ComputerId. The code
            ' and type "1" are then stored in the 用户 row.
            If DecryptText(e.Form.Controls("TextBox2").text, "ENCRYPT_KEY", "ENCRYPT_KEY") = ComputerId Then
                userrow("cid") = ComputerId
                userrow("rcode") = code
                userrow("rtype") = "1"
                DataTables("用户").Save()
                MessageBox.Show("注册成功!")
                e.Form.Close()
            Else
                MessageBox.Show("注册码不正确,请重新输入!")
            End If
            Return
        End If

        If ucode <> "" Then
            ' A user code must decrypt to the typed uid followed by the local username; uid "abc"
            ' with username "xyz" must give "abcxyz". Type "2" is stored together with the uid.
            lscode = uid & myname
            If DecryptText(ucode, "ENCRYPT_KEY", "ENCRYPT_KEY") = lscode Then
                userrow("uid") = uid
                userrow("rcode") = ucode
                userrow("rtype") = "2"
                DataTables("用户").Save()
                MessageBox.Show("注册成功!")
                e.Form.Close()
            Else
                MessageBox.Show("注册码不正确,请重新输入!")
            End If
            Return
        End If

        If scode <> "" Then
            '检验U盘密码
            If DecryptText(e.Form.Controls("TextBox5").text, "USB_ENCRYPT_KEY", "USB_ENCRYPT_KEY") = ComputerId Then
                ' The USB code is checked with a separate key pair and must also decrypt to
                ' ComputerId. It is kept in the registry instead of the 用户 table.
                Registry.SetValue("HKEY_CURRENT_USER\Software\lawyer", "regcode", scode)
                MessageBox.Show("注册成功!")
                e.Form.Close()
            Else
                MessageBox.Show("注册码不正确,请重新输入!")
            End If
        End If

    End Sub

    Sub AmfrtjOr59192FlsR(e As Foxtable.FormEventArgs)
        Syscmd.Project.Exit()
    End Sub

    Sub A8wsKaHmdt9pM7Bw1(e As Foxtable.ControlEventArgs)
        Syscmd.Project.OpenWordTemplate()
    End Sub

    Sub AVfvtwT6qaxpQCO0f(e As Foxtable.FormEventArgs)
        Dim treeview As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' Builds the four-level 案由分类 tree for the dropdown that A6gOkpP9u5BTRO3LE handles.
        treeview.BuildTree("案由分类", "一级|二级|三级|四级")
    End Sub

    Sub ArazoCQH6A9lCCGDO(e As Foxtable.ControlEventArgs)
        ' Save handler for the top-level 案例法规库 entry, with the same checks as And7TFBnojOHJFYfA.
        ' It saves only the current row.
        Dim content As String = e.Form.Controls("TextBox1").text
        Dim keywords1 As String = e.Form.Controls("TextBox3").text
        Dim keywords2 As String = e.Form.Controls("TextBox4").text
        Dim keywords3 As String = e.Form.Controls("TextBox5").text
        Dim type As String = e.Form.Controls("DropBox1").text
        '检查数据
        If content = "" Then
            MessageBox.Show("请输入--主题内容")
            Return
        End If
        If keywords1 = "" And keywords2 = "" And keywords3 = "" Then
            MessageBox.Show("请至少输入一个关键词!")
            Return
        End If

        If type = "" Then
            MessageBox.Show("请选择一个分类!")
            Return
        End If
        Tables("案例法规库").Current.Save()
        MessageBox.Show("保存成功")
        e.Form.Close()
    End Sub

    Sub A8VF8J3jEmhjX99dr(e As Foxtable.ControlEventArgs)

        ' Groups all cases by the year of 受理日期, with no date filter, into 统计表3 for 数据统计_Table3.
        Dim builder As New Foxtable.GroupTableBuilder("统计表3", DataTables("案件信息"))

        builder.Groups.AddDef("受理日期", DateGroupEnum.Year, "年")
        builder.Totals.AddDef("标的额", "诉讼本金")
        builder.Totals.AddDef("诉讼利息")
        builder.Totals.AddDef("诉讼标的合计")
        builder.Totals.AddDef("诉讼费金额")
        builder.Totals.AddDef("公告费")
        builder.Totals.AddDef("补交诉讼费")
        builder.Totals.AddDef("退诉讼费金额")
        builder.Totals.AddDef("退公告费金额")
        builder.Totals.AddDef("执行标的", "执行本金")
        builder.Totals.AddDef("执行利息")
        builder.Totals.AddDef("执行标的合计")
        builder.Totals.AddDef("收回公告费")
        builder.Totals.AddDef("收回诉讼费")
        builder.Totals.AddDef("收回案件款合计")
        builder.Totals.AddDef("剩余金额")
        builder.Totals.AddDef("利息", "剩余利息")
        builder.Totals.AddDef("其他费用")

        builder.Subtotal = True
        builder.Build()

        Tables("数据统计_Table3").DataSource = DataTables("统计表3")

    End Sub

    Sub AwZOfGOzwDOnjzvK1(e As Foxtable.ControlEventArgs)
        Tables("受理机关").AddNew()
    End Sub

    Sub AJXUyJGnh5ed957WN(e As Foxtable.ControlEventArgs)
        Syscmd.Column.MoveRight()

    End Sub

    Sub As4ArFJnYUngZR3Nm(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("案件信息.对方当事人")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            Tables("案件信息.对方当事人").Save()
        End If
        table = Nothing
    End Sub

    '案件信息导出
    Sub AlybA4lIm91akjFio(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            ' Exports the 案件信息 grid as it is currently filtered. Each column named below must
            ' exist in the grid for its date style to apply.
            Dim tb As Table = Tables("案件信息")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next
            '设置工作表列的样式
            sheet.Cols(tb.Cols("受理日期").Index).Style = style1
            sheet.Cols(tb.Cols("立案时间").Index).Style = style1
            sheet.Cols(tb.Cols("开庭时间").Index).Style = style1
            sheet.Cols(tb.Cols("执行立案时间").Index).Style = style1
            sheet.Cols(tb.Cols("裁定送达时间").Index).Style = style1
            sheet.Cols(tb.Cols("管辖权截止日").Index).Style = style1
            sheet.Cols(tb.Cols("举证期限日").Index).Style = style1
            sheet.Cols(tb.Cols("查封截止日").Index).Style = style1
            sheet.Cols(tb.Cols("冻结截止日").Index).Style = style1
            sheet.Cols(tb.Cols("扣押截止日").Index).Style = style1
            sheet.Cols(tb.Cols("结案日期").Index).Style = style1

            book.Save(dialog.FileName)
        End If

    End Sub

    Sub AAufOWGzWlhzHpOKx(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub ApP0DoGBD1nG3k4DP(e As Foxtable.FormEventArgs)
        Dim row As Row = Tables("用户").Rows(0)
        Dim username As String = row("用户名")
        e.Form.Controls("TextBox1").text = username
        ' Shows the stored username and the date returned by PublishDate.
        e.Form.Controls("Label3").text = "版本日期:" & PublishDate()

    End Sub

    Sub A5zIv8soko3e9E9Ly(e As Foxtable.ControlEventArgs)
        Dim oldpwd As String = e.Form.Controls("TextBox1").text
        Dim newpwd As String = e.Form.Controls("TextBox2").text
        Dim confirmpwd As String = e.Form.Controls("TextBox3").text
        Dim row As Row = Tables("用户").Rows(0)

        ' Encrypts the typed old password with the registration key pair and compares it with the
        ' stored ciphertext. Under Option Compare Text this comparison ignores letter case.
        oldpwd = EncryptText(oldpwd, "ENCRYPT_KEY", "ENCRYPT_KEY")
        If oldpwd = row("密码") Then
            If newpwd <> confirmpwd Then
                MessageBox.Show("两次输入的密码不一样,请重新输入!")
            Else
                newpwd = EncryptText(newpwd, "ENCRYPT_KEY", "ENCRYPT_KEY")
                row("密码") = newpwd
                row.Save()
                MessageBox.Show("修改密码成功!")
                e.Form.Close()
            End If
        Else
            MessageBox.Show("原密码错误,请重新输入!")
        End If

    End Sub

    Sub AnOoj5KDOBZ70Uoru(e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub AHR4TOxSBNZgRztlQ(e As Foxtable.ControlEventArgs)
        ' Applies the same all-names-filled rule as A5EQuZpg42CMkU0HD, here for 受理机关.
        For Each row As DataRow In DataTables("受理机关").DataRows
            If row("名称") = "" Then
                MessageBox.Show("名称不允许为空!")
                Return
            End If
        Next
        DataTables("受理机关").Save()
        MessageBox.Show("保存成功!")
    End Sub

    Sub AK5mlfhJq3KxjysUO(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("案例法规库")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            DataTables("案例法规库").Save()
            MessageBox.Show("案例法规已删除!")
        End If
        table = Nothing
    End Sub

    Sub AOUT6l3ZwwTZlmGQZ(e As Foxtable.ControlEventArgs)
        Forms("流程模板").Open()
    End Sub

    '导出数据
    Sub AWTrWPJ2AIcw3Rgw7(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            ' Exports the cross table built by A39E1YebbBFyOO8i9. No column gets the date style.
            Dim tb As Table = Tables("顾问报表_Table1")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next

            book.Save(dialog.FileName)
        End If

    End Sub

    Sub A51ViZs0SqzwhW0Kz(e As Foxtable.FormEventArgs)
        Dim treeview As WinForm.TreeView = e.Form.Controls("TreeView1")
        treeview.BuildTree("案由分类", "一级|二级|三级|四级")
    End Sub

    Sub ACtJLApSWIEw46qZD(e As Foxtable.ControlEventArgs)
        Forms("计算基数").Open()
    End Sub

    Sub Ad8gWtgS2D2pLtvrh(e As Foxtable.TreeViewEventArgs)
        ' Only level-1 nodes of the 上级|名称 tree set 分类. Other clicks leave the dropdown open.
        If e.Node.Level = 1 Then
            Dim currentEntry As Row = Tables("案例法规库").Current
            Dim dr As DataRow = e.Node.DataRow
            currentEntry("分类") = dr("名称")
            e.Form.DropDownBox.Value = currentEntry("分类")
            e.Form.DropDownBox.CloseDropdown()

        End If
    End Sub

    Sub A1NOWCoQizvN0xskr(e As Foxtable.ControlEventArgs)
        Forms("律师助手").Open()
    End Sub

    Sub A5jSXr1bINHlN2azp(e As Foxtable.ControlEventArgs)
        ' Reads receipts between the two pickers straight from the database, with 收回本金 + 收回利息 as
        ' 回款合计, sorted by 执行收回人. The end picker is used as is, without the one-day shift used in
        ' A39E1YebbBFyOO8i9.
        Dim starttime As Date = e.Form.Controls("DateTimePicker1").value
        Dim endtime As Date = e.Form.Controls("DateTimePicker2").value
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "lawyer"
        sqlcmd.CommandText = "select 收回日期,执行收回人,收回本金,收回利息,(收回本金+收回利息) as 回款合计,备注 from 收回案件款 where 收回日期>=#" & starttime & "# and 收回日期<=#" & endtime & "# Order by 执行收回人"
        Dim resultdt As DataTable = sqlcmd.ExecuteReader()
        Tables("数据统计_Table4").DataSource = resultdt
    End Sub

    Sub AkRBDPTQw3mCOM42p(e As Foxtable.ControlEventArgs)
        ' Both 事务类型 and 工作内容 are required before the current work record is saved and the form
        ' closes.
        Dim sswlx As String = e.Form.Controls("ComboBox1").text
        Dim txtGZNR As String = e.Form.Controls("TextBox3").text
        If sswlx = "" Then
            MessageBox.Show("请选择【事务类型】!")
            Return
        End If
        If txtGZNR = "" Then
            MessageBox.Show("请输入【工作内容】!")
            Return
        End If
        Tables("顾问单位.工作记录").Current.Save()
        MessageBox.Show("保存成功!")
        e.Form.Close()
    End Sub

    Sub A5r5QrfcX1ag7fWRT(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("案件信息.案例法规库")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            DataTables("案例法规库").Save()
            MessageBox.Show("案例法规已删除!")
        End If
        table = Nothing
    End Sub

    Sub Az2S5pPy4htbMfh7G(e As Foxtable.ControlEventArgs)
        ' Commits the current template row and every pending 模板明细 change, including removals made
        ' by AwwBAentBuyHELKJp.
        Tables("工作流程模板").Current.Save()
        DataTables("模板明细").Save()
        e.Form.Close()
    End Sub

    Sub ADRLXUImEUg1E0GcQ(e As Foxtable.ControlEventArgs)
        '律之星服务器连接地址
        Dim resourcelink As String = ConfigurationManager.ConnectionStrings("law").ConnectionString

        ' Returns without a message when the server cannot be reached.
        If Not Connections.TryConnect(resourcelink) Then
            Return
        End If

        '设置注册表
        If Not Connections.Contains("sqldb") Then
            Connections.Add("sqldb", resourcelink)
        End If

        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "sqldb"
        ' Writes the text box content, with quotes doubled, into the info column of every row of
        ' the server's info table.
        sqlcmd.CommandText = "update info set info='" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "'"
        sqlcmd.ExecuteNonQuery()
        MessageBox.Show("保存成功!")
    End Sub

    Sub AYxgwoyLnDE1pvsZ8(e As Foxtable.ControlEventArgs)
        DataTables("利率表").Save()

        MessageBox.Show("保存成功!")
    End Sub

    '工作记录计算工作时间
    Sub AdegQmKWEsRiQICua(e As Foxtable.ControlEventArgs)
        ' Stores the length in minutes, including fractions, from start to end; 09:00 to 10:30
        ' gives 90. It is written only when 结束时间 is filled.
        Dim kssj As DateTime = Tables("顾问单位.工作记录").Current("开始时间")
        Dim jssj As DateTime = Tables("顾问单位.工作记录").Current("结束时间")
        If Not Tables("顾问单位.工作记录").Current.IsNull("结束时间") Then
            Dim t1 As TimeSpan = jssj - kssj
            Tables("顾问单位.工作记录").Current("工作时长") = t1.TotalMinutes
        End If

    End Sub

    Sub AjIKWyfhQKfF4uNlO(e As Foxtable.ControlEventArgs)
        Tables("人损赔偿.被抚养人").AddNew()

    End Sub

    '注册律之星软件
    Sub AadzZgaMADmWr2crZ(e As Foxtable.ControlEventArgs)
        Dim m As New Foxtable.Process
        m.File = "https://partner.fatianshi.cn?source=PARTNER_ID"
        m.Start()

    End Sub

    Sub A8i7SFmrdE5hCCM32(e As Foxtable.ControlEventArgs)
        ' Both 贷款方 and 案件名称 are required before the current loan case is saved.
        Dim dfr As String = Tables("顾问单位.贷款案件").Current("贷款方")
        Dim namecase As String = Tables("顾问单位.贷款案件").Current("案件名称")
        If dfr = "" Then
            MessageBox.Show("请输入【贷款方】")
            Return
        End If
        If namecase = "" Then
            MessageBox.Show("请输入【案件名称】")
            Return
        End If
        Tables("顾问单位.贷款案件").Current.Save()
        MessageBox.Show("保存成功!")
        e.Form.Close()

    End Sub

    '购买网站服务
    Sub AVzWkQtRoqvNHutca(e As Foxtable.ControlEventArgs)
        Dim m As New Foxtable.Process
        m.File = "https://partner.fatianshi.cn?source=PARTNER_ID"
        m.Start()
    End Sub

    '案件顾问报表
    Sub ADD9o9yb8nsNWu6H6(e As Foxtable.ControlEventArgs)
        Forms("顾问报表").Open()

    End Sub

    '导出数据
    Sub A8yraGUAhFXnqdEnA(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            Dim tb As Table = Tables("数据统计_Table1")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next
            book.Save(dialog.FileName)
        End If
    End Sub

    Sub A3Fuo99spEAuee1ss(e As Foxtable.ControlEventArgs)
        Tables("工作流程模板").AddNew()
        Forms("模板编辑").Open()
    End Sub

    '删除（利率表）
    Sub AN28sjqTcdgNRz0Pe(e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定要删除当前数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            ' Deletes and saves a rate row once confirmed. A20afziSg1AkgkNpB builds its periods
            ' from the rows that remain in this table.
            Dim table As Table = Tables("利率表")
            If Not table.Current Is Nothing Then
                table.Current.Delete()
                DataTables("利率表").Save()
            End If
            table = Nothing
        End If
    End Sub

    Sub AdY2tUbWK7cKyd6IV(e As Foxtable.ControlEventArgs)
        '律之星服务器连接地址
        Dim resourcelink As String = ConfigurationManager.ConnectionStrings("law").ConnectionString

        If Not Connections.TryConnect(resourcelink) Then
            MessageBox.Show("服务器无法连通!请检查网络,或稍后再试!")
            Return
        End If
        ' Uploads the current 计算参数 row as a new server base record, unless a matching one already
        ' exists.
        Dim currentrow As Row = Tables("计算参数").Current
        Dim province As String
        Dim city As String
        Dim year As String

        province = currentrow("省份")
        city = currentrow("城市")
        year = currentrow("年度")

        If province = "" Then
            MessageBox.Show("请输入【省份】")
            Return
        End If
        If city = "" Then
            MessageBox.Show("请输入【城市】")
            Return
        End If
        If year = "" Then
            MessageBox.Show("请输入【年度】")
            Return
        End If

        '设置软件服务器
        If Not Connections.Contains("sqldb") Then
            Connections.Add("sqldb", resourcelink)
        End If

        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "sqldb"
        ' The duplicate test uses LIKE with % on both sides, so an existing row whose province,
        ' city and year merely contain the typed values also blocks the upload.
        sqlcmd.CommandText = "select count(*) from jsjs where province like '%" & Replace(province, "'", "''") & "%' and city like '%" & Replace(city, "'", "''") & "%' and year like '%" & Replace(year, "'", "''") & "%'"
        If sqlcmd.ExecuteScalar > 0 Then
            MessageBox.Show("当前省份和城市已存在本年度基数,请查看服务器数据!")
            Return
        End If
        '上传数据
        sqlcmd.CommandText = "insert into jsjs values('" & Replace(province, "'", "''") & "','" & Replace(city, "'", "''") & "','" & Replace(year, "'", "''") & "'," & CStr(currentrow("全国城镇收入")) & "," & CStr(currentrow("全国农村收入")) & "," & CStr(currentrow("当地城镇收入")) & "," & CStr(currentrow("当地农村收入")) & "," & CStr(currentrow("当地平均工资")) & "," & CStr(currentrow("城镇消费支出")) & "," & CStr(currentrow("农村消费支出")) & ",getdate(),'" & Replace(Tables("用户").Rows(0)("用户名") & "", "'", "''") & "')"
        ' Values go in by position: province, city, year, seven amounts, server time, then the
        ' local username.
        sqlcmd.ExecuteNonQuery()
        MessageBox.Show("上传完成!")
    End Sub

    Sub AatM50EngJ80wKE7J(e As Foxtable.FormEventArgs)
        Forms("提醒").Open()
    End Sub

    Sub ApZTeryuwFqBRXLFp(e As Foxtable.ControlEventArgs)
        Dim dialog As New System.Windows.Forms.SaveFileDialog
        '设置文件类型
        dialog.Filter = "Excel文件|*.xls"
        '点了保存按钮进入
        If dialog.ShowDialog = DialogResult.OK Then
            Dim tb As Table = Tables("数据统计_Table3")
            ' 创建Book对象
            Dim book As New Foxtable.XLS.Book
            ' 获取第一个工作表的引用
            Dim sheet As Foxtable.XLS.Sheet = book.Sheets(0)
            ' 获取一个样式表
            Dim style1 As Foxtable.XLS.Style = book.NewStyle
            ' 设置样式表的格式为日期格式
            style1.Format = "yyyy-MM-dd"

            ' 导出列名
            Dim ColCount As Integer = tb.Cols.Count
            Dim RowCount As Integer = tb.Rows.Count

            For c As Integer = 0 To ColCount - 1
                '导出列名
                sheet(0, c).Value = tb.Cols(c).Caption
            Next
            '导出数据
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To ColCount - 1
                    ' 设置单元格的值
                    sheet(r + 1, c).Value = tb.Rows(r)(c)
                Next
            Next

            book.Save(dialog.FileName)
        End If
    End Sub

    '利息计算
    Sub A20afziSg1AkgkNpB(e As Foxtable.ControlEventArgs)

        ' Splits the span from DateTimePicker1 to DateTimePicker2 into periods of constant rate
        ' taken from 利率表. It computes each period's interest into the scratch table 利息表 and shows
        ' it in 欠款利息计算_Table1 with a 总计 row.
        Dim hkje As Double
        Dim multiple As Double
        Dim jssj As Date
        Dim ksrq As Date
        Dim lxb As Table

        ' The result is scaled by multiple from NumericComboBox2; the principal hkje comes from
        ' NumericComboBox1.
        multiple = e.Form.Controls("NumericComboBox2").value
        hkje = e.Form.Controls("NumericComboBox1").value

        ksrq = e.Form.Controls("DateTimePicker1").value
        jssj = e.Form.Controls("DateTimePicker2").value

        Dim lxbbuilder As New Foxtable.DataTableBuilder("利息表")
        lxbbuilder.AddDef("期间起始日", GetType(Date))
        lxbbuilder.AddDef("期间终止日", GetType(Date))
        lxbbuilder.AddDef("期间利率", GetType(Double))
        lxbbuilder.AddDef("期间天数", GetType(Integer))
        lxbbuilder.AddDef("期间利息", GetType(Double))

        lxbbuilder.Build()

        Dim sc As Integer
        Dim jg As TimeSpan

        ' Tier boundaries, counted in days after the start, are 180, 360, 1080 and 1800.
        Dim sixmonth As Date = ksrq.AddDays(180)
        Dim oneyear As Date = ksrq.AddDays(360)
        Dim threeyear As Date = ksrq.AddDays(1080)
        Dim fiveyear As Date = ksrq.AddDays(1800)
        Dim whichstep As String

        ' The tier is chosen once from the whole span and used for every period. For example, an
        ' end 400 days after the start is past 360 but within 1080, giving "3" and the 一年至三年 rate
        ' for all rows.
        If jssj <= sixmonth Then
            whichstep = "1"
        ElseIf jssj > sixmonth And jssj <= oneyear Then
            whichstep = "2"
        ElseIf jssj > oneyear And jssj <= threeyear Then
            whichstep = "3"
        ElseIf jssj > threeyear And jssj <= fiveyear Then
            whichstep = "4"
        ElseIf jssj > fiveyear Then
            whichstep = "5"
        End If

        Dim r As DataRow
        Dim r1 As DataRow
        ' The first period uses the rate row in force on the start day: one adjusted on or before
        ' it that is either open-ended or ends on or after it.
        r = Datatables("利率表").Find("[调整日期]<='" & ksrq & "' and ([截止日期]>='" & ksrq & "' or [截止日期] is null)")
        If Not r Is Nothing Then
            r1 = Datatables("利息表").AddNew()
            r1("期间起始日") = ksrq
            ' A period ends at the rate row's end date or the overall end, whichever is earlier.
            ' An open-ended row runs to the overall end.
            If r.IsNull("截止日期") Then
                r1("期间终止日") = jssj
            Else
                If r("截止日期") <= jssj Then
                    r1("期间终止日") = r("截止日期")
                Else
                    r1("期间终止日") = jssj
                End If

            End If
            If whichstep = "1" Then
                r1("期间利率") = r("六月内")
            ElseIf whichstep = "2" Then
                r1("期间利率") = r("六月至一年")
            ElseIf whichstep = "3" Then
                r1("期间利率") = r("一年至三年")
            ElseIf whichstep = "4" Then
                r1("期间利率") = r("三年至五年")
            ElseIf whichstep = "5" Then
                r1("期间利率") = r("五年以上")
            End If
            ' Counts both ends of the period, so a period whose end lies 30 days after its start
            ' counts 31 days.
            jg = r1("期间终止日") - r1("期间起始日")
            sc = jg.TotalDays + 1
            r1("期间天数") = sc
            ' Interest is principal × days × rate ÷ 36000 × multiple, rounded to two places. For
            ' example, 100000 × 31 × 4.35 ÷ 36000 × 1 = 374.58.
            r1("期间利息") = Round2(hkje * sc * r1("期间利率") / 36000 * multiple, 2)

        End If

        ' Later periods come from rate rows adjusted between the first period's end and the
        ' overall end. When no row covered the start, the start date is used as the lower bound
        ' instead.
        Dim list As List(Of DataRow) = DataTables("利率表").Select("[调整日期] >='" & If(r1 Is Nothing, ksrq, r1("期间终止日")) & "' and [调整日期] <='" & jssj & "'")
        ' Each such row gives one period starting on its 调整日期, computed with the same tier and
        ' formula as the first period.
        For Each r In list
            If Not r Is Nothing Then
                r1 = DataTables("利息表").AddNew()
                r1("期间起始日") = r("调整日期")
                If r.IsNull("截止日期") Then
                    r1("期间终止日") = jssj
                Else
                    If r("截止日期") <= jssj Then
                        r1("期间终止日") = r("截止日期")
                    Else
                        r1("期间终止日") = jssj
                    End If

                End If
                If whichstep = "1" Then
                    r1("期间利率") = r("六月内")
                ElseIf whichstep = "2" Then
                    r1("期间利率") = r("六月至一年")
                ElseIf whichstep = "3" Then
                    r1("期间利率") = r("一年至三年")
                ElseIf whichstep = "4" Then
                    r1("期间利率") = r("三年至五年")
                ElseIf whichstep = "5" Then
                    r1("期间利率") = r("五年以上")
                End If
                jg = r1("期间终止日") - r1("期间起始日")
                sc = jg.TotalDays + 1
                r1("期间天数") = sc
                r1("期间利息") = Round2(hkje * sc * r1("期间利率") / 36000 * multiple, 2)
            End If
        Next

        Tables("欠款利息计算_Table1").DataSource = DataTables("利息表")
        lxb = Tables("欠款利息计算_Table1")
        Dim lxbgroup As New Foxtable.SubtotalGroup
        ' Removes old subtotal definitions first, so recalculating does not stack total rows.
        lxb.SubtotalGroups.Clear()
        lxbgroup.Aggregate = Foxtable.AggregateEnum.Sum
        ' "*" groups over the whole table, giving one 总计 row with the summed days and interest.
        lxbgroup.GroupOn = "*"
        lxbgroup.TotalOn = "期间天数,期间利息"
        '设表尾名称
        lxbgroup.Caption = "总计"
        lxb.SubtotalGroups.Add(lxbgroup)
        lxb.Subtotal()
    End Sub

    Sub AyqSnxkICS7BMriou(e As Foxtable.ControlEventArgs)
        ' Both 单位名称 and the contact phone are required before the current unit is saved.
        Dim dwmc_t As String = e.Form.Controls("TextBox1").text
        Dim lxfs As String = e.Form.Controls("TextBox8").text
        If dwmc_t = "" Then
            MessageBox.Show("请输入单位名称!")
            Return
        End If
        If lxfs = "" Then
            MessageBox.Show("请输入联系电话!")
            Return
        End If
        Tables("顾问单位").Current.Save()
        MessageBox.Show("保存成功!")
        e.Form.Close()
    End Sub

    Sub AufrDw9EIBoeCUnvj(e As Foxtable.FormEventArgs)
        '律之星服务器连接地址
        Dim resourcelink As String = ConfigurationManager.ConnectionStrings("law").ConnectionString

        If Not Connections.TryConnect(resourcelink) Then
            MessageBox.Show("服务器无法连通!请检查网络,或稍后再试!")
            Return
        End If

        '设置注册表
        If Not Connections.Contains("sqldb") Then
            Connections.Add("sqldb", resourcelink)
        End If

        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = "sqldb"
        ' Renames the server columns to the names AB7OzHEdRQz1o7BcJ copies into 计算参数; 年份 here maps
        ' to 年度 there.
        sqlcmd.CommandText = "select province as 省份,city as 城市,year as 年份,qgczsr as 全国城镇收入,qgncsr as 全国农村收入,ddczsr as 当地城镇收入,ddncsr as 当地农村收入,ddpjgz as 当地平均工资,czxfzc as 城镇消费支出, ncxfzc as 农村消费支出,_Identify from jsjs"
        Dim resultdt As DataTable = sqlcmd.ExecuteReader()
        Tables("服务器基数_Table1").DataSource = resultdt
        Tables("服务器基数_Table1").AutoSizeCols(2)
    End Sub

    Sub ABqryqWnZyqw8mrgy(e As Foxtable.FormEventArgs)
        ' Shows the current unit and sets the default range from January 1 of this year to today,
        ' which A39E1YebbBFyOO8i9 reads.
        e.Form.Controls("Label1").text = "顾问单位:  " & Tables("顾问单位").Current("单位名称")
        e.Form.Controls("DateTimePicker1").value = New Date(Date.Today.Year, 1, 1)
        e.Form.Controls("DateTimePicker2").value = Date.Today
    End Sub

    Sub AhGCLM6KAeFlYTaME(e As Foxtable.FormEventArgs)
        If Functions.Execute("checkreg") = "0" Then
            MessageBox.Show("此功能注册后才可使用!")
            e.Form.Controls("Button3").Enabled = False
        End If

    End Sub

    Sub AIAghwIKCTxyvAsLM(e As Foxtable.FormEventArgs)
        Dim treeview As WinForm.TreeView = e.Form.Controls("TreeView1")
        treeview.BuildTree("法规库分类", "上级|名称")
    End Sub

    Sub ASlWXmb5KqYqbpn1n(e As Foxtable.ControlEventArgs)
        Forms("利率表").Open()
    End Sub

    '案件进展提醒
    Sub AS1yPvkM8V0QFlT7q(e As Foxtable.ControlEventArgs)
        ' Every progress row needs text in 案件进展 before anything is saved.
        For Each r As Row In Tables("案件信息.案件进展").Rows
            If r("案件进展") = "" Then
                MessageBox.Show("案件进展不允许为空!")
                Return
            End If
        Next
        Tables("案件信息.案件进展").Save()

        '案件进展提醒上传服务器
        If Tables("手机提醒").Rows(0)("开启") = True Then
            Dim reg As String = Tables("手机提醒").Rows(0)("邮箱")

            Dim server As String = ConfigurationManager.ConnectionStrings("sa").ConnectionString

            '设置softwebapi
            If Not Connections.TryConnect(server) Then
                MessageBox.Show("数据已保存!但服务器无法连通!提醒数据无法上传!")
                Return
            End If

            '设置注册表
            If Not Connections.Contains("sqldb") Then
                Connections.Add("sqldb", server)
            End If
            Dim count As Integer = 0
            Dim sqlcmd As New SQLCommand
            sqlcmd.ConnectionName = "sqldb"
            Dim cdtext As String

            ' Uploads every progress row of the current case. It inserts when the email, case id
            ' and work id have no record yet, and otherwise updates the planned start time.
            For Each r As Row In Tables("案件信息.案件进展").Rows
                cdtext = "select count(_Identify) from [casework] where email='" & Replace(reg, "'", "''") & "' and caseid =" & CStr(Tables("案件信息").Current("_Identify")) & " and workid=" & CStr(r("_Identify"))

                sqlcmd.CommandText = cdtext
                count = sqlcmd.ExecuteScalar
                If count = 0 Then
                    ' The case name and progress text have their quotes doubled. The planned start
                    ' time is written as its text form.
                    cdtext = "insert into [casework](email,caseid,casename,workid,workname,jhsj) values('" & Replace(reg, "'", "''") & "'," & CStr(Tables("案件信息").Current("_Identify")) & ",'" & Replace(Tables("案件信息").Current("案件名称") & "", "'", "''") & "'," & CStr(r("_Identify")) & ",'" & Replace(r("案件进展") & "", "'", "''") & "','" & r("计划开始时间") & "')"
                    sqlcmd.CommandText = cdtext

                    If sqlcmd.ExecuteNonQuery <> 1 Then
                        MessageBox.Show("数据保存成功!但上传提醒数据失败!")
                    End If
                Else
                    ' The update touches only jhsj, so a renamed case or edited progress text
                    ' keeps its first uploaded values.
                    cdtext = "UPDATE casework set jhsj='" & r("计划开始时间") & "' where email ='" & Replace(reg, "'", "''") & "' and caseid=" & CStr(Tables("案件信息").Current("_Identify")) & " and workid=" & CStr(r("_Identify"))
                    sqlcmd.CommandText = cdtext
                    If sqlcmd.ExecuteNonQuery <> 1 Then
                        MessageBox.Show("数据保存成功!但上传提醒数据失败!")
                    End If
                End If

            Next
        End If
        ' Shown after the loop, even when single uploads reported a failure.
        MessageBox.Show("保存成功!")
    End Sub

    Sub A4ABHAsuJNE8bsHfS(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("案件信息.收回案件款")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            Tables("案件信息.收回案件款").Save()
            MessageBox.Show("已删除!")
        End If
        table = Nothing
    End Sub

    Sub AuR6zoArVzG0xYUMp(e As Foxtable.FormEventArgs)
        ' Loads the settings saved by APTAP6UIGA1YVX8j9. Unregistered installs get Button1
        ' disabled.
        e.Form.Controls("TextBox2").value = Tables("手机提醒").Rows(0)("邮箱")
        e.Form.Controls("CheckBox1").checked = Tables("手机提醒").Rows(0)("开启")

        If Functions.Execute("checkreg") = "0" Then
            e.Form.Controls("Button1").Enabled = False
        End If

    End Sub

    Sub Ajna4NphI2HWGKydK(e As Foxtable.ControlEventArgs)

        Dim table As Table = Tables("受理机关")
        If Not table.Current Is Nothing Then
            table.Current.Delete()
            DataTables("受理机关").Save()
        End If
        table = Nothing

    End Sub

    Sub AyBXLWOzbpPzOFVSO(e As Foxtable.FormEventArgs)
        Dim flagreg As String
        flagreg = Functions.Execute("checkreg")
        ' Only a "1" from checkreg changes the 关于 caption.
        If flagreg = "1" Then
            Forms("关于").Text = "关于(软件已注册)"
        End If
    End Sub

    Sub A4znr90720H5Hu2Jp(e As Foxtable.TreeViewEventArgs)
        Dim dr As DataRow = e.Node.DataRow
        Dim sqlstr As String
        ' The "显示所有行" node, and any node at a level other than 1, leave sqlstr unassigned, and
        ' that value is what the table filter receives.
        If e.Node.Text <> "显示所有行" Then
            Select Case e.Node.Level

                Case 1
                    sqlstr = "[分类] = '" & dr("名称") & "'"


            End Select
        End If
        Tables("案例法规库").Filter = sqlstr
    End Sub

    Sub A1HWTZ2PmuKIMO9Kx(e As Foxtable.ControlEventArgs)
        Dim table As Table = Tables("案件信息")
        If Not table.Current Is Nothing Then
            ' Deletes the current case and saves at once, without asking for confirmation.
            table.Current.Delete()
            DataTables("案件信息").Save()
            MessageBox.Show("案件已删除!")
        End If
        table = Nothing
    End Sub

    Sub ABQzKhDm0CAsJ2XD9(e As Foxtable.ControlEventArgs)
        Syscmd.Column.MoveLeft()
    End Sub

    '删除'顾问单位.工作记录'
    Sub A2VYfL7y7Gn37QURA(e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定要删除当前数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim table As Table = Tables("顾问单位.工作记录")
            If Not table.Current Is Nothing Then
                table.Current.Delete()
                DataTables("工作记录").Save()
            End If
            table = Nothing
        End If
    End Sub

    Sub ArCdR2NNIXkPYrd2F(e As Foxtable.ControlEventArgs)
        Tables("计算参数").AddNew()

    End Sub

    '发送案件信息到邮箱
    Sub AXC6N7esN8P0AL21E(e As Foxtable.ControlEventArgs)
        Dim mbox As String
        Dim content As String

        ' A False result from InputValue ends the handler before the mail is built.
        If Not InputValue(mbox, "邮件地址", "请输入要发送的邮箱:") Then Return
        Dim currentcase As Row
        currentcase = Tables("案件信息").Current
        content = "此邮件为律之星软件发送,请勿回复!" & vbLf
        content = content & "【案件名称】:" & currentcase("案件名称") & vbLf
        content = content & "【案号】:" & currentcase("案号") & vbLf
        content = content & "【当事人】:" & currentcase("当事人") & vbLf
        content = content & "【受理机关】:" & currentcase("受理机关") & vbLf
        content = content & "【法官】:" & currentcase("法官") & vbLf
        content = content & "【立案时间】:" & currentcase("立案时间") & vbLf
        content = content & "【开庭时间】:" & currentcase("开庭时间") & vbLf
        content = content & "【开庭地点】:" & currentcase("扩展3") & vbLf
        content = content & "以下是案件进展情况:" & vbLf
        Dim progress As List(Of DataRow)
        ' Picks progress rows from the full 案件进展 table by 案件ID, so rows hidden by grid filters are
        ' still listed, one line each.
        progress = DataTables("案件进展").Select("案件ID=" & CStr(currentcase("_Identify")))
        For Each r As DataRow In progress
            content = content & "【" & r("案件进展") & "】,完成时间:" & r("完成时间") & " 备注:" & r("备注") & vbLf
        Next
        Dim mail As New MailSender
        mail.Host = "smtp.163.com"
        mail.Account = "mailuser"
        mail.Password = ConfigurationManager.AppSettings("MailPassword")
        mail.From = "mailuser@mail.example"
        mail.To = mbox
        mail.Title = "【" & currentcase("案件名称") & "】案件相关信息"
        mail.Content = content
        ' Sends in the background with no result check, so no message follows.
        mail.SendAsync()
    End Sub

    Sub AEvuitJV7ScxfFAP1(e As Foxtable.ControlEventArgs)
        ' Doubles the quotes in the name and number. The year and status are used as selected.
        Dim casename As String = Replace(e.Form.Controls("TextBox11").text, "'", "''")
        Dim caseno As String = Replace(e.Form.Controls("TextBox14").text, "'", "''")
        Dim nd As String = e.Form.Controls("ComboBox1").text
        Dim status As String = e.Form.Controls("ComboBox2").text
        Dim filter As String = ""
        If casename <> "" Then
            ' Each active condition is prefixed with "and ". For example, choosing only the status
            ' 进行中 gives "and [扩展1] Like '%进行中%' ".
            filter = filter & "and [案件名称] Like '%" & casename & "%' "

        End If
        If caseno <> "" Then
            filter = filter & "and ([案号] Like '%" & caseno & "%' or [备注] like '%" & caseno & "%')"

        End If
        If nd <> "" Then
            Dim s1 As DateTime
            Dim e1 As DateTime
            s1 = New Date(nd, 1, 1)
            e1 = New Date(nd, 12, 31)
            filter = filter & "and 受理日期 >= #" & s1 & "# And 受理日期 <= #" & e1 & "# "

        End If
        If status <> "" Then
            filter = filter & "and [扩展1] Like '%" & status & "%' "

        End If
        If filter <> "" Then
            ' Substring(3) cuts the leading "and", so that example becomes " [扩展1] Like '%进行中%' ".
            Tables("案件信息").Filter = filter.Substring(3, filter.Length - 3)
        Else
            Tables("案件信息").Filter = ""
        End If

    End Sub

    '生成律师委托函
    Sub Ay3zwDp1O2tHYlOxM(e As Foxtable.ControlEventArgs)
        Dim dfdw As String = Tables("案件信息").Current.Item("当事人") & "授权委托书"
        Dim _template As String

        Dim currentcase As Row = Tables("案件信息").Current
        ' Uses the company template. AH6b4FgHAiIUy6Mva uses the personal one with the same output
        ' name, so both kinds for one client share a path.
        _template = ProjectPath & "Attachments\授权委托书单位.doc"
        Dim _path As String = Foxtable.ProjectPath & "Reports\" & dfdw & ".doc"
        Dim w As Foxtable.WordReport
        w = New Foxtable.WordReport(Foxtable.Tables("案件信息"), _template, _path)
        w.BuildOne(currentcase)
        w.Show()


    End Sub

    Sub AgeYBjfFzSNU1PaM6(e As Foxtable.ControlEventArgs)
        Forms("模板编辑").Open()

    End Sub

    Sub AXNT3grEwnbS10NAF(e As Foxtable.ControlEventArgs)

        Tables("案件信息.案例法规库").AddNew()
        Forms("案件法规").Open()
    End Sub

    Sub AB7OzHEdRQz1o7BcJ(e As Foxtable.ControlEventArgs)
        ' Copies the selected server base row into a new 计算参数 row. That row is saved only when a
        ' server row is selected.
        Dim srcrow As Row = Tables("服务器基数_Table1").Current
        Dim newrow As Row = Tables("计算参数").AddNew()
        If Not srcrow Is Nothing Then
            newrow("省份") = srcrow("省份")
            newrow("城市") = srcrow("城市")
            newrow("年度") = srcrow("年份")
            newrow("全国城镇收入") = srcrow("全国城镇收入")
            newrow("全国农村收入") = srcrow("全国农村收入")
            newrow("当地城镇收入") = srcrow("当地城镇收入")
            newrow("当地农村收入") = srcrow("当地农村收入")
            newrow("当地平均工资") = srcrow("当地平均工资")
            newrow("城镇消费支出") = srcrow("城镇消费支出")
            newrow("农村消费支出") = srcrow("农村消费支出")
            newrow.Save()
            MessageBox.Show("地区基数下载完成!")
        End If

    End Sub

    '删除顾问单位
    Sub A9gJG6sX1R0QvY2t8(e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定要删除当前数据?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Deletes and saves the current 顾问单位 once confirmed.
        If result = DialogResult.Yes Then
            Dim table As Table = Tables("顾问单位")
            If Not table.Current Is Nothing Then
                table.Current.Delete()
                DataTables("顾问单位").Save()
            End If
            table = Nothing
        End If
    End Sub

    Sub AH6b4FgHAiIUy6Mva(e As Foxtable.ControlEventArgs)
        Dim dfdw As String = Tables("案件信息").Current.Item("当事人") & "授权委托书"
        Dim _template As String
        Dim currentcase As Row = Tables("案件信息").Current
        ' Uses the personal power-of-attorney template and writes to the same output path as
        ' Ay3zwDp1O2tHYlOxM for that client.
        _template = ProjectPath & "Attachments\授权委托书个人.doc"
        Dim _path As String = Foxtable.ProjectPath & "Reports\" & dfdw & ".doc"
        Dim w As Foxtable.WordReport
        w = New Foxtable.WordReport(Foxtable.Tables("案件信息"), _template, _path)
        w.BuildOne(currentcase)
        w.Show()
    End Sub

End Module
