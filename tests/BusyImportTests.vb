Imports NPOI.HSSF.UserModel

''' <summary>
''' The Busy import (type 01): the List of Accounts (TxtMaster), the List of Account Groups
''' (TxtPath) and a day book (TxtPath1), through the import button.
''' </summary>
Public Class BusyImportTests
    Private Const LicCode As String = "BUSYTESTCODE01"

    ''' <summary>An .xls in the temp folder with one sheet "Sheet1"; a Double in column A (a day book's
    ''' date) is a date serial shown d-mmm-yy, as Busy exports it.</summary>
    Private Shared Function Workbook(name As String, ParamArray rows()() As Object) As String
        Dim Book As New HSSFWorkbook()
        Dim Sheet = Book.CreateSheet("Sheet1")
        Dim DateStyle = Book.CreateCellStyle()
        DateStyle.DataFormat = Book.CreateDataFormat().GetFormat("d-mmm-yy")
        For R = 0 To rows.Length - 1
            Dim Row = Sheet.CreateRow(R)
            For C = 0 To rows(R).Length - 1
                If TypeOf rows(R)(C) Is String Then Row.CreateCell(C).SetCellValue(CStr(rows(R)(C)))
                If TypeOf rows(R)(C) Is Double Then Row.CreateCell(C).SetCellValue(CDbl(rows(R)(C)))
                If TypeOf rows(R)(C) Is Double And C = 0 Then Row.GetCell(C).CellStyle = DateStyle
            Next
        Next
        Dim Path = IO.Path.Combine(IO.Path.GetTempPath(), name)
        Using File = IO.File.Create(Path)
            Book.Write(File)
        End Using
        Return Path
    End Function

    ''' <summary>Presses Import with the three workbooks (the day book's vouchers given), answering the
    ''' message boxes in turn; "Yes" to "import other parts" keeps the test process alive.</summary>
    Private Shared Function Import(answers() As String, ParamArray vouchers()() As Object) As FrmImportMaster_Ledger_Day
        Company.Prepare()
        GLLicCode = LicCode
        ExecuteSQL("Insert Into M_Misc (T_Type,Code,M_Desc,M_F1) VALUES ('IMP_RND','" & Company.Code & "','" & LicCode & "','01')", CnnSQL)
        Dim Frm = Screen.Open("01")
        Member(Frm, "TxtMaster").Text = Workbook("Busy6Accounts.xls",
            {"List of Accounts"}, {},
            {"Name", "Alias", "Group", "Op. Bal. (Dr)", "Op. Bal. (Cr)"},
            {"Cash", Nothing, "Cash-in-Hand", 5000.0},
            {"State Bank of India", "SBI", "Bank Accounts", 20000.0},
            {"Ramesh Traders", Nothing, "Local Debtors", 3000.0},
            {"Suresh & Co", Nothing, "Sundry Creditors", Nothing, 4000.0},
            {"Capital A/c", Nothing, "Capital Account", Nothing, 24000.0},
            {"Sales", Nothing, "Sales Accounts"},
            {"Purchase", Nothing, "Purchase Accounts"},
            {"Office Rent", Nothing, "Office Expenses"})
        Member(Frm, "TxtPath").Text = Workbook("Busy6Groups.xls",
            {"List of Account Groups"}, {},
            {"Name", "Primary", "Under Group"},
            {"Capital Account", "Y"},
            {"Cash-in-Hand", "N", "Current Assets"},
            {"Local Debtors", "N", "Sundry Debtors"},
            {"Office Expenses", "N", "Indirect Expenses"},
            {"Sundry Creditors", "N", "Current Liabilities"})
        ' The title cell holds a line break, so its CSV record spans two lines.
        Member(Frm, "TxtPath1").Text = Workbook("Busy6DayBook.xls",
            New Object()() {New Object() {"Day Book" & vbLf & "1-Apr-2023 to 31-Mar-2024"}, New Object() {"Date", "Vch Type", "Vch No", "Account", "Debit", "Credit"}}.Concat(vouchers).ToArray())
        Reply(answers)
        Member(Frm, "CmdOk").PerformClick()
        Return Frm
    End Function

    ''' <summary>A query's rows as sorted "a|b|c" texts: numbers plain, dates dd-MM-yyyy.</summary>
    Private Shared Function Texts(sql As String) As String()
        Return Company.Rows(sql).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(
            Function(v) If(TypeOf v Is Decimal Or TypeOf v Is Double, Val(v).ToString(), If(TypeOf v Is Date, Format(v, "dd-MM-yyyy"), v.ToString()))))).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub ImportLoadsAccountsGroupsAndDayBookAndFinishingBalancesThem()
        ' 45021 is 5 April 2023, 45382 is 31 March 2024.
        Dim Frm = Import({"Yes"},
            {45021.0, "Sale", "S-1", "Ramesh Traders", 1500.0}, {Nothing, Nothing, Nothing, "Sales", Nothing, 1500.0},
            {45026.0, "Purc", "P-1", "Purchase", 2000.0}, {Nothing, Nothing, Nothing, "Suresh & Co", Nothing, 2000.0},
            {45031.0, "Rcpt", "R-1", "Cash", 1000.0}, {Nothing, Nothing, Nothing, "Ramesh Traders", Nothing, 1000.0},
            {45036.0, "Pymt", "Y-1", "Suresh & Co", 1500.0}, {Nothing, Nothing, Nothing, "State Bank of India", Nothing, 1500.0},
            {45047.0, "Pymt", "Y-2", "Office Rent", 800.0}, {Nothing, Nothing, Nothing, "Cash", Nothing, 800.0},
            {45089.0, "Sale", "S-2", "Ramesh Traders", 2500.0}, {Nothing, Nothing, Nothing, "Sales", Nothing, 2500.0},
            {45199.0, "Cntr", "C-1", "State Bank of India", 2000.0}, {Nothing, Nothing, Nothing, "Cash", Nothing, 2000.0},
            {45382.0, "Jrnl", "J-1", "Office Rent", 300.0}, {Nothing, Nothing, Nothing, "Suresh & Co", Nothing, 300.0},
            {Nothing, Nothing, Nothing, "Being rent for March", 0.0})
        Try
            ' What the No answer runs (it ends with End): CmdOk_Click's BUSYXLS finishing steps.
            Member(Frm, "TxtPath").Text = IO.Path.Combine(IO.Path.GetTempPath(), "Busy6Groups.xls")
            CallPrivate(Frm, "Update_ClosingBalance")
            CallPrivate(Frm, "BusyXls_SetAccountsGroup")
            CallPrivate(Frm, "Create_DateWiseCashBankAc_New")
            CallPrivate(Frm, "Delete_LicCode")

            Assert.Equal({"Bank Accounts|Bank Accounts", "Capital Account|Capital Account", "Cash-in-Hand|Cash-in-Hand", "Local Debtors|Sundry Debtors",
                          "Office Expenses|Indirect Expenses", "Purchase Accounts|Purchase Accounts", "Sales Accounts|Sales Accounts", "Sundry Creditors|Sundry Creditors"},
                         Texts("Select Name, Parent from Maacct2 Where Code='T01'"))
            ' Opening (+Dr/-Cr) and closing = opening + the day book's signed lines.
            Assert.Equal({"Capital A/c|-24000|-24000", "Cash|5000|3200", "Office Rent|0|1100", "Purchase|0|2000", "Ramesh Traders|3000|6000",
                          "Sales|0|-4000", "State Bank of India|20000|20500", "Suresh & Co|-4000|-4800"},
                         Texts("Select Name, Amount, Amount1 from Maacct_T01 Where Code='T01'"))
            Dim Lines = Texts("Select Date1, Vno, OrgVno, OrgVType, V_Type, Name, Amount from Trvchr_T01 Where Code='T01'")
            Assert.Equal(16, Lines.Length)
            Assert.Contains("05-04-2023|1|S-1|Sale|Sales|Ramesh Traders|1500", Lines)
            Assert.Contains("31-03-2024|8|J-1|Jrnl|Journal|Suresh & Co|-300", Lines)
            Assert.Equal({"Bank Payment|Pymt", "Bank Receipt|Rcpt", "Contra|Cntr", "Journal|Jrnl", "Purchase|Purc", "Sales|Sale"},
                         Texts("Select V_Mstr, V_Tran from VoucherTypeLink Where Code='T01'"))
            Assert.Contains("Total Accounts|8", Texts("Select Name, Total from AccSmry Where Code='T01'"))
            Assert.Contains("Cash-in-Hand|Cash", Texts("Select Name, Type from Maacct22 Where Code='T01'"))
            ' The last voucher's remark line, a row a day for each cash and bank account, the import recorded as Busy's.
            Assert.Equal({"Being rent for March", "Being rent for March"}, Texts("Select U_Desc2 from Trvchr_T01 Where Code='T01' and OrgVno='J-1'"))
            Assert.Equal({"Cash|366", "State Bank of India|366"}, Texts("Select m.Name, count(*) from AccDateWiseDetail d, Maacct_T01 m Where d.Code='T01' and m.M_id=d.AcID Group by m.Name"))
            Assert.Equal({"BUSY"}, Texts("Select M_Desc from U_Misc Where Code='T01' and T_Type='DATAIMP'"))
            Assert.Empty(Texts("Select Code from M_Misc Where T_Type='IMP_RND' and Code='T01'"))
        Finally
            Frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DayBookWithAVoucherOutsideTheYearIsRefused()
        ' 45382 is 31 March 2024, 45383 is 1 April 2024, the day after the year.
        Dim Frm = Import({"OK", "Yes"},
            {45382.0, "Jrnl", "J-1", "Office Rent", 300.0}, {Nothing, Nothing, Nothing, "Cash", Nothing, 300.0},
            {45383.0, "Jrnl", "J-2", "Office Rent", 200.0}, {Nothing, Nothing, Nothing, "Cash", Nothing, 200.0})
        Try
            Assert.Equal("Please Select Correct Day Book for Corrent Finincial Year...", Shown(Shown.Count - 2))
            Assert.Empty(Texts("Select Name from Trvchr_T01 Where Code='T01'"))
        Finally
            Frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelDayBookReadersWriteTheLastVouchersRemark()
        ' BUSYXlsImport_DayBook and BUSYXlsImport_DayBook_New on the shared Trvchr: dates read as
        ' mm/dd/yyyy text, a row read only with a Debit cell, the last used row (a total) not read.
        Company.Prepare()
        Dim Frm = Screen.Open("01")
        Try
            Member(Frm, "TxtPath1").Text = Workbook("Busy6ExcelDayBook.xls",
                {"Day Book"}, {"Date", "Vch Type", "Vch No", "Account", "Debit", "Credit"},
                {"04/05/2023", "Sale", "S-1", "Ramesh Traders", 1500.0}, {Nothing, Nothing, Nothing, "Sales", 0.0, 1500.0},
                {"03/31/2024", "Jrnl", "J-1", "Office Rent", 300.0}, {Nothing, Nothing, Nothing, "Suresh & Co", 0.0, 300.0},
                {Nothing, Nothing, Nothing, "Being rent for March", 0.0},
                {Nothing, Nothing, Nothing, Nothing, 1800.0, 1800.0})
            Dim Remarks = {"Office Rent|Being rent for March", "Ramesh Traders|", "Sales|", "Suresh & Co|Being rent for March"}
            CallPrivate(Frm, "BUSYXlsImport_DayBook")
            Assert.Equal(Remarks, Texts("Select Name, U_Desc2 from Trvchr Where Code='T01'"))
            Reply("Yes") ' Do you want to clear Daybook first.
            CallPrivate(Frm, "BUSYXlsImport_DayBook_New")
            Assert.Equal(Remarks, Texts("Select Name, U_Desc2 from Trvchr Where Code='T01'"))
        Finally
            Frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelMasterImportClearsTheSharedVouchersAndDateWiseRowsCoverALeapYear()
        Company.Prepare()
        ExecuteSQL("Insert Into Trvchr (M_id,Code,Name,Amount,Type,Date1,Vno) VALUES (1,'T01','Old Account',100,1,'01-Apr-2023',1)", CnnSQL)
        Dim Frm = Screen.Open("01")
        Try
            ' BUSYxlsImport reads the accounts from row 6: A name, C group, D Dr, E Cr.
            Member(Frm, "TxtMaster").Text = Workbook("Busy5Accounts.xls",
                {"List of Accounts"}, {}, {}, {}, {"Name", "Alias", "Group", "Op. Bal. (Dr)", "Op. Bal. (Cr)"},
                {"Cash", Nothing, "Cash-in-Hand", 5000.0}, {"Capital A/c", Nothing, "Capital Account", Nothing, 5000.0})
            CallPrivate(Frm, "BUSYxlsImport")
            Assert.Empty(Texts("Select Name from Trvchr Where Code='T01'"))
            Assert.Equal({"Capital A/c|-5000", "Cash|5000"}, Texts("Select Name, Amount from Maacct Where Code='T01'"))

            ' Button2's date-wise rows: the cash account's group typed Cash, a receipt on 31 March 2024.
            ExecuteSQL("Insert Into Maacct22 (Code,Name,Type,Pos) Select Code, Name, 'Cash', Pos from Maacct2 Where Code='T01' and Name='Cash-in-Hand'", CnnSQL)
            ExecuteSQL("Insert Into Trvchr (M_id,Code,Name,Amount,Type,Date1,Vno,AccountID) Select 1, Code, Name, 700, 1, '31-Mar-2024', 1, '1' from Maacct Where Code='T01' and Name='Cash'", CnnSQL)
            CallPrivate(Frm, "Create_DateWiseCashBankAc")
            Assert.Equal({"366"}, Texts("Select count(*) from AccDateWiseDetail Where Code='T01'"))
            Assert.Equal({"31-03-2024|700|5000|5700"}, Texts("Select Date1, AmtDr, AmtOp, AmtClose from AccDateWiseDetail Where Code='T01' and Date1='31-Mar-2024'"))
        Finally
            Frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DayBookConversionLeavesTheUsersWorkbookAsItWas()
        ' No "Date" in column A: the conversion drops column A, in the CSV only.
        Dim Path = Workbook("Busy6SrDayBook.xls",
            {"Sr", "Date", "Vch Type", "Vch No", "Account", "Debit", "Credit"},
            {"1", "04/05/2023", "Jrnl", "J,7", "Rent, Office", 1000.0})
        Dim Frm = Screen.Open("01")
        Try
            Member(Frm, "TxtPath1").Text = Path
            CallPrivate(Frm, "CreateCSVFor_BusyDayBook")
        Finally
            Frm.Dispose()
        End Try
        Using File = IO.File.OpenRead(Path)
            Dim Row = New HSSFWorkbook(File).GetSheet("Sheet1").GetRow(1)
            Assert.Equal({"1", "04/05/2023", "Jrnl", "J,7", "Rent, Office"}, Enumerable.Range(0, 5).Select(Function(c) Row.GetCell(c).StringCellValue))
        End Using
    End Sub
End Class
