' Stands in for the host runtime's data layer: in-memory tables over the local database
' (System.Data over Mono.Data.Sqlite on ProjectPath & "lawyer.mdb").
Namespace Foxtable

    Public Class DataTable
        Public ReadOnly Name As String
        Public ReadOnly Base As SD.DataTable
        Public LoadFilter As String = ""
        Friend ReadOnly InDb As Boolean
        Private NextId As Integer = -1
        Private _drag As Boolean

        Public Sub New(name As String, base As SD.DataTable, Optional inDb As Boolean = False)
            Me.Name = name
            Me.Base = base
            Me.InDb = inDb
        End Sub

        Public Property AllowDragColumn As Boolean
            Get
                Return _drag
            End Get
            Set(value As Boolean)
                _drag = value
                For Each t In Tables.Values
                    If t.DataTable Is Me AndAlso t.Grid IsNot Nothing Then t.Grid.AllowUserToOrderColumns = value
                Next
            End Set
        End Property

        Friend Function NewBaseRow() As SD.DataRow
            Dim r = Base.NewRow()
            If Base.Columns.Contains("_Identify") Then
                If NextId < 0 Then
                    Dim max = Base.Compute("Max(_Identify)", "")
                    NextId = If(max Is DBNull.Value, 0, CInt(max))
                    If InDb Then
                        Using cn = OpenDb(), cmd = cn.CreateCommand()
                            cmd.CommandText = "SELECT IFNULL(MAX(seq),0) FROM sqlite_sequence WHERE name=@name"
                            cmd.Parameters.AddWithValue("@name", Name)
                            NextId = Math.Max(NextId, CInt(cmd.ExecuteScalar()))
                        End Using
                    End If
                End If
                NextId += 1
                r("_Identify") = NextId
            End If
            Return r
        End Function

        Public Function AddNew() As DataRow
            Dim r = NewBaseRow()
            Base.Rows.Add(r)
            Return New DataRow(r)
        End Function

        Public ReadOnly Property DataRows As List(Of DataRow)
            Get
                Return Base.Rows.Cast(Of SD.DataRow).Where(Function(r) r.RowState <> SD.DataRowState.Deleted).Select(Function(r) New DataRow(r)).ToList()
            End Get
        End Property

        Public Function Compute(expression As String, Optional filter As String = "") As Object
            Dim v = Base.Compute(expression, filter)
            Return If(v Is DBNull.Value, Nothing, v)
        End Function

        Public Function [Select](filter As String, Optional sort As String = "") As List(Of DataRow)
            Return Base.Select(filter, sort).Select(Function(r) New DataRow(r)).ToList()
        End Function

        Public Function Find(filter As String) As DataRow
            Return [Select](filter).FirstOrDefault()
        End Function

        Public Function GetComboListString(column As String) As String
            Return String.Join("|", DataRows.Select(Function(r) CStr(r(column))).Where(Function(s) s <> "").Distinct())
        End Function

        Public Sub Load(Optional async As Boolean = False)
            If Not InDb Then Return
            Base.Clear()
            Base.Merge(Sql("SELECT * FROM [" & Name & "]" & If(LoadFilter = "", "", " WHERE " & LoadFilter), Base.Clone()))
            Base.AcceptChanges()
        End Sub

        Public Sub Save()
            For Each r In Base.Rows.Cast(Of SD.DataRow).ToList()
                WriteRow(r)
            Next
        End Sub

        ' Writes one changed row to the database: the host's Save.
        Friend Sub WriteRow(r As SD.DataRow)
            If r.RowState = SD.DataRowState.Detached Then Return
            r.EndEdit()
            If InDb AndAlso r.RowState <> SD.DataRowState.Unchanged Then
                Dim cols = Base.Columns.Cast(Of SD.DataColumn).Where(Function(c) c.ColumnName <> "_Identify").ToList()
                Dim values = cols.Select(Function(c) If(r.RowState = SD.DataRowState.Deleted, Nothing, r(c))).ToList()
                Dim text As String
                Select Case r.RowState
                    Case SD.DataRowState.Deleted
                        text = "DELETE FROM [" & Name & "] WHERE _Identify=@id"
                    Case SD.DataRowState.Added
                        text = "INSERT INTO [" & Name & "] (_Identify," & String.Join(",", cols.Select(Function(c) "[" & c.ColumnName & "]")) & ") VALUES (@id," & String.Join(",", cols.Select(Function(c, i) "@p" & i)) & ")"
                    Case Else
                        text = "UPDATE [" & Name & "] SET " & String.Join(",", cols.Select(Function(c, i) "[" & c.ColumnName & "]=@p" & i)) & " WHERE _Identify=@id"
                End Select
                Using cn = OpenDb(), cmd = cn.CreateCommand()
                    cmd.CommandText = text
                    cmd.Parameters.AddWithValue("@id", r("_Identify", If(r.RowState = SD.DataRowState.Deleted, SD.DataRowVersion.Original, SD.DataRowVersion.Current)))
                    For i = 0 To cols.Count - 1
                        Dim v = values(i)
                        If TypeOf v Is Date Then v = CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
                        cmd.Parameters.AddWithValue("@p" & i, v)
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            End If
            r.AcceptChanges()
        End Sub
    End Class

    Public Class DataRow
        Public ReadOnly Base As SD.DataRow

        Public Sub New(base As SD.DataRow)
            Me.Base = base
        End Sub

        Protected Overridable Function ColumnName(index As Integer) As String
            Return Base.Table.Columns(index).ColumnName
        End Function

        ' Null values read as the code compares them: "" for text, 0 for numbers, False for yes/no.
        Default Public Property Item(column As String) As Object
            Get
                Dim v = Base(column)
                If v IsNot DBNull.Value Then Return v
                Dim t = Base.Table.Columns(column).DataType
                If t Is GetType(String) Then Return ""
                If t Is GetType(Boolean) Then Return False
                If t Is GetType(Date) OrElse t Is GetType(Object) Then Return Nothing
                Return 0
            End Get
            Set(value As Object)
                If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "" AndAlso Base.Table.Columns(column).DataType IsNot GetType(String)) Then value = DBNull.Value
                Base(column) = value
                For Each t In Tables.Values
                    If t.Current?.Base Is Base Then t.Bound.ForEach(Sub(b) b.ReadValue())
                Next
            End Set
        End Property

        Default Public Property Item(index As Integer) As Object
            Get
                Return Item(ColumnName(index))
            End Get
            Set(value As Object)
                Item(ColumnName(index)) = value
            End Set
        End Property

        Public Function IsNull(column As String) As Boolean
            Return Base.IsNull(column)
        End Function

        Public Sub Delete()
            Base.Delete()
        End Sub

        Public Sub Save()
            DataTables.Values.First(Function(t) t.Base Is Base.Table).WriteRow(Base)
        End Sub

        Public Sub Reject()
            Base.CancelEdit()
            Base.RejectChanges()
        End Sub
    End Class

    Public Class Row
        Inherits DataRow
        Private ReadOnly Table As Table

        Public Sub New(base As SD.DataRow, table As Table)
            MyBase.New(base)
            Me.Table = table
        End Sub

        Protected Overrides Function ColumnName(index As Integer) As String
            Return Table.Cols(index).Name
        End Function
    End Class

    Public Class Col
        Public Name As String
        Public Caption As String
        Public Visible As Boolean = True
        Public Width As Integer = 100
        Friend Owner As Table

        Public ReadOnly Property Index As Integer
            Get
                Return Owner.ColList.IndexOf(Me)
            End Get
        End Property

        Public Sub Move(index As Integer)
            Owner.ColList.Remove(Me)
            Owner.ColList.Insert(index, Me)
            Owner.ApplyCols()
        End Sub
    End Class

    Public Class Cols
        Private ReadOnly Owner As Table

        Public Sub New(owner As Table)
            Me.Owner = owner
        End Sub

        Default Public ReadOnly Property Item(name As String) As Col
            Get
                Return Owner.ColList.First(Function(c) c.Name = name)
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Col
            Get
                Return Owner.ColList(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Owner.ColList.Count
            End Get
        End Property
    End Class

    ' A view of a DataTable: filter, sort, current row, and the grid that shows it.
    ' A relation table (parent.child) shows the child rows of the parent's current row.
    Public Class Table
        Public ReadOnly Name As String
        Public DataTable As DataTable
        Public ReadOnly BindingSource As New SWF.BindingSource
        Public Grid As SWF.DataGridView
        Friend ReadOnly Bound As New List(Of SWF.Binding)
        Friend ColList As New List(Of Col)
        Private View As SD.DataView
        Private ReadOnly Parent As Table
        Private ReadOnly ChildColumn As String
        Private _filter As String = ""
        Private ReadOnly Added As New List(Of Integer)
        Private Applying As Boolean

        Public Sub New(name As String, dt As DataTable, Optional parent As Table = Nothing, Optional childColumn As String = Nothing)
            Me.Name = name
            Me.Parent = parent
            Me.ChildColumn = childColumn
            If dt IsNot Nothing Then DataSource = dt
            If parent IsNot Nothing Then AddHandler parent.BindingSource.CurrentChanged, Sub()
                                                                                      Added.Clear()
                                                                                      ApplyFilter()
                                                                                  End Sub
            AddHandler BindingSource.ListChanged, AddressOf FollowMovedRow
        End Sub

        ' The position stays on its row when the view re-sorts (Mono's BindingSource keeps the index).
        Private Sub FollowMovedRow(sender As Object, e As ComponentModel.ListChangedEventArgs)
            If e.ListChangedType <> ComponentModel.ListChangedType.ItemMoved Then Return
            Dim p = BindingSource.Position
            If e.OldIndex = p Then
                BindingSource.Position = e.NewIndex
            ElseIf e.OldIndex < p AndAlso e.NewIndex >= p Then
                BindingSource.Position = p - 1
            ElseIf e.OldIndex > p AndAlso e.NewIndex <= p Then
                BindingSource.Position = p + 1
            End If
        End Sub

        Public Property DataSource As DataTable
            Get
                Return DataTable
            End Get
            Set(value As DataTable)
                DataTable = value
                View = New SD.DataView(value.Base)
                BindingSource.DataSource = View
                ColList = value.Base.Columns.Cast(Of SD.DataColumn).Where(Function(c) Not c.ColumnName.StartsWith("_")).Select(Function(c) New Col With {.Name = c.ColumnName, .Caption = c.Caption, .Owner = Me}).ToList()
                ApplyFilter()
                If Grid IsNot Nothing Then
                    Grid.DataSource = Nothing
                    Grid.DataSource = BindingSource
                    ApplyCols()
                End If
            End Set
        End Property

        Public Property Filter As String
            Get
                Return _filter
            End Get
            Set(value As String)
                _filter = If(value, "")
                Added.Clear()
                ApplyFilter()
            End Set
        End Property

        Public Property Sort As String
            Get
                Return View.Sort
            End Get
            Set(value As String)
                View.Sort = value
            End Set
        End Property

        Friend Function RowFilter() As String
            Dim parts As New List(Of String)
            If Parent IsNot Nothing Then parts.Add(If(Parent.Current Is Nothing, "False", "[" & ChildColumn & "]=" & CStr(Parent.Current("_Identify"))))
            If _filter <> "" Then parts.Add("(" & _filter & ")")
            Dim f = String.Join(" and ", parts)
            If Added.Count > 0 AndAlso f <> "" Then f = "(" & f & ") or [_Identify] in (" & String.Join(",", Added) & ")"
            Return f
        End Function

        Private Sub ApplyFilter()
            If View IsNot Nothing Then View.RowFilter = RowFilter()
        End Sub

        Public ReadOnly Property Current As Row
            Get
                If BindingSource.Position < 0 OrElse BindingSource.Count = 0 Then Return Nothing
                Return New Row(CType(BindingSource.Current, SD.DataRowView).Row, Me)
            End Get
        End Property

        Public ReadOnly Property Rows As List(Of Row)
            Get
                Return View.Cast(Of SD.DataRowView).Select(Function(v) New Row(v.Row, Me)).ToList()
            End Get
        End Property

        Public ReadOnly Property Cols As Cols
            Get
                Return New Cols(Me)
            End Get
        End Property

        Public Function AddNew() As Row
            Dim r = DataTable.NewBaseRow()
            If Parent IsNot Nothing Then r(ChildColumn) = Parent.Current("_Identify")
            DataTable.Base.Rows.Add(r)
            If r.Table.Columns.Contains("_Identify") Then Added.Add(CInt(r("_Identify")))
            ApplyFilter()
            For i = 0 To View.Count - 1
                If View(i).Row Is r Then BindingSource.Position = i
            Next
            Return New Row(r, Me)
        End Function

        Public Sub Save()
            BindingSource.EndEdit()
            DataTable.Save()
        End Sub

        Public Function Compute(expression As String, Optional filter As String = "") As Object
            Dim f = RowFilter()
            If filter <> "" Then f = If(f = "", filter, "(" & f & ") and (" & filter & ")")
            Return DataTable.Compute(expression, f)
        End Function

        Public Function GetColVisibleWidth() As String
            Return String.Join("|", ColList.Where(Function(c) c.Visible).Select(Function(c) c.Name & "|" & c.Width))
        End Function

        ' Shows the listed columns, in that order and with those widths; hides the others.
        Public Sub SetColVisibleWidth(text As String)
            Dim parts = text.Split("|"c)
            For Each c In ColList
                c.Visible = False
            Next
            For i = 0 To parts.Length - 2 Step 2
                Dim c = ColList.FirstOrDefault(Function(x) x.Name = parts(i))
                If c Is Nothing Then Continue For
                c.Visible = True
                c.Width = CInt(parts(i + 1))
                ColList.Remove(c)
                ColList.Insert(i \ 2, c)
            Next
            ApplyCols()
        End Sub

        Friend Sub Attach(g As SWF.DataGridView)
            Grid = g
            g.AllowUserToAddRows = False
            g.AllowUserToOrderColumns = DataTable IsNot Nothing AndAlso DataTable.AllowDragColumn
            g.DataSource = BindingSource
            AddHandler g.Enter, Sub() CurrentTable = Me
            AddHandler g.ColumnDisplayIndexChanged, Sub()
                                                        If Not Applying Then ColList = ColList.OrderBy(Function(c) If(g.Columns.Contains(c.Name), g.Columns(c.Name).DisplayIndex, 0)).ToList()
                                                    End Sub
            AddHandler g.ColumnWidthChanged, Sub(s, e)
                                                 Dim c = ColList.FirstOrDefault(Function(x) x.Name = e.Column.Name)
                                                 If c IsNot Nothing AndAlso Not Applying Then c.Width = e.Column.Width
                                             End Sub
        End Sub

        ' A closed form's grid lets go of the table.
        Friend Sub Detach(g As SWF.DataGridView)
            Applying = True
            g.DataSource = Nothing
            Applying = False
        End Sub

        Friend Sub ApplyCols()
            If Grid Is Nothing OrElse Grid.IsDisposed Then Return
            Applying = True
            For Each gc As SWF.DataGridViewColumn In Grid.Columns
                If gc.Name.StartsWith("_") Then gc.Visible = False
            Next
            ' Mono re-sorts the columns at each DisplayIndex and places ties either way: each goes last in turn.
            For i = 0 To ColList.Count - 1
                Dim c = ColList(i)
                If Not Grid.Columns.Contains(c.Name) Then Continue For
                With Grid.Columns(c.Name)
                    .DisplayIndex = Grid.Columns.Count + i
                    .Visible = c.Visible
                    .Width = c.Width
                    .HeaderText = c.Caption
                End With
            Next
            Applying = False
        End Sub

        ' The grid's current column, moved one place among the visible columns.
        Friend Sub MoveCurrentCol(direction As Integer)
            If Grid Is Nothing OrElse Grid.CurrentCell Is Nothing Then Return
            Dim name = Grid.CurrentCell.OwningColumn.Name
            Dim visible = ColList.Where(Function(c) c.Visible).ToList()
            Dim i = visible.FindIndex(Function(c) c.Name = name)
            If i < 0 OrElse i + direction < 0 OrElse i + direction >= visible.Count Then Return
            visible(i).Move(visible(i + direction).Index)
        End Sub
    End Class

End Namespace
