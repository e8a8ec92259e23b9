' Drives the program as a user does: opens its forms, fills controls, clicks buttons,
' and answers each modal box (message, file, folder or input) from a timer.
Public Module Harness
    Private ReadOnly Hidden As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    ' What the program starts (files, pages) goes to this log through a stand-in opener first on PATH.
    Public ReadOnly Opened As String = IO.Path.Combine(IO.Path.GetTempPath(), "lawyer-opened.log")

    Sub New()
        Dim bin = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "lawyer-bin")).FullName
        IO.File.WriteAllText(bin & "/xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" >> " & Opened & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & bin & "/xdg-open").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    Public Function Temp(name As String) As String
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), name)
        IO.File.Delete(file)
        Return file
    End Function

    Public ReadOnly MailFolder As String = IO.Directory.CreateDirectory("/tmp/lawyer-mail").FullName

    ' The one message in the pickup folder, its body decoded.
    Public Function Mail() As String
        Dim text = IO.File.ReadAllText(IO.Directory.GetFiles(MailFolder).Single())
        Return text & System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(text.Substring(text.IndexOf(vbCrLf & vbCrLf) + 4)))
    End Function

    ' A new database, loaded as the program loads it.
    Public Sub Fresh()
        Array.ForEach(IO.Directory.GetFiles(MailFolder), AddressOf IO.File.Delete)
        IO.File.Delete(Opened)
        IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lawyer.mdb"))
        Reload()
    End Sub

    Public Sub Reload()
        Host.Load(GetType(ProjectFunctions).Assembly)
    End Sub

    Public Function Ctl(form As String, name As String) As Object
        Return Forms(form).Controls(name)
    End Function

    Private ReadOnly Said As New List(Of String)
    Private ReadOnly Answers As New Queue(Of Object)

    ' Runs the action; each modal box gets the next answer (a DialogResult, or a path or text to enter), then OK.
    ' Returns the texts of the message boxes shown.
    Public Function Answer(action As Action, ParamArray answers() As Object) As List(Of String)
        Said.Clear()
        Array.ForEach(answers, AddressOf Harness.Answers.Enqueue)
        Dim timer As New SWF.Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
            Harness.Answers.Clear()
        End Try
        Return Said.ToList()
    End Function

    Private Sub Tick()
        For Each f In SWF.Application.OpenForms.Cast(Of SWF.Form).Where(Function(x) x.Modal).ToList()
            Dim a = If(Answers.Count > 0, Answers.Dequeue(), SWF.DialogResult.OK)
            Dim text = f.GetType().GetField("msgbox_text", Hidden)?.GetValue(f)
            Dim owner = f.GetType().GetField("owner", Hidden)?.GetValue(f)
            If text IsNot Nothing Then Said.Add(CStr(text))
            If TypeOf a Is String AndAlso TypeOf owner Is SWF.FileDialog Then
                f.Controls.OfType(Of SWF.ComboBox).First(Function(c) c.DropDownStyle = SWF.ComboBoxStyle.DropDown).Text = CStr(a)
                f.Controls.OfType(Of SWF.Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                Continue For
            End If
            If TypeOf a Is String Then
                If TypeOf owner Is SWF.FolderBrowserDialog Then CType(owner, SWF.FolderBrowserDialog).SelectedPath = CStr(a)
                If owner Is Nothing Then f.Controls.OfType(Of SWF.TextBox).First().Text = CStr(a)
                a = SWF.DialogResult.OK
            End If
            f.DialogResult = CType(a, SWF.DialogResult)
        Next
    End Sub

    ' SQL on the server's replacement, reached as the program reaches it.
    Public Function Server(sql As String) As Object
        Connections.Add("test", Configuration.ConfigurationManager.ConnectionStrings("law").ConnectionString)
        Return New SQLCommand With {.ConnectionName = "test", .CommandText = sql}.ExecuteScalar()
    End Function

    ' Answer, while the server refuses the program's accounts.
    Public Function Down(action As Action) As List(Of String)
        Diagnostics.Process.Start("mariadb", "-e ""ALTER USER law ACCOUNT LOCK; ALTER USER sa ACCOUNT LOCK""").WaitForExit()
        Try
            Return Answer(action)
        Finally
            Diagnostics.Process.Start("mariadb", "-e ""ALTER USER law ACCOUNT UNLOCK; ALTER USER sa ACCOUNT UNLOCK""").WaitForExit()
        End Try
    End Function

    Public Function Click(form As String, button As String, ParamArray answers() As Object) As List(Of String)
        Return Answer(Sub() CType(Ctl(form, button), SWF.Button).PerformClick(), answers)
    End Function

    Public Function Open(form As String, ParamArray answers() As Object) As List(Of String)
        Return Answer(Sub() Forms(form).Open(), answers)
    End Function

    ' A case saved straight into the table, as the case form would.
    Public Function NewCase(name As String, ParamArray values() As Object) As Row
        Dim r = Tables("案件信息").AddNew()
        r("案件名称") = name
        r("当事人") = "张三"
        r("扩展1") = "进行中"
        For i = 0 To values.Length - 1 Step 2
            r(CStr(values(i))) = values(i + 1)
        Next
        r.Save()
        Return r
    End Function
End Module
