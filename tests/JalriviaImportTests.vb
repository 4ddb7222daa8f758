''' <summary>
''' JALRIVIA import (type 03): account list and day book as xls (Opt5), as "|" text (Opt4) and as
''' Saral's account xls and day book PDF (Opt6), each through Import and the finishing steps.
''' </summary>
Public Class JalriviaImportTests
    ''' <summary>
    ''' One folder in the temp path serves every test, so a file written by one test is overwritten
    ''' by the next test that uses the same name.
    ''' </summary>
    Private Shared ReadOnly Dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "jalrivia")).FullName

    ' A account, B signed opening, C group, D -, E GSTIN, F PAN.
    Private Shared ReadOnly Accounts As Object()() = {
        New Object() {"Cash", 5000, "Cash-in-hand", "", "", ""},
        New Object() {"HDFC Bank", -2000, "Bank Accounts", "", "", ""},
        New Object() {"Ram Traders", 1500, "Sundry Debtors", "", "27AAAPR1234C1Z5", "AAAPR1234C"},
        New Object() {"Sales Account", 0, "Sales Accounts", "", "", ""},
        New Object() {"Rent", 0, "Indirect Expenses", "", "", ""}}

    ' A date, B signed amount, C account, D RefNo, E RefDT, F narration, G -, H PartyGSTIN, I type, J entered by, K voucher key.
    Private Shared ReadOnly Vouchers As Object()() = {
        New Object() {"05/04/2023", 3000, "Cash", "", "", "Cash sale", "", "", "Sales", "admin", 1},
        New Object() {"05/04/2023", -3000, "Sales Account", "", "", "Cash sale", "", "", "Sales", "admin", 1},
        New Object() {"20/04/2023", 1000, "HDFC Bank", "INV-7", "18/04/2023", "From Ram", "", "27AAAPR1234C1Z5", "Receipt", "admin", 2},
        New Object() {"20/04/2023", -1000, "Ram Traders", "INV-7", "18/04/2023", "From Ram", "", "", "Receipt", "admin", 2},
        New Object() {"31/03/2024", 700, "Rent", "", "", "Rent April", "", "", "Payment", "admin", 3},
        New Object() {"31/03/2024", -500, "Cash", "", "", "Rent April", "", "", "Payment", "admin", 3},
        New Object() {"31/03/2024", -200, "HDFC Bank", "", "", "Rent April", "", "", "Payment", "admin", 3}}

    <Fact>
    Public Sub ExcelFilesImportAccountsAndDayBook()
        Dim frm = Import("Opt5", Template("Ledger_Group.xls", Accounts), Template("DayBook.xls", Vouchers), "Yes", "Yes")
        ' The first message reports the date format read from the first voucher date, 05/04/2023.
        Assert.Equal("Your Excel Date Format is (dd-MM-yyyy) :- 05-04-2023", Shown(0))
        Dim Row = Company.Rows("Select * from Trvchr_T01 Where Name='HDFC Bank' and Amount=1000").Rows(0)
        Assert.Equal({#4/20/2023#, "From Ram", "Receipt", "INV-7", #4/18/2023#, "27AAAPR1234C1Z5", "admin", "2"},
                     {Row("Date1"), Row("U_Desc2"), Row("V_Type"), Row("RefNo"), Row("RefDT"), Row("PartyGSTIN"), Row("EnteredBy"), Row("OrgVno")})
        Finish(frm)
        ' Delete_LicCode, run in Finish, removed the IMP_RND row that Import inserted.
        Assert.Equal(0, Company.Rows("Select * from M_Misc Where Code='T01' and T_Type='IMP_RND'").Rows.Count)
    End Sub

    <Fact>
    Public Sub CsvFilesImportAccountsAndDayBook()
        ' Integers become #,##0.00 amounts with negatives in brackets, so -2000 is written as
        ' "(2,000.00)". Other values go in as they are, joined by "|" under the header line.
        Dim Text = Function(rows As Object()(), head As String) head & vbCrLf & String.Join(vbCrLf, rows.Select(Function(r) String.Join("|", r.Select(Function(v) If(TypeOf v Is Integer, If(v < 0, "(" & Format(-v, "#,##0.00") & ")", Format(v, "#,##0.00")), v)))))
        IO.File.WriteAllText(IO.Path.Combine(Dir, "Ledger.csv"), Text(Accounts, "Account Name|Opening|Group Name||GSTIN|PAN"))
        IO.File.WriteAllText(IO.Path.Combine(Dir, "DayBook.csv"), Text(Vouchers, "Date|Amount|Account|RefNo|RefDT|Narration||PartyGSTIN|Type|EnteredBy|Key"))
        Dim frm = Import("Opt4", IO.Path.Combine(Dir, "Ledger.csv"), IO.Path.Combine(Dir, "DayBook.csv"), "Yes", "Yes")
        Dim Row = Company.Rows("Select * from Trvchr_T01 Where Name='Sales Account'").Rows(0)
        ' The sales line reads -3000 from "(3,000.00)", so the bracketed form counts as negative.
        Assert.Equal({#4/5/2023#, -3000.0, "Cash sale", "Sales"}, {Row("Date1"), Row("Amount"), Row("U_Desc2"), Row("V_Type")})
        ' There are seven distinct M_id values, one for each line of Vouchers.
        Assert.Equal(7, Company.Rows("Select Distinct M_id from Trvchr_T01").Rows.Count)
        Finish(frm)
    End Sub

    <Fact>
    Public Sub CsvAccountListSkipsItsTitleAndBlankLines()
        ' The file has a title line before the header, plain unformatted amounts and two blank
        ' lines at the end.
        Dim Lines = {"Ledger of Test Company", "Account Name|Opening|Group Name||GSTIN|PAN"}.Concat(Accounts.Select(Function(a) String.Join("|", a))).Concat({"", ""})
        IO.File.WriteAllText(IO.Path.Combine(Dir, "TitledLedger.csv"), String.Join(vbCrLf, Lines))
        ' With no day book path only the accounts are imported, and the form is closed at once.
        Import("Opt4", IO.Path.Combine(Dir, "TitledLedger.csv"), "", "Yes").Dispose()
        ' Ordered by M_id, the accounts keep the file's order, with their signed openings as
        ' given.
        Assert.Equal({"Cash|5000", "HDFC Bank|-2000", "Ram Traders|1500", "Sales Account|0", "Rent|0"},
                     Company.Rows("Select * from Maacct_T01 order by M_id").Rows.Cast(Of DataRow).Select(Function(r) r("Name") & "|" & Val(r("Amount"))))
    End Sub

    <Fact>
    Public Sub SaralFilesImportAccountsAndPdfDayBook()
        ' The second page holds voucher 3, whose continuation line adds a second credit leg of 200
        ' to the bank.
        Dim Pdf = SaralPdf({"CASH 1 05/04/2023 Cash 3,000.00 Sales Account 3,000.00 Cash sale", "BANK 2 20/04/2023 HDFC Bank 1,000.00 Ram Traders 1,000.00 From Ram"},
                           {"JRNL 3 31/03/2024 Rent 700.00 Cash 500.00 Rent April", "HDFC Bank 200.00"})
        Dim frm = Import("Opt6", SaralMaster(), Pdf, "Yes")
        Dim Row = Company.Rows("Select * from Trvchr_T01 Where Name='HDFC Bank' and Amount=1000").Rows(0)
        ' The book code BANK becomes V_Type and the number after it becomes OrgVno; Trim strips
        ' the spaces around the remarks.
        Assert.Equal({#4/20/2023#, "From Ram", "BANK", "2"}, {Row("Date1"), Trim(Row("U_Desc2")), Row("V_Type"), Row("OrgVno")})
        Finish(frm)
    End Sub

    <Fact>
    Public Sub SaralDayBookKeepsEveryLegOfItsVouchers()
        ' A leg whose remarks hold a number, a leg whose credit amount is joined to its account, a
        ' leg of a one-word account, and debit accounts whose names hold digits.
        Dim Pdf = SaralPdf({"CASH 1 05/04/2023 Cash 3,000.00 Sales Account 2,000.00 Cash sale", "Rent 500.00 Sales Account 1,500.00 Chq 123",
                            "BANK 2 20/04/2023 HDFC Bank 1,000.00 Ram Traders 1,000.00 From Ram", "Rent 200.00 Cash200.00 April 2023",
                            "JRNL 3 30/03/2024 Rent 700.00 Cash 500.00 Rent April", "Cash 200.00",
                            "BANK 4 31/03/2024 HDFC-50100 100.00 Cash 100.00 Deposit", "BANK 5 31/03/2024 SBI 50200 100.00 Cash 100.00 Deposit"})
        Import("Opt6", SaralMaster(), Pdf, "Yes").Dispose()
        ' Legs come out in M_id order and each voucher balances: voucher 1 has debits of 3000 +
        ' 500 against credits of 2000 + 1500, and voucher 3 has 700 against 500 + 200.
        Assert.Equal({"1|Cash|3000", "1|Sales Account|-2000", "1|Rent|500", "1|Sales Account|-1500", "2|HDFC Bank|1000", "2|Ram Traders|-1000",
                      "2|Rent|200", "2|Cash|-200", "3|Rent|700", "3|Cash|-500", "3|Cash|-200", "4|HDFC-50100|100", "4|Cash|-100",
                      "5|SBI 50200|100", "5|Cash|-100"},
                     Company.Rows("Select * from Trvchr_T01 order by M_id, Amount desc").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("OrgVno"), Trim(r("Name")), Val(r("Amount")))))
    End Sub

    <Fact>
    Public Sub SaralAccountListThatCannotBeReadKeepsTheBooks()
        ' A first import reads the accounts without a day book and leaves the form open.
        Dim frm = Import("Opt6", SaralMaster(), "", "Yes")
        IO.File.WriteAllText(IO.Path.Combine(Dir, "Broken.xls"), "not a workbook")
        Member(frm, "TxtMaster").Text = IO.Path.Combine(Dir, "Broken.xls")
        ' The second click fails on a file that is not a workbook.
        Assert.ThrowsAny(Of Exception)(Sub() Member(frm, "CmdOk").PerformClick())
        frm.Dispose()
        ' The five accounts from the first import remain.
        Assert.Equal(5, Company.Rows("Select * from Maacct_T01").Rows.Count)
    End Sub

    <Fact>
    Public Sub ExcelDayBookTakesARowWithoutVoucherKey()
        ' The last row keeps only columns A to J, so it has no voucher key.
        Dim Rows = Vouchers.Select(Function(v, i) If(i = Vouchers.Length - 1, v.Take(10).ToArray(), v)).ToArray()
        Dim frm = Import("Opt5", Template("Ledger_Group.xls", Accounts), Template("DayBook.xls", Rows), "Yes", "Yes")
        frm.Dispose()
        ' All seven rows still become voucher lines.
        Assert.Equal(7, Company.Rows("Select * from Trvchr_T01").Rows.Count)
    End Sub

    <Fact>
    Public Sub OlderExcelDayBookNumbersEachVoucher()
        ' This test skips Import and calls the day book reader directly after Prepare.
        Company.Prepare()
        Dim frm = Screen.Open("03")
        ' Here the dates put the month first and the keys are text, V1 and V2.
        Member(frm, "TxtPath1").Text = Template("DayBook.xls", {
            New Object() {"04/05/2023", 3000, "Cash", "", "", "Cash sale", "", "", "Sales", "admin", "V1"},
            New Object() {"04/05/2023", -3000, "Sales Account", "", "", "Cash sale", "", "", "Sales", "admin", "V1"},
            New Object() {"04/20/2023", 1000, "HDFC Bank", "", "", "From Ram", "", "", "Receipt", "admin", "V2"},
            New Object() {"04/20/2023", -1000, "Ram Traders", "", "", "From Ram", "", "", "Receipt", "admin", "V2"}})
        frm.JALRIVIAXlsImport_DayBook()
        frm.Dispose()
        ' Lines with the same key share a voucher number counted from 1, and only the first line
        ' of each voucher keeps the key as OrgVno.
        Assert.Equal({"1|V1", "1|", "2|V2", "2|"},
                     Company.Rows("Select * from Trvchr Where Code='T01' order by M_id").Rows.Cast(Of DataRow).Select(Function(r) Val(r("Vno")) & "|" & r("OrgVno")))
    End Sub

    <Fact>
    Public Sub RepeatedVoucherRemovesTheDayBook()
        ' The first two lines repeat at the end, so voucher 1 appears twice.
        Dim frm = Import("Opt5", Template("Ledger_Group.xls", Accounts), Template("DayBook.xls", Vouchers.Concat(Vouchers.Take(2)).ToArray()), "Yes")
        ' Only two messages are shown: the date format and the duplicate warning.
        Assert.Equal({"Your Excel Date Format is (dd-MM-yyyy) :- 05-04-2023", "Duplicate Data exist. Please Re-import the DayBook."}, Shown)
        ' All voucher lines are removed, while the five accounts stay.
        Assert.Equal(0, Company.Rows("Select * from Trvchr_T01").Rows.Count)
        Assert.Equal(5, Company.Rows("Select * from Maacct_T01").Rows.Count)
        frm.Dispose()
    End Sub

    ''' <summary>Chooses the format, fills the paths and presses Import, answering the questions with replies.</summary>
    Private Function Import(opt As String, master As String, dayBook As String, ParamArray replies() As String) As FrmImportMaster_Ledger_Day
        Company.Prepare()
        GLLicCode = "JALRIVIA-IMP001"
        ' The license code and a matching IMP_RND row for T01 are in place before the screen
        ' opens.
        ExecuteSQL("Insert Into M_Misc (T_Type,Code,M_Desc,M_F1) Values ('IMP_RND','T01','JALRIVIA-IMP001','001')", CnnSQL)
        Dim frm = Screen.Open("03")
        Member(frm, opt).Checked = True
        Member(frm, "TxtMaster").Text = master
        Member(frm, "TxtPath1").Text = dayBook
        ' Messages are cleared so that Shown holds only this import's messages; the replies are
        ' taken in order.
        Shown.Clear()
        Reply(replies)
        Member(frm, "CmdOk").PerformClick()
        ' The form is returned open, and callers close it through Finish or Dispose.
        Return frm
    End Function

    ''' <summary>The finishing steps of No, then what every format must leave: the books of Accounts and Vouchers.</summary>
    Private Sub Finish(frm As FrmImportMaster_Ledger_Day)
        ' No duplicate warning may have been shown before the finishing steps run.
        Assert.DoesNotContain("Duplicate Data exist. Please Re-import the DayBook.", Shown)
        ' The closing-balance, day-wise and license steps are called directly, in this order.
        CallPrivate(frm, "Update_ClosingBalance")
        CallPrivate(frm, "Create_DateWiseCashBankAc_New")
        CallPrivate(frm, "Delete_LicCode")
        frm.Dispose()
        Dim Accts = Company.Rows("Select * from Maacct_T01 order by M_id")
        ' Amount1 is the opening plus the vouchers: Cash is 5000 + 3000 - 500 = 7500, the bank is
        ' -2000 + 1000 - 200 = -1200, and the debtor is 1500 - 1000 = 500.
        Assert.Equal({"Cash|5000|7500|Cash", "HDFC Bank|-2000|-1200|Bank Accounts", "Ram Traders|1500|500|Sundry Debtors", "Sales Account|0|-3000|Sales", "Rent|0|700|PNL"},
                     Accts.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("Name"), Val(r("Amount")), Val(r("Amount1")), r("PosType"))))
        ' Row 2 by M_id is the debtor, the only account with a GSTIN and a PAN.
        Assert.Equal({"27AAAPR1234C1Z5", "AAAPR1234C"}, {Accts.Rows(2)("GSTIN"), Accts.Rows(2)("PAN")})
        Assert.Equal(0, Company.Rows("Select * from Trvchr_T01 Where AccountID is null or POS is null").Rows.Count)
        ' The count is three vouchers, from keys 1 to 3.
        Assert.Equal("3", Company.Rows("Select Total from AccSmry Where Code='T01' and Name='Total Vouchers'").Rows(0)(0).ToString)
        Dim Days = Company.Rows("Select AcID, Date1, AmtOp, AmtDr, AmtClose from AccDateWiseDetail Where Code='T01' and Date1='31-Mar-2024' order by AcID")
        ' On 31 March Cash opens at 8000 (5000 + 3000), moves by -500 and closes at 7500; the
        ' bank, AcID 2, opens at -1000 and closes at -1200.
        Assert.Equal({"1|8000|-500|7500", "2|-1000|-200|-1200"},
                     Days.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("AcID"), Val(r("AmtOp")), Val(r("AmtDr")), Val(r("AmtClose")))))
    End Sub

    ''' <summary>The accounts as Saral's account list: A name, D balance "1,234.00 (Dr)", G group, I GSTIN, J PAN.</summary>
    Private Function SaralMaster() As String
        ' Balances are written without a sign but with a side, so -2000 becomes "2,000.00 (Cr)"
        ' and 1500 becomes "1,500.00 (Dr)". Columns B, C, E, F and H stay empty.
        Dim Saral = Accounts.Select(Function(a) New Object() {a(0), "", "", Format(Math.Abs(CInt(a(1))), "#,##0.00") & If(CInt(a(1)) < 0, " (Cr)", " (Dr)"), "", "", a(2), "", a(4), a(5)})
        Return Xls(IO.Path.Combine(Dir, "Saral.xls"), {New Object() {"Account Name", "", "", "Balance", "", "", "Group", "", "GSTIN", "PAN"}}.Concat(Saral).ToArray())
    End Function

    ''' <summary>A Saral day book PDF: each page its headings, then the given lines.</summary>
    Private Function SaralPdf(ParamArray pages()() As String) As String
        ' These three heading lines repeat at the top of every page.
        Dim Head = {"Day Book from 01/04/2023 to 31/03/2024", "Test Company", "Book Vou.No. Date Debit A/c. Credit A/c. Amount Remarks"}
        Dim Pdf = IO.Path.Combine(Dir, "DayBook.pdf")
        Dim Doc As New iTextSharp.text.Document()
        Using Out = IO.File.Create(Pdf)
            iTextSharp.text.pdf.PdfWriter.GetInstance(Doc, Out)
            Doc.Open()
            For Each Page In pages
                ' Pages are compared by reference, so only the pages after the first start a new
                ' page.
                If Page IsNot pages(0) Then Doc.NewPage()
                For Each Line In Head.Concat(Page)
                    Doc.Add(New iTextSharp.text.Paragraph(Line))
                Next
            Next
            ' Close writes out the document while the file stream is still open inside the Using.
            Doc.Close()
        End Using
        Return Pdf
    End Function

    ''' <summary>The shipped blank template (Reports folder) with the rows filled in below its header row.</summary>
    Private Function Template(name As String, rows As Object()()) As String
        Dim xc = CreateObject("Excel.Application")
        Dim Head = xc.Workbooks.Open(Application.StartupPath & "\Reports\" & name).ActiveSheet
        ' The header is read from the template's first row, one cell for each column of the first
        ' data row, and written above the rows into a new workbook of the same name in Dir.
        Return Xls(IO.Path.Combine(Dir, name), {Enumerable.Range(1, rows(0).Length).Select(Function(c) Head.Cells(1, c).Value).ToArray()}.Concat(rows).ToArray())
    End Function

    Private Function Xls(path As String, rows As Object()()) As String
        Dim xc = CreateObject("Excel.Application")
        Dim wb = xc.Workbooks.Add
        For r = 0 To rows.Length - 1
            For c = 0 To rows(r).Length - 1
                ' Excel COM cells are 1-based, hence r + 1 and c + 1.
                wb.ActiveSheet.Cells(r + 1, c + 1).Value = rows(r)(c)
            Next
        Next
        wb.SaveAs(path)
        ' Quit ends this Excel instance after the save.
        xc.Quit()
        Return path
    End Function
End Class
