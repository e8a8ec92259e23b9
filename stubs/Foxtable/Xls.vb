' Stands in for the host runtime's Excel books: real .xls files through NPOI (HSSF).
Namespace Foxtable.XLS

    Public Class Book
        Friend ReadOnly Workbook As NPOI.HSSF.UserModel.HSSFWorkbook

        Public Sub New()
            Workbook = New NPOI.HSSF.UserModel.HSSFWorkbook
            Workbook.CreateSheet("Sheet1")
        End Sub

        Public Sub New(path As String)
            Using file = IO.File.OpenRead(path)
                Workbook = New NPOI.HSSF.UserModel.HSSFWorkbook(file)
            End Using
        End Sub

        Public ReadOnly Property Sheets(index As Integer) As Sheet
            Get
                Return New Sheet(Workbook.GetSheetAt(index))
            End Get
        End Property

        Public Function NewStyle() As Style
            Return New Style With {.CellStyle = Workbook.CreateCellStyle(), .Book = Workbook}
        End Function

        Public Sub Save(path As String)
            Using file = IO.File.Create(path)
                Workbook.Write(file)
            End Using
        End Sub

        ' Fills a template: the cell "<表>" names the table; each [列] becomes that table's current value.
        Public Sub Build()
            Dim cells = Enumerable.Range(0, Workbook.NumberOfSheets).SelectMany(Function(i) Enumerable.Range(0, Workbook.GetSheetAt(i).LastRowNum + 1).Select(Function(r) Workbook.GetSheetAt(i).GetRow(r))).Where(Function(r) r IsNot Nothing).SelectMany(Function(r) r.Cells).Where(Function(c) c.CellType = NPOI.SS.UserModel.CellType.String).ToList()
            Dim marker = cells.First(Function(c) c.StringCellValue Like "<*>")
            Dim row = Tables(marker.StringCellValue.Trim("<"c, ">"c)).Current
            marker.SetCellValue("")
            For Each c In cells
                Dim text = c.StringCellValue
                For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(text, "\[([^\]]+)\]")
                    text = text.Replace(m.Value, CStr(row(m.Groups(1).Value)))
                Next
                If text <> c.StringCellValue Then Call New Cell With {.Cell = c}.SetValue(If(IsNumeric(text) AndAlso c.StringCellValue Like "[[]*]", CObj(CDbl(text)), text))
            Next
        End Sub
    End Class

    Public Class Style
        Friend CellStyle As NPOI.SS.UserModel.ICellStyle
        Friend Book As NPOI.HSSF.UserModel.HSSFWorkbook

        Public WriteOnly Property Format As String
            Set(value As String)
                CellStyle.DataFormat = Book.CreateDataFormat().GetFormat(value)
            End Set
        End Property
    End Class

    Public Class Sheet
        Private ReadOnly Base As NPOI.SS.UserModel.ISheet

        Public Sub New(base As NPOI.SS.UserModel.ISheet)
            Me.Base = base
        End Sub

        Default Public ReadOnly Property Item(row As Integer, col As Integer) As Cell
            Get
                Dim r = If(Base.GetRow(row), Base.CreateRow(row))
                Return New Cell With {.Cell = If(r.GetCell(col), r.CreateCell(col))}
            End Get
        End Property

        Public ReadOnly Property Cols(index As Integer) As SheetCol
            Get
                Return New SheetCol With {.Sheet = Base, .Index = index}
            End Get
        End Property
    End Class

    Public Class SheetCol
        Friend Sheet As NPOI.SS.UserModel.ISheet
        Friend Index As Integer

        ' The style of every cell of the column below the header, and of the column itself.
        Public WriteOnly Property Style As Style
            Set(value As Style)
                Sheet.SetDefaultColumnStyle(Index, value.CellStyle)
                For i = 1 To Sheet.LastRowNum
                    Dim c = Sheet.GetRow(i)?.GetCell(Index)
                    If c IsNot Nothing Then c.CellStyle = value.CellStyle
                Next
            End Set
        End Property
    End Class

    Public Class Cell
        Friend Cell As NPOI.SS.UserModel.ICell

        ' A date shows as a date: one style of the book, made at its first date.
        Private Shared Function DateStyle(book As NPOI.SS.UserModel.IWorkbook) As NPOI.SS.UserModel.ICellStyle
            Dim format = book.CreateDataFormat().GetFormat("yyyy-MM-dd")
            For i = 0 To book.NumCellStyles - 1
                If book.GetCellStyleAt(i).DataFormat = format Then Return book.GetCellStyleAt(i)
            Next
            Dim style = book.CreateCellStyle()
            style.DataFormat = format
            Return style
        End Function

        Friend Sub SetValue(value As Object)
            If value Is Nothing OrElse value Is DBNull.Value Then
                Cell.SetCellType(NPOI.SS.UserModel.CellType.Blank)
            ElseIf TypeOf value Is Date Then
                Cell.SetCellValue(CDate(value))
                Cell.CellStyle = DateStyle(Cell.Sheet.Workbook)
            ElseIf TypeOf value Is Boolean Then
                Cell.SetCellValue(CBool(value))
            ElseIf TypeOf value IsNot String AndAlso IsNumeric(value) Then
                Cell.SetCellValue(CDbl(value))
            Else
                Cell.SetCellValue(CStr(value))
            End If
        End Sub

        Public Property Value As Object
            Get
                Select Case Cell.CellType
                    Case NPOI.SS.UserModel.CellType.Numeric : Return Cell.NumericCellValue
                    Case NPOI.SS.UserModel.CellType.Boolean : Return Cell.BooleanCellValue
                    Case NPOI.SS.UserModel.CellType.Blank : Return Nothing
                    Case Else : Return Text
                End Select
            End Get
            Set(value As Object)
                SetValue(value)
            End Set
        End Property

        ' The cell as it is shown (a date in its format).
        Public ReadOnly Property Text As String
            Get
                Return New NPOI.SS.UserModel.DataFormatter().FormatCellValue(Cell)
            End Get
        End Property
    End Class

End Namespace
