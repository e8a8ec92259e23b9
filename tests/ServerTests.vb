' The server's replacement: articles, base figures, reminder upload, accounts, notice and the licence form.
Public Class ServerTests

    ''' <summary>
    ''' Each test starts from the state that Fresh sets up, so no test depends on the order the
    ''' tests run in.
    ''' </summary>
    Public Sub New()
        Fresh()
    End Sub

    <Fact>
    Public Sub ArticlesAndTheirPage()
        Server("delete from lszl")
        Server("insert into lszl(titile,content,hlink) values('新法解读','摘要','http://a.example/1')")
        ' When the server cannot be reached, opening the article form should show only the
        ' connection message and leave the article grid without a data source; the form is then
        ' closed and opened again normally.
        Assert.Equal({"服务器无法连通!请检查网络,或稍后再试!"}, Down(Sub() Forms("律师资料").Open()))
        Assert.Null(Tables("律师资料_Table1").DataSource)
        Forms("律师资料").Close()
        Open("律师资料")
        ' Only the title and summary columns are visible, at widths 300 and 500; the link column
        ' stays hidden but still drives the browse button.
        Assert.Equal("文章标题|300|简介|500", Tables("律师资料_Table1").GetColVisibleWidth())
        Click("律师资料", "浏览")
        Assert.Equal("http://a.example/1", Ctl("资料浏览", "WebBrowser1").Address)
    End Sub

    <Fact>
    Public Sub ServerBaseFiguresDownload()
        Server("delete from jsjs")
        Server("insert into jsjs values('江苏','南京','2025',1,2,3,4,5,6,7,getdate(),'律师')")
        Open("计算基数")
        Click("计算基数", "服务器基数")
        Click("服务器基数", "下载")
        Assert.Equal("江苏|南京|2025|7", String.Join("|", {"省份", "城市", "年度", "农村消费支出"}.Select(Function(c) CStr(Tables("计算参数").Current(c)))))
    End Sub

    <Fact>
    Public Sub ReminderUploadOfCasesAndProgress()
        Dim m = Tables("手机提醒").Rows(0)
        m("开启") = True : m("邮箱") = "me@example.com"
        Server("delete from cases") : Server("delete from casework")
        Open("案件信息")
        Click("案件信息", "新增")
        Ctl("案件编辑", "案件名称").Text = "甲案"
        Ctl("案件编辑", "当事人").Text = "张三"
        Ctl("案件编辑", "开庭时间").Value = New Date(2026, 5, 1, 9, 0, 0)
        ' The case is saved twice with different hearing times, yet the server should hold a
        ' single row for this email that carries the later time (June 1). A second save must
        ' replace the uploaded reminder, not add one.
        Assert.Equal({"保存成功!"}, Click("案件编辑", "保存"))
        Ctl("案件编辑", "开庭时间").Value = New Date(2026, 6, 1, 9, 0, 0)
        Click("案件编辑", "保存")
        Assert.Equal("1|2026-06-01 09:00:00", Server("select concat(count(*),'|',max(ktsj)) from cases where email='me@example.com'"))
        Click("案件编辑", "增加1")
        Tables("案件信息.案件进展").Current("案件进展") = "开庭"
        ' Saving the same progress entry twice must still leave exactly one "开庭" work row on the
        ' server.
        Click("案件编辑", "保存1")
        Click("案件编辑", "保存1")
        Assert.Equal("开庭", Server("select group_concat(workname) from casework"))
        ' The local save still succeeds under Down, but the message must say the reminder upload
        ' failed.
        Assert.Equal({"数据已保存!但服务器无法连通!提醒数据无法上传!"}, Down(Sub() CType(Ctl("案件编辑", "保存"), SWF.Button).PerformClick()))
    End Sub

    <Fact>
    Public Sub RegisterUser()
        Server("delete from reguser")
        Open("用户注册")
        Assert.Equal("律师", Ctl("用户注册", "TextBox1").Text)
        Assert.StartsWith("版本日期:", CStr(Ctl("用户注册", "Label3").Text))
        ' Each entry is control|value|expected refusal. The loop clicks register, expects that
        ' refusal, then fills the control so the next check is reached. Blank fields are refused
        ' first, then the "pw" against "pw2" mismatch, then the bad email "me".
        Dim refusals = {"TextBox1|律师|请填写律师姓名!", "TextBox4|pw|密码不允许为空!", "TextBox5|pw2|请填写确认密码!", "TextBox2|me|请填写邮箱!", "TextBox3|甲律所|请填写律所!", "TextBox5|pw|两次输入的密码不一样,请修改!", "TextBox2|me@example.com|邮箱地址格式不正确!"}
        Ctl("用户注册", "TextBox1").Text = ""
        For Each r In refusals.Select(Function(x) x.Split("|"c))
            Assert.Equal({r(2)}, Click("用户注册", "注册"))
            Ctl("用户注册", r(0)).Text = r(1)
        Next
        Assert.Equal({"用户注册成功!请重新运行程序!"}, Click("用户注册", "注册"))
        Assert.False(Forms("用户注册").Opened)
        Assert.Equal(1L, Server("select count(*) from reguser where username='律师' and email='me@example.com' and lvsuo='甲律所' and cid='" & ComputerId & "'"))
        ' After Reload the user row should hold the password encrypted, the computer id and the
        ' reg flag. The registry should hold an encrypted registration date equal to today.
        Reload()
        Dim user = Tables("用户").Rows(0)
        Assert.Equal({"pw", "me@example.com", ComputerId, "True"}, {DecryptText(user("密码"), "ENCRYPT_KEY", "ENCRYPT_KEY"), user("email"), user("cid"), CStr(user("reg"))})
        Assert.Equal(Date.Today, CDate(DecryptText(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\lawyer", "regdate", ""), "ENCRYPT_KEY", "ENCRYPT_KEY")))
    End Sub

    <Fact>
    Public Sub ChangeAndRecoverPassword()
        Server("delete from reguser")
        Server("insert into reguser(username,email,lvsuo) values('律师','me@example.com','甲律所')")
        Tables("用户").Rows(0)("密码") = EncryptText("old", "ENCRYPT_KEY", "ENCRYPT_KEY")
        Open("修改密码")
        Ctl("修改密码", "TextBox1").Text = "wrong"
        Assert.Equal({"原密码错误,请重新输入!"}, Click("修改密码", "确定"))
        Ctl("修改密码", "TextBox1").Text = "old"
        Ctl("修改密码", "TextBox2").Text = "new"
        Assert.Equal({"两次输入的密码不一样,请重新输入!"}, Click("修改密码", "确定"))
        Ctl("修改密码", "TextBox3").Text = "new"
        ' The recovery form is opened here, while the change form still holds matching new
        ' passwords, so both forms are driven in turn below.
        Click("修改密码", "找回密码")
        Assert.Equal({"修改密码成功!"}, Click("修改密码", "确定"))
        Assert.Equal({"请输入注册邮箱!"}, Click("找回密码", "确定"))
        Ctl("找回密码", "TextBox1").Text = "me@example.com"
        Assert.Equal({"请输入注册律所!"}, Click("找回密码", "确定"))
        Ctl("找回密码", "TextBox2").Text = "乙律所"
        Assert.Equal({"验证信息不正确,请重新输入!"}, Click("找回密码", "确定"))
        Ctl("找回密码", "TextBox2").Text = "甲律所"
        Assert.Equal({"验证成功,找回密码邮件已经发送,请注意查收!"}, Click("找回密码", "确定"))
        ' The lookahead rejects a mail that reads "是new,". The mail must carry, after "是", the
        ' password now stored for the user. So recovery must replace the password just set rather
        ' than mail it back.
        Assert.Matches("是(?!new,)" & DecryptText(Tables("用户").Rows(0)("密码"), "ENCRYPT_KEY", "ENCRYPT_KEY") & ",", Mail())
    End Sub

    <Fact>
    Public Sub PublishNotice()
        Open("信息发布")
        Ctl("信息发布", "TextBox1").Text = "系统维护通知"
        Assert.Equal({"保存成功!"}, Click("信息发布", "保存"))
        Assert.Equal("系统维护通知", Server("select info from info"))
    End Sub

    <Fact>
    Public Sub LicenceFormRefusesWrongCodes()
        Open("关于")
        Assert.Equal("关于", Forms("关于").Text)
        Click("关于", "软件注册")
        Assert.Equal(ComputerId, Ctl("软件注册", "TextBox1").Text)
        ' Pumps the message loop for two seconds so that queued work on the licence form can fill
        ' TextBox3 before it is read.
        Dim until = Date.Now.AddSeconds(2)
        While Date.Now < until
            SWF.Application.DoEvents()
        End While
        Assert.Equal("未检测到U盘!", Ctl("软件注册", "TextBox3").Text)
        ' A code made from the computer id under a different key is tried in each code box alone.
        ' The box is cleared afterwards so every attempt tests one box.
        For Each box In {"TextBox2", "TextBox4", "TextBox5"}
            Ctl("软件注册", box).Text = EncryptText(ComputerId, "another key", "another key")
            Assert.Equal({"注册码不正确,请重新输入!"}, Click("软件注册", "注册"))
            Ctl("软件注册", box).Text = ""
        Next
        ' checkreg still reports "0" after the refusals, and the reminder form keeps its button
        ' disabled and its box unchecked.
        Assert.Equal("0", Functions.Execute("checkreg"))
        Open("手机提醒")
        Assert.False(Ctl("手机提醒", "Button1").Enabled)
        Assert.False(Ctl("手机提醒", "CheckBox1").Checked)
    End Sub
End Class
