' Stand-in for Microsoft Excel, for this program only. It has the Excel objects and members that
' SelviNo's import code calls: late-bound through CreateObject("Excel.Application"), and
' early-bound in CreateCSVFor_BusyDayBook_Ok. NPOI does the real work: it reads and writes the .xls and
' .xlsx workbooks. This file writes the CSV text the way Excel saves it (xlCSV).
Option Strict On
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFileFormat
        xlCSV = 6
    End Enum

    ''' <summary>What CreateObject("Excel.Application") makes.</summary>
    <ProgId("Excel.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks()

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        ''' <summary>Cells and Columns of the application are those of the active sheet.</summary>
        Public Property Cells(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                Return ActiveWorkbook.ActiveSheet.Cells(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                ActiveWorkbook.ActiveSheet.Cells(RowIndex, ColumnIndex) = value
            End Set
        End Property

        Public Function Columns(Index As Object) As Range
            Return ActiveWorkbook.ActiveSheet.Columns(Index)
        End Function

        ''' <summary>Ends without saving, as Excel does with alerts off.</summary>
        Public Sub Quit()
            Workbooks.Close()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly _open As New List(Of Workbook)

        Public Function Open(Filename As String) As Workbook
            Dim path = LocalPath(Filename)
            Return Track(New Workbook(Me, WorkbookFactory.Create(New MemoryStream(File.ReadAllBytes(path))), path))
        End Function

        ''' <summary>A new workbook of one sheet, "Sheet1", saved as .xls.</summary>
        Public Function Add() As Workbook
            Dim book As New HSSFWorkbook()
            book.CreateSheet("Sheet1")
            Return Track(New Workbook(Me, book, Nothing))
        End Function

        Public Sub Close()
            _open.Clear()
        End Sub

        Friend Sub Forget(book As Workbook)
            _open.Remove(book)
        End Sub

        Friend ReadOnly Property Active As Workbook
            Get
                If _open.Count = 0 Then Throw New COMException("No workbook is open.")
                Return _open(_open.Count - 1)
            End Get
        End Property

        Private Function Track(book As Workbook) As Workbook
            _open.Add(book)
            Return book
        End Function

        ''' <summary>Backslash paths of the program, as this platform spells them.</summary>
        Friend Shared Function LocalPath(name As String) As String
            If Path.DirectorySeparatorChar = "/"c Then name = name.Replace("\"c, "/"c)
            Return Path.GetFullPath(name)
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Book As IWorkbook
        Private ReadOnly _owner As Workbooks
        Private ReadOnly _styles As New Dictionary(Of String, ICellStyle)
        Private _path As String
        Private _csv As Boolean

        Friend Sub New(owner As Workbooks, book As IWorkbook, path As String)
            _owner = owner
            Me.Book = book
            _path = path
        End Sub

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return New Worksheet(Me, Book.GetSheetAt(Book.ActiveSheetIndex))
            End Get
        End Property

        ''' <summary>The sheets; with an index (1-based number or name), that one sheet.</summary>
        Public Function Sheets(Optional Index As Object = Nothing) As Object
            Dim all As New Sheets(Me)
            If Index Is Nothing Then Return all
            Return all(Index)
        End Function

        Public Function Worksheets(Optional Index As Object = Nothing) As Object
            Return Sheets(Index)
        End Function

        ''' <summary>Writes the workbook back to its file, in the format it was opened or last saved in.</summary>
        Public Sub Save()
            If _path Is Nothing Then _path = Workbooks.LocalPath("Book1.xls")
            If _csv Then
                File.WriteAllText(_path, CsvText(ActiveSheet), Encoding.GetEncoding(1252)) ' ANSI, as Excel writes xlCSV
            Else
                Using stream = File.Create(_path)
                    Book.Write(stream)
                End Using
            End If
        End Sub

        ''' <summary>FileFormat 6 (xlCSV) writes the active sheet as CSV; without it the workbook keeps its format.</summary>
        Public Sub SaveAs(Filename As String, Optional FileFormat As Object = Nothing)
            _path = Workbooks.LocalPath(Filename)
            If FileFormat IsNot Nothing Then _csv = Convert.ToInt32(FileFormat) = XlFileFormat.xlCSV
            Save()
        End Sub

        Public Sub Close()
            _owner.Forget(Me)
        End Sub

        ''' <summary>Each row from row 1 to the last used one, each cell's displayed text from
        ''' column A to the last used column, comma separated, quoted where Excel quotes.</summary>
        Private Shared Function CsvText(ws As Worksheet) As String
            Dim used = ws.UsedRange
            Dim text As New StringBuilder()
            If used.Count = 1 AndAlso used.Value Is Nothing Then Return ""
            For r = 1 To used.LastRow
                For c = 1 To used.LastColumn
                    If c > 1 Then text.Append(","c)
                    Dim shown = ws.Shown(ws.Cell(r, c, False))
                    If shown.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                        shown = """" & shown.Replace("""", """""") & """"
                    End If
                    text.Append(shown)
                Next
                text.Append(ControlChars.CrLf)
            Next
            Return text.ToString()
        End Function

        ''' <summary>Gives the cell a copy of its style changed by <paramref name="change"/>; one copy per style and change.</summary>
        Friend Sub Restyle(cell As ICell, key As String, change As Action(Of ICellStyle))
            Dim style As ICellStyle = Nothing
            key = cell.CellStyle.Index & "|" & key
            If Not _styles.TryGetValue(key, style) Then
                style = Book.CreateCellStyle()
                style.CloneStyleFrom(cell.CellStyle)
                change(style)
                _styles(key) = style
            End If
            cell.CellStyle = style
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly _book As Workbook

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Dim sheet = If(TypeOf Index Is String, _book.Book.GetSheet(CStr(Index)), Nothing)
                If Not TypeOf Index Is String Then
                    Dim n = Convert.ToInt32(Index)
                    If n >= 1 AndAlso n <= _book.Book.NumberOfSheets Then sheet = _book.Book.GetSheetAt(n - 1)
                End If
                If sheet Is Nothing Then Throw New COMException("Subscript out of range", &H8002000B)
                Return New Worksheet(_book, sheet)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Sheet As ISheet
        Private Shared ReadOnly Formatter As New DataFormatter(CultureInfo.GetCultureInfo("en-US"))

        Friend Sub New(book As Workbook, sheet As ISheet)
            Me.Book = book
            Me.Sheet = sheet
        End Sub

        ''' <summary>The cell at row, column (1-based; the column also as letters, "A").</summary>
        Public Property Cells(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                Dim r = Convert.ToInt32(RowIndex), c = ColumnNumber(ColumnIndex)
                Return New Range(Me, r, c, r, c)
            End Get
            Set(value As Object)
                DirectCast(Cells(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        ''' <summary>Range("A5") or Range("C1", "D10").</summary>
        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Dim a As New CellReference(CStr(Cell1)), b As New CellReference(CStr(If(Cell2, Cell1)))
            Return New Range(Me, a.Row + 1, a.Col + 1, b.Row + 1, b.Col + 1)
        End Function

        ''' <summary>A whole column: Columns("A") or Columns(1).</summary>
        Public Function Columns(Index As Object) As Range
            Dim c = ColumnNumber(Index)
            Return New Range(Me, 1, c, Book.Book.SpreadsheetVersion.MaxRows, c)
        End Function

        ''' <summary>From the first to the last row and column that hold a cell (A1 on an empty sheet).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim r1 = 0, r2 = 0, c1 = Integer.MaxValue, c2 = 0
                For r = Sheet.FirstRowNum To Sheet.LastRowNum
                    Dim row = Sheet.GetRow(r)
                    If row Is Nothing OrElse row.LastCellNum <= 0 Then Continue For
                    If r1 = 0 Then r1 = r + 1
                    r2 = r + 1
                    c1 = Math.Min(c1, row.FirstCellNum + 1)
                    c2 = Math.Max(c2, CInt(row.LastCellNum))
                Next
                If r1 = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, r1, c1, r2, c2)
            End Get
        End Property

        Private Shared Function ColumnNumber(index As Object) As Integer
            Dim s = TryCast(index, String)
            If s IsNot Nothing AndAlso Not IsNumeric(s) Then Return CellReference.ConvertColStringToIndex(s) + 1
            Return Convert.ToInt32(index)
        End Function

        Friend Function Cell(r As Integer, c As Integer, create As Boolean) As ICell
            Dim row = Sheet.GetRow(r - 1)
            If row Is Nothing Then
                If Not create Then Return Nothing
                row = Sheet.CreateRow(r - 1)
            End If
            Dim found = row.GetCell(c - 1)
            If found Is Nothing AndAlso create Then found = row.CreateCell(c - 1)
            Return found
        End Function

        ''' <summary>The text Excel shows for the cell, through its number format.</summary>
        Friend Function Shown(cell As ICell) As String
            Dim value = Global.Microsoft.Office.Interop.Excel.Range.Read(cell)
            If value Is Nothing Then Return ""
            If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
            If TypeOf value Is String Then Return CStr(value)
            Return Formatter.FormatRawCellContents(cell.NumericCellValue, cell.CellStyle.DataFormat, cell.CellStyle.GetDataFormatString())
        End Function
    End Class

    Public Class Range
        Private ReadOnly _ws As Worksheet
        Private ReadOnly _r1, _c1 As Integer
        Friend ReadOnly LastRow, LastColumn As Integer
        Private ReadOnly _rows As Boolean

        Friend Sub New(ws As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional rows As Boolean = False)
            _ws = ws : _r1 = r1 : _c1 = c1 : LastRow = r2 : LastColumn = c2 : _rows = rows
        End Sub

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(_ws, _r1, _c1, LastRow, LastColumn, True)
            End Get
        End Property

        ''' <summary>Number of rows for Rows.Count, else of cells.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Return (LastRow - _r1 + 1) * If(_rows, 1, LastColumn - _c1 + 1)
            End Get
        End Property

        ''' <summary>The first cell's value as Excel gives it: Nothing when empty, Double, Date
        ''' (date formats), String or Boolean. Setting it enters the value in every cell of the range.</summary>
        Public Property Value As Object
            Get
                Return Read(First(False))
            End Get
            Set(value As Object)
                For Each cell In AllCells(True)
                    Enter(cell, value)
                Next
            End Set
        End Property

        Public ReadOnly Property IndentLevel As Integer
            Get
                Dim cell = First(False)
                Return If(cell Is Nothing, 0, CInt(cell.CellStyle.Indention))
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(value As Object)
                Dim format = _ws.Book.Book.CreateDataFormat().GetFormat(CStr(value))
                For Each cell In AllCells(True)
                    _ws.Book.Restyle(cell, "format" & format, Sub(s) s.DataFormat = format)
                Next
            End Set
        End Property

        ''' <summary>Replaces What in the text cells (any case, anywhere in the text). Each changed cell is
        ''' entered again, as Excel does, so text that now reads as a number becomes a number.</summary>
        Public Function Replace(What As Object, Replacement As Object) As Boolean
            Dim find = CStr(What), put = CStr(If(Replacement, ""))
            For Each cell In AllCells(False)
                If cell.CellType <> CellType.String OrElse find = "" Then Continue For
                Dim text = cell.StringCellValue, at = text.IndexOf(find, StringComparison.OrdinalIgnoreCase)
                If at < 0 Then Continue For
                Do While at >= 0
                    text = text.Substring(0, at) & put & text.Substring(at + find.Length)
                    at = text.IndexOf(find, at + put.Length, StringComparison.OrdinalIgnoreCase)
                Loop
                Enter(cell, text)
            Next
            Return True
        End Function

        Public Sub [Select]()
        End Sub

        ''' <summary>Deletes the range's columns; the columns to their right move left.</summary>
        Public Sub Delete()
            Dim width = LastColumn - _c1 + 1
            For r = _ws.Sheet.FirstRowNum To _ws.Sheet.LastRowNum
                Dim row = _ws.Sheet.GetRow(r)
                If row Is Nothing Then Continue For
                Dim last = CInt(row.LastCellNum)
                For c = _c1 - 1 To last - 1
                    Dim target = row.GetCell(c), source = row.GetCell(c + width)
                    If target IsNot Nothing Then row.RemoveCell(target)
                    If source Is Nothing Then Continue For
                    target = row.CreateCell(c)
                    target.CellStyle = source.CellStyle
                    Select Case source.CellType
                        Case CellType.Numeric : target.SetCellValue(source.NumericCellValue)
                        Case CellType.String : target.SetCellValue(source.RichStringCellValue)
                        Case CellType.Boolean : target.SetCellValue(source.BooleanCellValue)
                        Case CellType.Formula : target.SetCellFormula(source.CellFormula)
                        Case CellType.Error : target.SetCellErrorValue(source.ErrorCellValue)
                    End Select
                Next
            Next
        End Sub

        Public Sub AutoFit()
            For c = _c1 To LastColumn
                _ws.Sheet.AutoSizeColumn(c - 1)
            Next
        End Sub

        Friend Function First(create As Boolean) As ICell
            Return _ws.Cell(_r1, _c1, create)
        End Function

        ''' <summary>The range's cells: with create, all of them (made where missing); else those that exist.</summary>
        Friend Iterator Function AllCells(create As Boolean) As IEnumerable(Of ICell)
            For r = _r1 To If(create, LastRow, Math.Min(LastRow, _ws.Sheet.LastRowNum + 1))
                For c = _c1 To LastColumn
                    Dim cell = _ws.Cell(r, c, create)
                    If cell IsNot Nothing Then Yield cell
                Next
            Next
        End Function

        Friend Shared Function Read(cell As ICell) As Object
            If cell Is Nothing Then Return Nothing
            Dim kind = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case kind
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cell) Then Return DateTime.FromOADate(cell.NumericCellValue)
                    Return cell.NumericCellValue
                Case CellType.String : Return cell.StringCellValue
                Case CellType.Boolean : Return cell.BooleanCellValue
                Case CellType.Error : Return FormulaError.ForInt(cell.ErrorCellValue).String
            End Select
            Return Nothing
        End Function

        ''' <summary>Enters a value as Excel takes it: "" or Nothing empties the cell, text that reads as a
        ''' plain number becomes that number (unless the cell is formatted as text "@"), a leading
        ''' apostrophe keeps the rest as text, a Date becomes a date serial shown m/d/yyyy.</summary>
        Friend Sub Enter(cell As ICell, value As Object)
            Dim number As Double
            Select Case Convert.GetTypeCode(value)
                Case TypeCode.Empty, TypeCode.DBNull
                    cell.SetBlank()
                Case TypeCode.String, TypeCode.Char
                    Dim text = CStr(value)
                    If text = "" Then
                        cell.SetBlank()
                    ElseIf text.StartsWith("'") Then
                        cell.SetCellValue(text.Substring(1))
                    ElseIf cell.CellStyle.GetDataFormatString() <> "@" AndAlso
                            Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                        cell.SetCellValue(number)
                    Else
                        cell.SetCellValue(text)
                    End If
                Case TypeCode.Boolean
                    cell.SetCellValue(CBool(value))
                Case TypeCode.DateTime
                    cell.SetCellValue(CDate(value).ToOADate())
                    If Not DateUtil.IsCellDateFormatted(cell) Then
                        _ws.Book.Restyle(cell, "date", Sub(s) s.DataFormat = 14)
                    End If
                Case TypeCode.Object
                    cell.SetCellValue(value.ToString())
                Case Else
                    cell.SetCellValue(Convert.ToDouble(value, CultureInfo.InvariantCulture))
            End Select
        End Sub

        Friend Sub SetFont(bold As Boolean?, size As Double?)
            Dim book = _ws.Book.Book
            For Each cell In AllCells(True)
                _ws.Book.Restyle(cell, "font" & bold.ToString() & "|" & size.ToString(),
                    Sub(s)
                        Dim old = s.GetFont(book), made = book.CreateFont()
                        made.CloneStyleFrom(old)
                        If bold.HasValue Then made.IsBold = bold.Value
                        If size.HasValue Then made.FontHeightInPoints = size.Value
                        s.SetFont(made)
                    End Sub)
            Next
        End Sub
    End Class

    Public Class Font
        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public Property Bold As Object
            Get
                Dim cell = _range.First(False)
                Return cell IsNot Nothing AndAlso cell.CellStyle.GetFont(cell.Sheet.Workbook).IsBold
            End Get
            Set(value As Object)
                _range.SetFont(Convert.ToBoolean(value), Nothing)
            End Set
        End Property

        Public WriteOnly Property Size As Object
            Set(value As Object)
                _range.SetFont(Nothing, Convert.ToDouble(value))
            End Set
        End Property
    End Class

End Namespace
