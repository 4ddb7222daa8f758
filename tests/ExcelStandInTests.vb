Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' The Excel stand-in (stubs/Excel) as the program's own code drives it: the Busy day book's
''' conversion of a "Sheet1" workbook into DataMigration.csv (CreateCSVFor_BusyDayBook).
''' </summary>
Public Class ExcelStandInTests
    Private Shared ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ExcelStandIn-" & Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>A Busy day book .xls: a title, the header, then rows of cells as given (a Double in
    ''' column A is a date serial shown d-mmm-yy; other Doubles are amounts shown with the format).</summary>
    Private Shared Function DayBook(amountFormat As String, ParamArray rows()() As Object) As String
        Dim Book As New HSSFWorkbook()
        Dim Sheet = Book.CreateSheet("Sheet1")
        Dim DateStyle = Book.CreateCellStyle(), AmountStyle = Book.CreateCellStyle()
        DateStyle.DataFormat = Book.CreateDataFormat().GetFormat("d-mmm-yy")
        AmountStyle.DataFormat = Book.CreateDataFormat().GetFormat(amountFormat)
        For R = 0 To rows.Length - 1
            For C = 0 To rows(R).Length - 1
                Dim V = rows(R)(C)
                If V Is Nothing Then Continue For
                Dim Cell = If(Sheet.GetRow(R), Sheet.CreateRow(R)).CreateCell(C)
                If TypeOf V Is String Then
                    Cell.SetCellValue(CStr(V))
                Else
                    Cell.SetCellValue(CDbl(V))
                    Cell.CellStyle = If(C = 0, DateStyle, AmountStyle)
                End If
            Next
        Next
        Dim Path = IO.Path.Combine(Folder, "BusyDayBook.xls")
        Using File = IO.File.Create(Path)
            Book.Write(File)
        End Using
        Return Path
    End Function

    ''' <summary>Runs CreateCSVFor_BusyDayBook on the workbook, with the current directory elsewhere (as a file
    ''' dialog leaves it), and gives the lines of DataMigration.csv beside the program.</summary>
    Private Shared Function Converted(workbook As String) As String()
        Dim Frm = Screen.Open("01")
        Dim Here = IO.Directory.GetCurrentDirectory()
        Try
            IO.Directory.SetCurrentDirectory(Folder)
            Member(Frm, "TxtPath1").Text = workbook
            CallPrivate(Frm, "CreateCSVFor_BusyDayBook")
            Return IO.File.ReadAllLines(IO.Path.Combine(Application.StartupPath, "DataMigration.csv"))
        Finally
            IO.Directory.SetCurrentDirectory(Here)
            Frm.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub DayBookBecomesCsvWithDdMmYyyyDatesAndNoCommasInVoucherOrAccount()
        ' 45017 is 1 April 2023. The amounts show as "1,000.00": Excel's CSV keeps what a cell
        ' shows, so they are quoted; CreateCSVFor_BusyDayBook's Replace takes commas out of C:D only.
        Dim Lines = Converted(DayBook("#,##0.00",
            {"Busy Day Book"},
            {"Date", "Vch Type", "Vch No", "Account", "Debit", "Credit"},
            {45017.0, "Payment", "1,001", "Sharma, R & Co", 1000.0, Nothing},
            {Nothing, Nothing, Nothing, "Cash", Nothing, 1000.0},
            {45018.0, "Receipt", "2", "Bank", 250.5, Nothing}))
        Assert.Equal({"Busy Day Book,,,,,",
                      "Date,Vch Type,Vch No,Account,Debit,Credit",
                      "01/04/2023,Payment,1001,Sharma R & Co,""1,000.00"",",
                      ",,,Cash,,""1,000.00""",
                      "02/04/2023,Receipt,2,Bank,250.50,"}, Lines)
    End Sub

    <Fact>
    Public Sub WithoutDateInColumnAColumnAGoesAndTheRestMovesLeft()
        Dim Lines = Converted(DayBook("0.00",
            {"Sr", "Date", "Vch Type", "Vch No", "Account", "Debit", "Credit"},
            {"1", 45017.0, "Journal", "J,7", "Rent, Office", 1000.0, Nothing}))
        ' Column B's date serial, now in A, takes the dd/mm/yyyy format.
        Assert.Equal({"Date,Vch Type,Vch No,Account,Debit,Credit", "01/04/2023,Journal,J7,Rent Office,1000.00,"}, Lines)
    End Sub
End Class
