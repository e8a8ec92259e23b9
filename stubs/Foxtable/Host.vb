' Stands in for the host runtime: loads the project (database, relations, forms), runs its main form,
' and gives the project code the host's global members.
Namespace Foxtable

    Public Module Host
        Public ReadOnly Tables As New Dictionary(Of String, Table)
        Public ReadOnly DataTables As New Dictionary(Of String, DataTable)
        Public ReadOnly Forms As New Dictionary(Of String, Form)
        Public ProjectPath As String
        Public CurrentTable As Table
        Friend ProjectAssembly As Reflection.Assembly
        Friend Running As Boolean

        Friend Function OpenDb() As Mono.Data.Sqlite.SqliteConnection
            Dim cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & ProjectPath & "lawyer.mdb")
            cn.Open()
            Return cn
        End Function

        Friend Function Sql(text As String, Optional into As SD.DataTable = Nothing) As SD.DataTable
            Using cn = OpenDb(), da As New Mono.Data.Sqlite.SqliteDataAdapter(text, cn)
                into = If(into, New SD.DataTable)
                da.Fill(into)
                Return into
            End Using
        End Function

        ' Loads the project found beside the program: lawyer.mdb (made from lawyer.sql when missing), every table, relations and forms.
        Public Sub Load(project As Reflection.Assembly)
            For Each f In Forms.Values
                If f.Opened Then f.Close()
            Next
            Tables.Clear() : DataTables.Clear() : Forms.Clear()
            CurrentTable = Nothing
            ProjectAssembly = project
            ProjectPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            IO.Directory.CreateDirectory(ProjectPath & "Reports")
            If Not IO.File.Exists(ProjectPath & "lawyer.mdb") Then
                Using cn = OpenDb(), cmd = cn.CreateCommand()
                    cmd.CommandText = IO.File.ReadAllText(ProjectPath & "lawyer.sql")
                    cmd.ExecuteNonQuery()
                End Using
            End If
            For Each r As SD.DataRow In Sql("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%'").Rows
                Dim name = CStr(r(0))
                Dim dt As New SD.DataTable(name)
                For Each c As SD.DataRow In Sql("PRAGMA table_info([" & name & "])").Rows
                    dt.Columns.Add(CStr(c("name")), ColumnType(CStr(c("type"))))
                Next
                DataTables(name) = New DataTable(name, dt, True)
                DataTables(name).Load()
                Tables(name) = New Table(name, DataTables(name))
            Next
            Dim doc As New Xml.XmlDocument
            doc.Load(ProjectPath & "Project.xml")
            For Each el As Xml.XmlElement In doc.DocumentElement.SelectNodes("Relation")
                Dim p = el.GetAttribute("Parent"), c = el.GetAttribute("Child")
                Tables(p & "." & c) = New Table(p & "." & c, DataTables(c), Tables(p), el.GetAttribute("Column"))
            Next
            For Each el As Xml.XmlElement In doc.DocumentElement.SelectNodes("Form")
                Forms(el.GetAttribute("Name")) = New Form(el)
            Next
            For Each a As Xml.XmlAttribute In doc.SelectNodes("//Form/@AfterLoad|//Form/@AfterClose|//Form/@TimerTick|//@Click|//@ValueChanged|//@AfterSelect")
                If Method(a.Value) Is Nothing Then Throw New InvalidOperationException("Project.xml binds " & a.Value & ", which the project does not have")
            Next
        End Sub

        ' The start: loads the project, opens 主窗口 and runs until the project exits.
        Public Sub Run(project As Reflection.Assembly)
            Load(project)
            Forms("主窗口").Open()
            Running = True
            SWF.Application.Run()
        End Sub

        Private Function ColumnType(sqlType As String) As Type
            Select Case sqlType.ToUpper()
                Case "INTEGER" : Return GetType(Integer)
                Case "REAL", "DOUBLE" : Return GetType(Double)
                Case "DATETIME" : Return GetType(Date)
                Case "BOOLEAN" : Return GetType(Boolean)
                Case Else : Return GetType(String)
            End Select
        End Function

        Friend Function Method(name As String) As Reflection.MethodInfo
            For Each t In ProjectAssembly.GetTypes()
                Dim m = t.GetMethod(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)
                If m IsNot Nothing Then Return m
            Next
            Return Nothing
        End Function

        Friend Function Invoke(name As String, ParamArray args() As Object) As Object
            Dim m = Method(name)
            Try
                Return m.Invoke(Nothing, args.Take(m.GetParameters().Length).ToArray())
            Catch ex As Reflection.TargetInvocationException
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Return Nothing
            End Try
        End Function

        Public Function Round2(value As Double, digits As Integer) As Double
            Return Math.Round(value, digits, MidpointRounding.AwayFromZero)
        End Function

        Private Function Cipher(key1 As String, key2 As String) As Security.Cryptography.SymmetricAlgorithm
            Dim aes = Security.Cryptography.Aes.Create()
            aes.Key = Security.Cryptography.SHA256.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(key1))
            aes.IV = Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(key2))
            Return aes
        End Function

        Public Function EncryptText(text As String, key1 As String, key2 As String) As String
            Dim data = System.Text.Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(Cipher(key1, key2).CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Function

        ' A text that was not made by EncryptText with these keys decrypts to "".
        Public Function DecryptText(text As String, key1 As String, key2 As String) As String
            Try
                Dim data = Convert.FromBase64String(text)
                Return System.Text.Encoding.UTF8.GetString(Cipher(key1, key2).CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public ReadOnly Property ComputerId As String
            Get
                Dim id = If(IO.File.Exists("/etc/machine-id"), IO.File.ReadAllText("/etc/machine-id").Trim(), Environment.MachineName)
                Return BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(id)), 0, 8).Replace("-", "")
            End Get
        End Property

        Public Function PublishDate() As Date
            Return IO.File.GetLastWriteTime(ProjectAssembly.Location).Date
        End Function
    End Module

    Public Class Functions
        ' Runs the project function of that name (src/Functions.vb).
        Public Shared Function Execute(name As String, ParamArray args() As Object) As Object
            Return Invoke(name, args)
        End Function
    End Class

    Public Class FileSys
        Public Shared Sub WriteAllText(file As String, text As String, append As Boolean)
            If append Then IO.File.AppendAllText(file, text) Else IO.File.WriteAllText(file, text)
        End Sub

        Public Shared Function ReadAllText(file As String) As String
            Return IO.File.ReadAllText(file)
        End Function

        Public Shared Function FileExists(file As String) As Boolean
            Return IO.File.Exists(file)
        End Function

        Public Shared Sub CopyFile(source As String, destination As String, overwrite As Boolean)
            IO.File.Copy(source, destination, overwrite)
        End Sub
    End Class

    Public Class Syscmd
        Public Class Column
            Public Shared Sub UnHide()
                If CurrentTable Is Nothing Then Return
                For Each c In CurrentTable.ColList
                    c.Visible = True
                Next
                CurrentTable.ApplyCols()
            End Sub

            Public Shared Sub MoveLeft()
                If CurrentTable IsNot Nothing Then CurrentTable.MoveCurrentCol(-1)
            End Sub

            Public Shared Sub MoveRight()
                If CurrentTable IsNot Nothing Then CurrentTable.MoveCurrentCol(1)
            End Sub
        End Class

        Public Class Project
            Private Shared Exiting As Boolean

            ' Saves what is pending, closes the forms and ends the message loop.
            Public Shared Sub [Exit]()
                If Exiting Then Return
                Exiting = True
                Try
                    For Each dt In DataTables.Values
                        dt.Save()
                    Next
                    For Each f In Forms.Values
                        If f.Opened Then f.Close()
                    Next
                    If Running Then SWF.Application.ExitThread()
                Finally
                    Exiting = False
                End Try
            End Sub

            Public Shared Sub OpenWordTemplate()
                Call New Process With {.File = ProjectPath & "Attachments"}.Start()
            End Sub
        End Class
    End Class

End Namespace
