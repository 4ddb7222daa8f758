Imports NPOI.SS.UserModel

''' <summary>
''' WingsERP (04): the account list and the day book made in tests/data/wings, imported through the
''' import button in the xls (Opt1) and the CSV (Opt2) format, then the finishing steps of No.
''' </summary>
Public Class WingsErpTests

    ''' <summary>An input workbook of tests/data/wings.</summary>
    Private Shared Function Data(ByVal name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../data/wings", name)
    End Function

    ''' <summary>A copy of an input workbook in the temp folder; a path given is kept.</summary>
    Private Shared Function Input(ByVal name As String) As String
        If IO.Path.IsPathRooted(name) Then Return name
        Dim Copy = IO.Path.Combine(IO.Path.GetTempPath(), name)
        IO.File.Copy(Data(name), Copy, True)
        Return Copy
    End Function

    ''' <summary>A copy of an input workbook, as <paramref name="name"/> beside it, with its sheet changed.</summary>
    Private Shared Function Changed(ByVal input As String, ByVal name As String, ByVal change As Action(Of ISheet)) As String
        Dim Book = WorkbookFactory.Create(New IO.MemoryStream(IO.File.ReadAllBytes(Data(input))))
        change(Book.GetSheetAt(0))
        Dim Copy = IO.Path.Combine(IO.Path.GetTempPath(), name)
        Using File = IO.File.Create(Copy)
            Book.Write(File)
        End Using
        Return Copy
    End Function

    ''' <summary>Takes away the cells of a column from every row.</summary>
    Private Shared Sub DropColumn(ByVal sheet As ISheet, ByVal column As Integer)
        For R = sheet.FirstRowNum To sheet.LastRowNum
            Dim Cell = sheet.GetRow(R)?.GetCell(column)
            If Cell IsNot Nothing Then sheet.GetRow(R).RemoveCell(Cell)
        Next
    End Sub

    ''' <summary>Presses Import with the option and paths set, answers Yes, then finishes as No does.</summary>
    Private Shared Function Import(ByVal opt As String, ByVal master As String, ByVal dayBook As String, ByVal ParamArray replies() As String) As FrmImportMaster_Ledger_Day
        Company.Prepare()
        Shown.Clear()
        Dim frm = Screen.Open("04")
        Member(frm, opt).Checked = True
        Member(frm, "TxtMaster").Text = If(master = "", "", Input(master))
        Member(frm, "TxtPath1").Text = Input(dayBook)
        Reply(replies)
        Member(frm, "CmdOk").PerformClick()
        CallPrivate(frm, "Update_ClosingBalance")
        CallPrivate(frm, "Create_DateWiseCashBankAc_New")
        Return frm
    End Function

    Private Shared Function Closing() As String
        Return String.Join(";", Rows("Select Name, Amount1 from Maacct_T01 Where Code='T01' Order by Name").Rows.Cast(Of DataRow).Select(Function(r) r("Name") & "=" & Val(r("Amount1") & "")))
    End Function

    <Fact>
    Public Sub XlsFormatImportsTheAccountTreeAndTheDayBook()
        Dim frm = Import("Opt1", "WingsAccounts.xls", "WingsDayBook.xls", "Yes")
        Try
            Assert.Equal("Cash-in-hand<Current Assets", String.Join(",", Rows("Select Name, Parent from Maacct2 Where Code='T01' and Name='Cash-in-hand'").Rows.Cast(Of DataRow).Select(Function(r) r("Name") & "<" & r("Parent"))))
            Assert.Equal(10, Rows("Select * from Maacct2 Where Code='T01'").Rows.Count)
            Assert.Equal("Bank Accounts", Rows("Select m.Name from Maacct_T01 a, Maacct2 m Where a.Code='T01' and m.Code='T01' and m.Pos=a.Pos and a.Name='State Bank of India'").Rows(0)(0))
            Dim Lines = Rows("Select Name, Amount, Date1, Vno, U_Desc2, Narr from Trvchr_T01 Where Code='T01' and Name='Gupta Suppliers' Order by M_Id")
            Assert.Equal(19, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
            Assert.Equal({-15000.0, 10000.0}, Lines.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Amount"))))
            Assert.Equal(#6/15/2023#, Lines.Rows(1)("Date1"))
            Assert.Equal({"5", "Paid to Gupta Suppliers, cheque 556677", "B002"}, {Lines.Rows(1)("Vno") & "", Lines.Rows(1)("U_Desc2") & "", Lines.Rows(1)("Narr") & ""})
            Assert.Equal("Journal", Rows("Select V_Mstr from VoucherTypeLink Where Code='T01' and V_Tran='Journal'").Rows(0)(0))
            Assert.Equal("Cash=18500;Electricity Charges=3700;Gupta Suppliers=-10000;Proprietor Capital=-45000;Purchases=15000;Rent=9000;Sales=-45000;Sharma Traders=25000;State Bank of India=28800", Closing())
            ' Importing the masters again clears the day book.
            Member(frm, "TxtMaster").Text = Input("WingsAccounts.xls")
            Reply("Yes")
            Member(frm, "CmdOk").PerformClick()
            Assert.Equal(0, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CsvFormatImportsTheMasterListAndBulkCopiesTheDayBookInTwoParts()
        Dim frm = Import("Opt2", "WingsAccountMaster.xls", "WingsDayBook.xls", "Yes")
        Try
            Assert.Equal("Sundry Creditors<Current Liabilities", String.Join(",", Rows("Select Name, Parent from Maacct2 Where Code='T01' and Name='Sundry Creditors'").Rows.Cast(Of DataRow).Select(Function(r) r("Name") & "<" & r("Parent"))))
            Assert.Equal(8, Rows("Select * from Maacct_T01 Where Code='T01'").Rows.Count)
            Dim Lines = Rows("Select Name, Amount, Date1, Vno, U_Desc2, Narr from Trvchr_T01 Where Code='T01' and Name='Gupta Suppliers' Order by M_Id")
            Assert.Equal(19, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
            Assert.Equal({-15000.0, 10000.0}, Lines.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Amount"))))
            Assert.Equal(#6/15/2023#, Lines.Rows(1)("Date1"))
            Assert.Equal({"6", "Paid to Gupta Suppliers  cheque 556677", "B002"}, {Lines.Rows(1)("Vno") & "", Lines.Rows(1)("U_Desc2") & "", Lines.Rows(1)("Narr") & ""})
            Assert.Equal(1, Rows("Select * from VoucherTypeLink Where Code='T01'").Rows.Count)
            Assert.Equal("Cash=6500;Electricity Charges=3700;Gupta Suppliers=-5000;Purchases=15000;Rent=9000;Sales=-45000;Sharma Traders=17000;State Bank of India=-1200", Closing())
            ' The next part, keeping the first (No to "clear Daybook first"), through the same CnnBulk.
            Member(frm, "TxtPath1").Text = Input("WingsDayBookPart2.xls")
            Reply("No", "Yes")
            Member(frm, "CmdOk").PerformClick()
            CallPrivate(frm, "Update_ClosingBalance")
            Assert.Equal(23, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
            Assert.Equal("Cash=10500;Electricity Charges=3700;Gupta Suppliers=-5000;Purchases=15000;Rent=9000;Sales=-49000;Sharma Traders=10000;State Bank of India=5800", Closing())
            ' The workbooks read are left as they were.
            For Each Name In {"WingsAccountMaster.xls", "WingsDayBook.xls", "WingsDayBookPart2.xls"}
                Assert.Equal(IO.File.ReadAllBytes(Data(Name)), IO.File.ReadAllBytes(IO.Path.Combine(IO.Path.GetTempPath(), Name)))
            Next
            ' Importing the masters again clears the day book.
            Member(frm, "TxtMaster").Text = Input("WingsAccountMaster.xls")
            Reply("Yes")
            Member(frm, "CmdOk").PerformClick()
            Assert.Equal(0, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CsvMasterTakesALineBreakInACellAsASpaceWhereverTheCurrentFolderIs()
        ' An account name typed on two lines; a file dialog has left the current folder elsewhere.
        Dim Master = Changed("WingsAccountMaster.xls", "WingsTwoLineName.xls", Sub(s) s.GetRow(14).GetCell(2).SetCellValue("Gupta" & vbLf & "Suppliers"))
        Dim Here = IO.Directory.GetCurrentDirectory()
        IO.Directory.SetCurrentDirectory(IO.Path.GetTempPath())
        Dim frm As FrmImportMaster_Ledger_Day = Nothing
        Try
            frm = Import("Opt2", Master, "WingsDayBook.xls", "Yes")
            Assert.Contains("Gupta Suppliers", Rows("Select Name from Maacct_T01 Where Code='T01'").Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString()))
            Assert.Equal(8, Rows("Select * from Maacct_T01 Where Code='T01'").Rows.Count)
        Finally
            IO.Directory.SetCurrentDirectory(Here)
            frm?.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CsvReadersStopAtTheEndOfTheFile()
        ' Sheets without their header rows: nothing is taken.
        Dim frm = Import("Opt2", Changed("WingsAccountMaster.xls", "WingsMasterNoHeader.xls", Sub(s) s.RemoveRow(s.GetRow(2))),
                         Changed("WingsDayBook.xls", "WingsDayBookNoHeader.xls", Sub(s) s.RemoveRow(s.GetRow(2))), "Yes")
        Try
            Assert.Contains("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", Shown)
            Assert.Equal(0, Rows("Select * from Maacct_T01 Where Code='T01'").Rows.Count)
            Assert.Equal(0, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
        Finally
            frm.Dispose()
        End Try
        ' A master list without its last column and a day book without its last column, each
        ' ending on a line short of a whole record.
        frm = Import("Opt2", Changed("WingsAccountMaster.xls", "WingsMasterNoPan.xls", Sub(s) DropColumn(s, 9)),
                     Changed("WingsDayBookPart2.xls", "WingsDayBookNoEnteredBy.xls", Sub(s) DropColumn(s, 10)), "Yes")
        Try
            Assert.Contains("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", Shown)
            Assert.Equal("Cash 4000 10-01-2024", String.Join(",", Rows("Select Name, Amount, Date1 from Trvchr_T01 Where Code='T01' and M_Id=1").Rows.Cast(Of DataRow).Select(Function(r) r("Name") & " " & Val(r("Amount") & "") & " " & Format(r("Date1"), "dd-MM-yyyy"))))
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub XlsDayBookRefusesAVoucherOutsideTheYear()
        Dim frm = Import("Opt1", "", "WingsDayBookNextYear.xls", "OK", "Yes")
        Try
            Assert.Contains("Please Select Correct Day Book for Corrent Finincial Year...", Shown)
            Assert.Equal(0, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
            ' A day book whose last line only is dated in the next year leaves none of its lines.
            Member(frm, "TxtPath1").Text = Changed("WingsDayBook.xls", "WingsDayBookLastNextYear.xls", Sub(s) s.GetRow(21).GetCell(1).SetCellValue(#4/5/2024#))
            Shown.Clear()
            Reply("OK", "Yes")
            Member(frm, "CmdOk").PerformClick()
            Assert.Contains("Please Select Correct Day Book for Corrent Finincial Year...", Shown)
            Assert.Equal(0, Rows("Select * from Trvchr_T01 Where Code='T01'").Rows.Count)
        Finally
            frm.Dispose()
        End Try
    End Sub
End Class
