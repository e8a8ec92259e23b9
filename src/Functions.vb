' The project functions that Functions.Execute runs.
Public Module ProjectFunctions

    '注册检查: "1" when one of the three registrations still verifies, else "0"
    Public Function checkreg() As String
        ' Each of the three checks below returns "1" on its own, and the first row of 用户 holds the
        ' registration, so that table needs at least one row.
        Dim user As Row = Tables("用户").Rows(0)
        If user("rtype") = "1" AndAlso DecryptText(user("rcode"), "ENCRYPT_KEY", "ENCRYPT_KEY") = ComputerId Then Return "1"
        If user("rtype") = "2" AndAlso user("uid") <> "" AndAlso DecryptText(user("rcode"), "ENCRYPT_KEY", "ENCRYPT_KEY") = user("uid") & user("用户名") Then
            ' With no removable drive ready, GetUPath gives "", which splits into one empty entry;
            ' the u <> "" test skips it.
            For Each u As String In GetUPath("").Split("|"c)
                If u <> "" AndAlso GetUID(u) = user("uid") Then Return "1"
            Next
        End If
        ' If the key is absent, GetValue gives Nothing, which VB compares as equal to "", so the
        ' check falls through to "0".
        Dim regcode As String = Registry.GetValue("HKEY_CURRENT_USER\Software\lawyer", "regcode", "")
        If regcode <> "" AndAlso DecryptText(regcode, "USB_ENCRYPT_KEY", "USB_ENCRYPT_KEY") = ComputerId Then Return "1"
        Return "0"
    End Function

    '更新数据表: adds the tables and columns of lawyer.sql that lawyer.mdb lacks
    Public Sub updatetable()
        Dim cmd As New SQLCommand
        cmd.ConnectionName = "lawyer"
        For Each m As Match In Regex.Matches(FileSys.ReadAllText(ProjectPath & "lawyer.sql"), "CREATE TABLE \[(.+?)\] \(([^;]*)\);")
            cmd.CommandText = "PRAGMA table_info([" & m.Groups(1).Value & "])"
            Dim have As DataTable = cmd.ExecuteReader()
            If have.DataRows.Count = 0 Then
                cmd.CommandText = m.Value
                cmd.ExecuteNonQuery()
                Continue For
            End If
            For Each line As String In m.Groups(2).Value.Split(vbLf)
                ' Any line with a bracketed name followed by a word is read as a column. For
                ' example, "  [备注] TEXT," becomes "ALTER TABLE [t] ADD COLUMN [备注] TEXT" once the
                ' trim below drops the spaces, a trailing CR and the comma.
                Dim col As Match = Regex.Match(line, "\[(.+?)\] \w+")
                If col.Success AndAlso have.Find("name='" & col.Groups(1).Value & "'") Is Nothing Then
                    cmd.CommandText = "ALTER TABLE [" & m.Groups(1).Value & "] ADD COLUMN " & line.Trim().TrimEnd(","c)
                    cmd.ExecuteNonQuery()
                End If
            Next
        Next
    End Sub

    '工伤参数: 一次性伤残补助金(月)和伤残津贴(%), 一级至十级
    Public Sub gscs()
        Dim months() As Integer = {27, 25, 23, 21, 18, 16, 13, 11, 9, 7}
        Dim rates() As Double = {90, 85, 80, 75, 70, 60, 0, 0, 0, 0}
        ' Each call appends ten more rows without checking for existing ones; i = 6 gives grade 7
        ' with 13 months and a rate of 0.
        For i As Integer = 0 To 9
            Dim r As Row = Tables("工伤参数").AddNew()
            r("伤残等级") = i + 1
            r("伤残补助金月数") = months(i)
            r("伤残津贴比例") = rates(i)
        Next
        DataTables("工伤参数").Save()
    End Sub

    '伤残指数: 一级100%至十级10%
    Public Sub sczs()
        For i As Integer = 1 To 10
            Dim r As Row = Tables("伤残指数").AddNew()
            r("伤残等级") = i
            r("赔偿指数") = (11 - i) * 10
        Next
        DataTables("伤残指数").Save()
    End Sub

    'U盘: the removable drives, "|" between them
    Public Function GetUPath(x As String) As String
        Return String.Join("|", IO.DriveInfo.GetDrives().Where(Function(d) d.DriveType = IO.DriveType.Removable AndAlso d.IsReady).Select(Function(d) d.Name))
    End Function

    Public Function GetUID(path As String) As String
        Return New IO.DriveInfo(path).VolumeLabel
    End Function

End Module
