' Stands in for the host runtime's table builders, subtotals and charts: temporary tables registered
' under their name in DataTables and Tables, and charts of their points.
Namespace Foxtable

    Public Enum DateGroupEnum
        Year
        Quarter
        Month
    End Enum

    Public Enum AggregateEnum
        Sum
        Count
    End Enum

    Public Enum ChartTypeEnum
        Bar
        Pie
    End Enum

    Public Enum CompassEnum
        East
    End Enum

    Public Class DataTableBuilder
        Protected ReadOnly Name As String
        Protected ReadOnly Result As New SD.DataTable

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>
        ''' The length argument is ignored here, while the host's builder uses it as the maximum
        ''' length of a String column.
        ''' </summary>
        Public Sub AddDef(column As String, type As Type, Optional length As Integer = 0)
            Result.Columns.Add(column, type)
        End Sub

        Public Sub Build()
            DataTables(Name) = New DataTable(Name, Result)
            Tables(Name) = New Table(Name, DataTables(Name))
        End Sub
    End Class

    Public Class GroupDef
        Public Column, Name As String
        Public DateGroup As DateGroupEnum
        Public Aggregate As AggregateEnum
        Public Expression As String
    End Class

    Public Class GroupDefs
        Inherits List(Of GroupDef)

        Public Overloads Sub AddDef(column As String, Optional name As String = Nothing)
            Add(New GroupDef With {.Column = column, .Name = If(name, column), .DateGroup = DateGroupEnum.Month})
        End Sub

        Public Overloads Sub AddDef(column As String, dateGroup As DateGroupEnum, name As String)
            Add(New GroupDef With {.Column = column, .Name = name, .DateGroup = dateGroup})
        End Sub

        Public Overloads Sub AddDef(column As String, aggregate As AggregateEnum, name As String)
            Add(New GroupDef With {.Column = column, .Name = name, .Aggregate = aggregate})
        End Sub

        Public Sub AddExp(name As String, expression As String)
            Add(New GroupDef With {.Column = name, .Name = name, .Expression = expression})
        End Sub
    End Class

    ' Groups the source's rows (a date column by year, quarter or month) and totals each group.
    Public Class GroupTableBuilder
        Inherits DataTableBuilder
        Private ReadOnly Source As DataTable
        Public ReadOnly Groups As New GroupDefs
        Public ReadOnly Totals As New GroupDefs
        Public Filter As String = ""
        Public Subtotal As Boolean

        Public Sub New(name As String, source As DataTable)
            MyBase.New(name)
            Me.Source = source
        End Sub

        Private Function Key(g As GroupDef, r As SD.DataRow) As Object
            Dim v = r(g.Column)
            If v Is DBNull.Value Then Return Nothing
            If Not TypeOf v Is Date Then Return v
            Dim d = CDate(v)
            Return If(g.DateGroup = DateGroupEnum.Year, d.Year, If(g.DateGroup = DateGroupEnum.Quarter, (d.Month + 2) \ 3, d.Month))
        End Function

        Public Shadows Sub Build()
            For Each g In Groups
                Result.Columns.Add(g.Name, If(Source.Base.Columns(g.Column).DataType Is GetType(Date), GetType(Integer), Source.Base.Columns(g.Column).DataType))
            Next
            For Each t In Totals
                Result.Columns.Add(t.Name, GetType(Double))
            Next
            Dim rows = Source.Base.Select(Filter)
            Dim sets = rows.GroupBy(Function(r) String.Join(ChrW(1), Groups.Select(Function(g) Key(g, r)))).OrderBy(Function(x) Groups.Select(Function(g) Key(g, x.First())).ToList(), Comparer(Of List(Of Object)).Create(AddressOf CompareKeys))
            For Each level In sets.GroupBy(Function(x) Key(Groups(0), x.First()))
                For Each grp In level
                    Dim n = Result.NewRow()
                    For Each g In Groups
                        n(g.Name) = If(Key(g, grp.First()), DBNull.Value)
                    Next
                    SetTotals(n, grp)
                    Result.Rows.Add(n)
                Next
                If Subtotal AndAlso Groups.Count > 1 Then AddTotal(level.SelectMany(Function(x) x), level.Key)
            Next
            If Subtotal Then AddTotal(rows, Nothing)
            MyBase.Build()
        End Sub

        Private Shared Function CompareKeys(a As List(Of Object), b As List(Of Object)) As Integer
            For i = 0 To a.Count - 1
                Dim c = Collections.Comparer.Default.Compare(a(i), b(i))
                If c <> 0 Then Return c
            Next
            Return 0
        End Function

        Private Sub SetTotals(n As SD.DataRow, rows As IEnumerable(Of SD.DataRow))
            For Each t In Totals
                Dim values = rows.Select(Function(r) r(t.Column)).Where(Function(v) v IsNot DBNull.Value)
                n(t.Name) = If(t.Aggregate = AggregateEnum.Count, values.Count(), values.Sum(Function(v) CDbl(v)))
            Next
        End Sub

        ' A subtotal row of one first-level group, or (first Is Nothing) the grand total at the end; totals rows leave the other group columns empty.
        Private Sub AddTotal(rows As IEnumerable(Of SD.DataRow), first As Object)
            Dim n = Result.NewRow()
            If first IsNot Nothing Then n(0) = first
            SetTotals(n, rows)
            Result.Rows.Add(n)
        End Sub
    End Class

    ' A cross table by SQL on the local database: rows by HGroups, columns by VGroups × Totals.
    Public Class SQLCrossTableBuilder
        Inherits DataTableBuilder
        Public ConnectionName As String
        Public ReadOnly HGroups As New GroupDefs
        Public ReadOnly VGroups As New GroupDefs
        Public ReadOnly Totals As New GroupDefs
        Public HorizontalTotal, VerticalTotal As Boolean
        Public Filter As String = ""
        Private From As String

        Public Sub New(name As String, table As String)
            MyBase.New(name)
            From = "[" & table & "]"
        End Sub

        Public Sub AddTable(table1 As String, column1 As String, table2 As String, column2 As String)
            From &= " INNER JOIN [" & table2 & "] ON [" & table1 & "].[" & column1 & "]=[" & table2 & "].[" & column2 & "]"
        End Sub

        Public Function BuildDataSource() As DataTable
            Dim parts As New List(Of String)
            parts.AddRange(HGroups.Select(Function(g, i) "[" & g.Column & "] AS h" & i))
            ' Here a Quarter group falls to "%m" and so splits by month, unlike the host, which
            ' groups such a column by quarter.
            parts.AddRange(VGroups.Select(Function(g, i) "CAST(strftime('" & If(g.DateGroup = DateGroupEnum.Year, "%Y", "%m") & "',[" & g.Column & "]) AS INTEGER) AS v" & i))
            parts.AddRange(Totals.Select(Function(t, i) If(t.Aggregate = AggregateEnum.Count, "COUNT([" & t.Column & "])", "SUM(" & If(t.Expression, "[" & t.Column & "]") & ")") & " AS t" & i))
            Dim keys = String.Join(",", HGroups.Select(Function(g, i) "h" & i).Concat(VGroups.Select(Function(g, i) "v" & i)))
            Dim data = New SQLCommand With {.ConnectionName = ConnectionName, .CommandText = "SELECT " & String.Join(",", parts) & " FROM " & From & If(Filter = "", "", " WHERE " & Filter) & " GROUP BY " & keys & " ORDER BY " & keys}.ExecuteReader().Base
            For Each g In HGroups
                Result.Columns.Add(g.Name)
            Next
            Dim headOf = Function(r As SD.DataRow) String.Join("_", VGroups.Select(Function(g, i) String.Format(g.Name, r("v" & i))))
            Dim heads = data.Select("", String.Join(",", VGroups.Select(Function(g, i) "v" & i))).Select(headOf).Distinct().ToList()
            If HorizontalTotal Then heads.Add("合计")
            For Each h In heads
                For Each t In Totals
                    Result.Columns.Add(h & "_" & t.Name, GetType(Double)).DefaultValue = 0
                Next
            Next
            For Each r As SD.DataRow In data.Rows
                Dim hkey = HGroups.Select(Function(g, i) CStr(If(r("h" & i) Is DBNull.Value, "", r("h" & i)))).ToArray()
                Dim n = Result.Rows.Cast(Of SD.DataRow).FirstOrDefault(Function(x) HGroups.Select(Function(g) CStr(x(g.Name))).SequenceEqual(hkey))
                If n Is Nothing Then
                    n = Result.Rows.Add()
                    For i = 0 To hkey.Length - 1
                        n(i) = hkey(i)
                    Next
                End If
                Dim head = headOf(r)
                For i = 0 To Totals.Count - 1
                    Dim v = If(r("t" & i) Is DBNull.Value, 0, CDbl(r("t" & i)))
                    n(head & "_" & Totals(i).Name) = CDbl(n(head & "_" & Totals(i).Name)) + v
                    If HorizontalTotal Then n("合计_" & Totals(i).Name) = CDbl(n("合计_" & Totals(i).Name)) + v
                Next
            Next
            If VerticalTotal Then
                Dim total = Result.NewRow()
                If HGroups.Count > 0 Then total(0) = "合计"
                For Each c As SD.DataColumn In Result.Columns
                    If c.DataType Is GetType(Double) Then total(c) = Result.Rows.Cast(Of SD.DataRow).Sum(Function(x) CDbl(x(c)))
                Next
                Result.Rows.Add(total)
            End If
            Build()
            Return DataTables(Name)
        End Function
    End Class

    Public Class SubtotalGroup
        Public Aggregate As AggregateEnum
        Public GroupOn As String
        Public TotalOn As String
        Public Caption As String
    End Class

    Partial Public Class Table
        Public ReadOnly SubtotalGroups As New List(Of SubtotalGroup)

        ' The totals of each SubtotalGroup (GroupOn "*": all rows), shown in a line under the grid.
        Public Sub Subtotal()
            ' GroupOn is never read in this stub, so each SubtotalGroup totals all rows of the
            ' view into one line of text. The host instead inserts subtotal rows into the table
            ' for each group of GroupOn values.
            Dim text = String.Join("   ", SubtotalGroups.Select(Function(g) g.Caption & ": " & String.Join("  ", g.TotalOn.Split(","c).Select(Function(c) c & " " & CStr(Compute(If(g.Aggregate = AggregateEnum.Count, "Count", "Sum") & "([" & c & "])"))))))
            If Grid Is Nothing Then Return
            Dim panel = Grid.Parent
            Dim label = panel.Controls(Grid.Name & "_Subtotal")
            If label Is Nothing Then
                label = New SWF.Label With {.Name = Grid.Name & "_Subtotal", .AutoSize = True}
                panel.Controls.Add(label)
                panel.Controls.SetChildIndex(label, panel.Controls.GetChildIndex(Grid) + 1)
            End If
            label.Text = text
        End Sub
    End Class

End Namespace

Namespace Foxtable.WinForm

    Public Class ChartValues
        Private ReadOnly Owner As ChartSeries
        Private _field As String
        Friend ReadOnly Values As New Dictionary(Of Integer, Double)

        Public Sub New(owner As ChartSeries)
            Me.Owner = owner
        End Sub

        Public Property DataField As String
            Get
                Return _field
            End Get
            Set(value As String)
                _field = value
                Owner.Chart.Render()
            End Set
        End Property

        Default Public Property Item(index As Integer) As Double
            Get
                Return Values(index)
            End Get
            Set(value As Double)
                Values(index) = value
                Owner.Chart.Render()
            End Set
        End Property
    End Class

    Public Class ChartSeries
        Friend ReadOnly Chart As Chart
        Public ReadOnly X, Y As ChartValues
        Private _text, _label As String
        Public Length As Integer

        Public Sub New(chart As Chart)
            Me.Chart = chart
            X = New ChartValues(Me)
            Y = New ChartValues(Me)
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Chart.Render()
            End Set
        End Property

        Public Property DataLabelText As String
            Get
                Return _label
            End Get
            Set(value As String)
                _label = value
                Chart.Render()
            End Set
        End Property
    End Class

    Public Class ChartSeriesList
        Inherits List(Of ChartSeries)
        Private ReadOnly Owner As Chart

        Public Sub New(owner As Chart)
            Me.Owner = owner
        End Sub

        Public Overloads Function Add() As ChartSeries
            Dim s As New ChartSeries(Owner)
            MyBase.Add(s)
            Return s
        End Function

        Public Overloads Sub Clear()
            MyBase.Clear()
            Owner.Render()
        End Sub
    End Class

    Public Class ChartPoint
        Public X, Label, Legend As String
        Public Y As Double
    End Class

    ' Stands in for the host's chart (Mono's DataVisualization draws nothing): the points the series describe,
    ' drawn as plain bars or a pie.
    Public Class Chart
        Inherits SWF.Control
        Public ReadOnly SeriesList As ChartSeriesList
        Public ReadOnly Points As New List(Of ChartPoint)
        Public VisualEffect, LegendVisible As Boolean
        ''' <summary>
        ''' LegendCompass and VisualEffect are never read in this stub, which draws a pie's legend
        ''' at its right and only when LegendVisible. The host chart places the legend by
        ''' LegendCompass.
        ''' </summary>
        Public LegendCompass As CompassEnum
        Private _source, _header As String
        Private _type As ChartTypeEnum

        Public Sub New()
            SeriesList = New ChartSeriesList(Me)
            SetBounds(0, 0, 420, 300)
            BackColor = Drawing.Color.White
        End Sub

        Public Property DataSource As String
            Get
                Return _source
            End Get
            Set(value As String)
                _source = value
                Render()
            End Set
        End Property

        Public Property ChartType As ChartTypeEnum
            Get
                Return _type
            End Get
            Set(value As ChartTypeEnum)
                _type = value
                Render()
            End Set
        End Property

        Public Property HeaderText As String
            Get
                Return _header
            End Get
            Set(value As String)
                _header = value
                Render()
            End Set
        End Property

        ' A pie has one slice per series (its Y(0)); a bar chart one bar per row of DataSource.
        Friend Sub Render()
            Points.Clear()
            For Each s In SeriesList
                If _type = ChartTypeEnum.Pie Then
                    If s.Y.Values.ContainsKey(0) Then Points.Add(New ChartPoint With {.Y = s.Y(0), .Label = s.DataLabelText, .Legend = s.Text})
                ElseIf _source <> "" AndAlso s.Y.DataField <> "" AndAlso DataTables.ContainsKey(_source) Then
                    For Each r In DataTables(_source).DataRows
                        Points.Add(New ChartPoint With {.X = CStr(r(s.X.DataField)), .Y = CDbl(r(s.Y.DataField)), .Label = If(s.DataLabelText, "").Replace("{#YVAL}", CStr(r(s.Y.DataField)))})
                    Next
                End If
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
            Dim g = e.Graphics
            g.DrawString(_header, Font, Drawing.Brushes.Black, 4, 4)
            Dim total = Points.Sum(Function(p) Math.Abs(p.Y)), top = Points.Select(Function(p) p.Y).DefaultIfEmpty(0).Max()
            Dim angle As Single = 0
            For i = 0 To Points.Count - 1
                Dim p = Points(i)
                Dim brush As New Drawing.SolidBrush(Drawing.Color.FromArgb(60 + 70 * (i Mod 3), 90 + 50 * (i Mod 4), 200 - 30 * (i Mod 5)))
                If _type = ChartTypeEnum.Pie Then
                    Dim sweep = CSng(If(total = 0, 0, 360 * Math.Abs(p.Y) / total))
                    g.FillPie(brush, 10, 24, Height - 34, Height - 34, angle, sweep)
                    If LegendVisible Then g.FillRectangle(brush, Height, 30 + 18 * i, 12, 12)
                    g.DrawString(If(LegendVisible, p.Legend & " ", "") & p.Label, Font, Drawing.Brushes.Black, Height + 16, 28 + 18 * i)
                    angle += sweep
                Else
                    Dim w = (Width - 20) \ Math.Max(Points.Count, 1), h = CInt(If(top <= 0, 0, (Height - 60) * p.Y / top))
                    g.FillRectangle(brush, 10 + i * w + 2, Height - 20 - h, w - 4, h)
                    g.DrawString(p.Label, Font, Drawing.Brushes.Black, 10 + i * w, Height - 36 - h)
                    g.DrawString(p.X, Font, Drawing.Brushes.Black, 10 + i * w, Height - 18)
                End If
            Next
        End Sub
    End Class

End Namespace
