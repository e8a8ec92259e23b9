' Stands in for the host runtime's services: SQL on the local database and on named connections,
' mail, processes, Word reports and the small prompts and tools the host gives.
Namespace Foxtable

    Public Class Connections
        Friend Shared ReadOnly Named As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Shared Function Contains(name As String) As Boolean
            Return Named.ContainsKey(name)
        End Function

        Public Shared Sub Add(name As String, connectionString As String)
            Named(name) = connectionString
        End Sub

        Public Shared Function TryConnect(connectionString As String) As Boolean
            Try
                Open(connectionString).Dispose()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ' A Provider=SQLOLEDB string: MariaDB at the address App.config gives for its Data Source, read as SQL Server.
        Friend Shared Function Open(connectionString As String) As Data.Common.DbConnection
            Dim p As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Dim b As New MySqlConnector.MySqlConnectionStringBuilder With {
                .Server = Configuration.ConfigurationManager.AppSettings(CStr(p("Data Source"))),
                .Database = CStr(p("Initial Catalog")), .UserID = CStr(p("User ID")), .Password = CStr(p("Password")), .ConnectionTimeout = 3, .Pooling = False}
            Dim cn As New MySqlConnector.MySqlConnection(b.ConnectionString)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "SET sql_mode='MSSQL'"
                cmd.ExecuteNonQuery()
            End Using
            Return cn
        End Function
    End Class

    Public Class SQLCommand
        Public ConnectionName As String
        Public CommandText As String

        ' The local database reads {表} as [表] and Access dates #…# as the stored text.
        Friend Shared Function LocalSql(text As String) As String
            text = System.Text.RegularExpressions.Regex.Replace(text, "\{([^}]*)\}", "[$1]")
            Return System.Text.RegularExpressions.Regex.Replace(text, "#([^#]*)#", Function(m) "'" & CDate(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'")
        End Function

        Private Function Run(Of T)(work As Func(Of Data.Common.DbCommand, T)) As T
            Dim local = ConnectionName.Equals("lawyer", StringComparison.OrdinalIgnoreCase)
            Using cn = If(local, OpenDb(), Connections.Open(Connections.Named(ConnectionName))), cmd = cn.CreateCommand()
                cmd.CommandText = If(local, LocalSql(CommandText), CommandText)
                Return work(cmd)
            End Using
        End Function

        Public Function ExecuteReader() As DataTable
            Return Run(Function(cmd)
                           Dim dt As New SD.DataTable
                           Using rd = cmd.ExecuteReader()
                               For i = 0 To rd.FieldCount - 1
                                   dt.Columns.Add(rd.GetName(i), rd.GetFieldType(i))
                               Next
                               While rd.Read()
                                   Dim values(rd.FieldCount - 1) As Object
                                   rd.GetValues(values)
                                   dt.Rows.Add(values)
                               End While
                           End Using
                           dt.AcceptChanges()
                           Return New DataTable("", dt)
                       End Function)
        End Function

        Public Function ExecuteScalar() As Object
            Return Run(Function(cmd) cmd.ExecuteScalar())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Run(Function(cmd) cmd.ExecuteNonQuery())
        End Function
    End Class

    ' Opens a file, folder or page with the desktop's opener (Mono's own shell execute finds none here);
    ' the code's backslash paths are given with slashes, as MONO_IOMAP reaches no further than Mono.
    Public Class Process
        Public File As String

        Public Sub Start()
            Diagnostics.Process.Start("xdg-open", """" & File.Replace("\", "/") & """")
        End Sub
    End Class

    ' Mail through System.Net.Mail; App.config's mailSettings decide where it is delivered.
    Public Class MailSender
        Public Host, Account, Password, From, [To], Title, Content As String

        Public Sub SendAsync()
            Dim settings = CType(Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection)
            Dim client As New Net.Mail.SmtpClient(Host) With {.Credentials = New Net.NetworkCredential(Account, Password), .DeliveryMethod = settings.DeliveryMethod}
            If client.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                client.PickupDirectoryLocation = IO.Directory.CreateDirectory(settings.SpecifiedPickupDirectory.PickupDirectoryLocation).FullName
            End If
            client.Send(New Net.Mail.MailMessage(From, [To], Title, Content) With {.SubjectEncoding = System.Text.Encoding.UTF8, .BodyEncoding = System.Text.Encoding.UTF8})
        End Sub
    End Class

    ' A Word report from a text template (HTML saved as .doc): each [列名] becomes the row's value.
    Public Class WordReport
        Private ReadOnly Template, Path As String

        Public Sub New(table As Table, template As String, path As String)
            Me.Template = template
            Me.Path = path
        End Sub

        Public Sub BuildOne(row As DataRow)
            Dim text = IO.File.ReadAllText(Template)
            For Each c As SD.DataColumn In row.Base.Table.Columns
                text = text.Replace("[" & c.ColumnName & "]", CStr(row(c.ColumnName)))
            Next
            IO.File.WriteAllText(Path, text)
        End Sub

        Public Sub Show()
            Call New Process With {.File = Path}.Start()
        End Sub
    End Class

    Partial Public Class Table
        ' Stands in for the host's calculator: works out the typed sum, starting from the current cell.
        Public Sub OpenCalculator()
            Dim expression = If(Grid Is Nothing OrElse Grid.CurrentCell Is Nothing, "", Convert.ToString(Grid.CurrentCell.Value))
            If Not InputValue(expression, "计算器", "算式:") Then Return
            Try
                SWF.MessageBox.Show(expression & " = " & Convert.ToString(New SD.DataTable().Compute(expression, "")))
            Catch ex As SD.InvalidExpressionException
                SWF.MessageBox.Show("算式有误: " & ex.Message)
            End Try
        End Sub

        Public Sub AutoSizeCols(Optional extra As Integer = 0)
            If Grid IsNot Nothing Then Grid.AutoResizeColumns()
        End Sub
    End Class

    Partial Public Module Host
        ' A small modal prompt; False when it is cancelled.
        Public Function InputValue(ByRef value As String, title As String, prompt As String) As Boolean
            Dim box As New SWF.TextBox With {.Text = value, .Left = 10, .Top = 30, .Width = 320}
            Dim ok As New SWF.Button With {.Text = "确定", .DialogResult = SWF.DialogResult.OK, .Left = 170, .Top = 60}
            Dim cancel As New SWF.Button With {.Text = "取消", .DialogResult = SWF.DialogResult.Cancel, .Left = 255, .Top = 60}
            Using f As New SWF.Form With {.Text = title, .Width = 360, .Height = 130, .AcceptButton = ok, .CancelButton = cancel}
                f.Controls.AddRange({New SWF.Label With {.Text = prompt, .Left = 10, .Top = 8, .AutoSize = True}, box, ok, cancel})
                If f.ShowDialog() <> SWF.DialogResult.OK Then Return False
            End Using
            value = box.Text
            Return True
        End Function
    End Module

End Namespace
