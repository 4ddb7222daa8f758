Imports NPOI.HSSF.UserModel

''' <summary>
''' The FarVision import (type 02): masters in the three layouts (Opt1, Opt2, Opt3) from TxtMaster and
''' TxtPath, and the day book (TxtPath1) read as cells (Opt1, Opt3) or as CSV (Opt2).
''' </summary>
Public Class FarVisionImportTests

    ''' <summary>An .xls in the temp folder. In a text cell, leading "&gt;" give the IndentLevel and a
    ''' leading "*" makes it bold; a Date is a date cell, a Double an amount shown #,##0.00.</summary>
    Private Shared Function Workbook(name As String, ParamArray rows()() As Object) As String
        ' Each entry of rows becomes a sheet row at the same index, so a Nothing entry or an empty
        ' array leaves a blank line that pushes later rows down.
        Dim Book As New HSSFWorkbook()
        Dim Sheet = Book.CreateSheet("Sheet1")
        For R = 0 To rows.Length - 1
            Dim Row = Sheet.CreateRow(R)
            ' For a Nothing row the upper bound is -1, so the inner loop runs zero times and the
            ' row stays empty.
            For C = 0 To If(rows(R) Is Nothing, -1, rows(R).Length - 1)
                ' Each cell gets its own style, so the indent or bold font of one cell never
                ' carries over to the next.
                Dim V = rows(R)(C), Style = Book.CreateCellStyle(), Cell = Row.CreateCell(C)
                If TypeOf V Is String Then
                    Dim S = CStr(V).TrimStart(">"c)
                    ' The indent is the number of ">" stripped, so ">>Cash" gives level 2 with the
                    ' text "Cash".
                    Style.Indention = CShort(CStr(V).Length - S.Length)
                    ' The "*" test runs after the ">" marks are stripped. Text after the "*" keeps
                    ' its leading spaces, and the Opt3 masters use those spaces as their indent.
                    If S.StartsWith("*") Then
                        Dim F = Book.CreateFont()
                        F.IsBold = True
                        Style.SetFont(F)
                    End If
                    Cell.SetCellValue(S.TrimStart("*"c))
                ElseIf TypeOf V Is Date Then
                    Cell.SetCellValue(CDate(V))
                    ' A Date is stored as a serial number; the d-mmm-yy format makes it show as a
                    ' date.
                    Style.DataFormat = Book.CreateDataFormat().GetFormat("d-mmm-yy")
                ElseIf V IsNot Nothing Then
                    Cell.SetCellValue(CDbl(V))
                    Style.DataFormat = Book.CreateDataFormat().GetFormat("#,##0.00")
                End If
                Cell.CellStyle = Style
            Next
        Next
        ' The file name only gets an "FV" prefix, so a later call with the same name overwrites
        ' the earlier workbook.
        Dim Path = IO.Path.Combine(IO.Path.GetTempPath(), "FV" & name)
        Using File = IO.File.Create(Path)
            Book.Write(File)
        End Using
        Return Path
    End Function

    ''' <summary>Presses Import with the option and files given ("" leaves a field empty), answers Yes
    ''' to "import other parts", then runs the finishing steps of the No answer.</summary>
    Private Shared Sub Import(opt As String, master As String, ledger As String, dayBook As String, ParamArray answers() As String)
        ' Prepare empties the company's tables first, so each import starts with no accounts or
        ' vouchers; Press on its own skips this.
        Company.Prepare()
        Press(opt, master, ledger, dayBook, answers)
    End Sub

    ''' <summary>As Import, on what the company holds already.</summary>
    Private Shared Sub Press(opt As String, master As String, ledger As String, dayBook As String, ParamArray answers() As String)
        Dim Frm = Screen.Open("02")
        Try
            Member(Frm, opt).Checked = True
            Member(Frm, "TxtMaster").Text = master
            Member(Frm, "TxtPath").Text = ledger
            Member(Frm, "TxtPath1").Text = dayBook
            ' Shown is emptied so that the assertions see only the messages of this press.
            Shown.Clear()
            ' When no answers are given, one "Yes" is queued; the screen takes the replies in
            ' order as it asks.
            Reply(If(answers.Length = 0, {"Yes"}, answers))
            Member(Frm, "CmdOk").PerformClick()
            ' The two steps are called directly after the click, in this order, so that closing
            ' balances and day-wise cash and bank rows exist for the assertions.
            CallPrivate(Frm, "Update_ClosingBalance")
            CallPrivate(Frm, "Create_DateWiseCashBankAc_New")
        Finally
            Frm.Dispose()
        End Try
    End Sub

    Private Shared Function DayBook(ParamArray extra()() As Object) As String
        ' The workbook has a title row, a blank row and the header on the third row, followed by
        ' eight vouchers. The first line of each voucher holds its date, type and number; the
        ' lines after it hold only an account and an amount. Rows passed as extra follow the last
        ' voucher.
        Return Workbook("DayBook.xls", New Object()() {
            New Object() {"Day Book 2023-24"}, Nothing,
            New Object() {"Date", "Voucher Type", "Voucher No", "Account Head", "Debit", "Credit", "Narration"},
            New Object() {#4/5/2023#, "Receipt", "R1", "Cash", 5000.0, Nothing, "Part payment, cash"}, New Object() {Nothing, Nothing, Nothing, "Gupta Traders", Nothing, 5000.0},
            New Object() {#4/10/2023#, "Payment", "P1", "Sharma Suppliers", 4000.0}, New Object() {Nothing, Nothing, Nothing, "HDFC Bank", Nothing, 4000.0},
            New Object() {#5/15/2023#, "Contra", "C1", "HDFC Bank", 2000.0}, New Object() {Nothing, Nothing, Nothing, "Cash", Nothing, 2000.0},
            New Object() {#6/20/2023#, "Sales", "S1", "Gupta Traders", 11800.0}, New Object() {Nothing, Nothing, Nothing, "Sales", Nothing, 10000.0}, New Object() {Nothing, Nothing, Nothing, "GST Output", Nothing, 1800.0},
            New Object() {#7/1/2023#, "Purchase", "U1", "Purchases", 6000.0}, New Object() {Nothing, Nothing, Nothing, "Sharma Suppliers", Nothing, 6000.0},
            New Object() {#8/15/2023#, "Receipt", "R2", "HDFC Bank", 7000.0}, New Object() {Nothing, Nothing, Nothing, "Gupta Traders", Nothing, 7000.0},
            New Object() {#9/30/2023#, "Payment", "P2", "Rent", 1500.0}, New Object() {Nothing, Nothing, Nothing, "Cash", Nothing, 1500.0},
            New Object() {#3/28/2024#, "Journal", "J1", "Ram Capital", 1000.0}, New Object() {Nothing, Nothing, Nothing, "Cash", Nothing, 1000.0}
        }.Concat(extra).ToArray())
    End Function

    ''' <summary>The accounts of the masters: group path, account, Dr, Cr.</summary>
    Private Shared ReadOnly Accounts As String()() = {
        ({"Capital Account", "Partners Capital", "Ram Capital", "", "50000"}),
        ({"Current Assets", "Cash-in-hand", "Cash", "20000", ""}),
        ({"Current Assets", "Bank Accounts", "HDFC Bank", "30000", ""}),
        ({"Current Assets", "Sundry Debtors", "Gupta Traders", "10000", ""}),
        ({"Current Liabilities", "Sundry Creditors", "Sharma Suppliers", "", "10000"})}

    Private Shared Function Amt(s As String) As Object
        ' CObj keeps Nothing as Nothing; without it the If would resolve to Double and turn ""
        ' into 0.0, filling a cell that must stay empty.
        Return If(s = "", Nothing, CObj(CDbl(s)))
    End Function

    ''' <summary>Each group once, then its accounts, as (level, name, Dr, Cr).</summary>
    Private Shared Function Tree() As List(Of Object())
        ' Groups are matched by name, so "Current Assets" is added once although three accounts
        ' sit under it. The five accounts give 13 rows in all.
        Tree = New List(Of Object())
        For Each A In Accounts
            If Not Tree.Any(Function(r) r(1) = A(0)) Then Tree.Add({0, A(0), Nothing, Nothing})
            If Not Tree.Any(Function(r) r(1) = A(1)) Then Tree.Add({1, A(1), Nothing, Nothing})
            Tree.Add({2, A(2), Amt(A(3)), Amt(A(4))})
        Next
    End Function

    ''' <summary>Groups (name, parent) and accounts (name, group, amount) as imported.</summary>
    Private Shared Sub AssertMasters(withParents As Boolean)
        Dim Groups = Company.Rows("Select Name, Parent from Maacct2 Where Code='T01'").Rows.Cast(Of DataRow)
        For Each A In Accounts
            ' The account's group is found by joining on Pos, which is the group's position within
            ' company T01.
            Dim Row = Company.Rows("Select m.Amount, g.Name from Maacct_T01 m, Maacct2 g Where g.Code='T01' and g.Pos=m.Pos and m.Name='" & A(2) & "'")
            Assert.Equal(A(1), Row.Rows(0)(1))
            ' The stored amount is Dr minus Cr, with Val("") counting as 0, so the capital account
            ' gives 0 - 50000 = -50000.
            Assert.Equal(Val(A(3)) - Val(A(4)), Val(Row.Rows(0)(0)))
            ' This check runs only for the layout that nests groups: the account's group (for
            ' example Cash-in-hand) must have its top group (Current Assets) as Parent.
            If withParents Then Assert.Equal(A(0), Groups.First(Function(g) g(0) = A(1))(1))
        Next
    End Sub

    ''' <summary>Voucher lines, closing balances and the cash/bank day totals agree with the day book.</summary>
    Private Shared Sub AssertDayBook()
        ' There are eight distinct voucher numbers of type 1, one for each voucher in the day
        ' book.
        Assert.Equal(8, Val(Company.Rows("Select count(distinct vno) from Trvchr_T01 Where code='T01' and type=1").Rows(0)(0)))
        ' Voucher 4 is the fourth voucher in the day book, the sales voucher S1 of 20 June 2023,
        ' whose debit line is 11800.
        Dim Line = Company.Rows("Select Amount, V_Type, Narr, OrgVno, U_Desc2, Date1 from Trvchr_T01 Where Name='Gupta Traders' and vno=4").Rows(0)
        ' The voucher number fills both Narr and OrgVno, and U_Desc2 stays empty because this
        ' voucher has no narration.
        Assert.Equal({"11800", "Sales", "S1", "S1", "", "20-06-2023"}, {Val(Line(0)).ToString(), Line(1), Line(2), Line(3), Line(4), Format(Line(5), "dd-MM-yyyy")})
        ' The first voucher's narration, comma included, lands on its Cash line; under Opt2 it
        ' must survive the CSV reading intact.
        Assert.Equal("Part payment, cash", Company.Rows("Select U_Desc2 from Trvchr_T01 Where vno=1 and Name='Cash'").Rows(0)(0))
        ' Each closing balance is the opening plus the day book: Cash is 20000 + 5000 - 2000 -
        ' 1500 - 1000 = 20500, and the creditor is -10000 + 4000 - 6000 = -12000. GST Output has
        ' no opening and ends at -1800.
        For Each Closing In {({"Cash", "20500"}), ({"HDFC Bank", "35000"}), ({"Gupta Traders", "9800"}), ({"Sharma Suppliers", "-12000"}), ({"Ram Capital", "-49000"}), ({"GST Output", "-1800"})}
            Assert.Equal(Closing(1), Val(Company.Rows("Select Amount1 from Maacct_T01 Where Name='" & Closing(0) & "'").Rows(0)(0)).ToString())
        Next
        ' 30 March 2024 falls after the last voucher of 28 March, so these rows hold the year's
        ' closing figures; only Cash and the bank account appear, sorted by name.
        Dim Days = Company.Rows("Select m.Name, d.AmtClose from AccDateWiseDetail d, Maacct_T01 m Where d.Code='T01' and m.M_id=d.AcID and d.Date1='2024-03-30' order by m.Name")
        Assert.Equal({"Cash|20500", "HDFC Bank|35000"}, Days.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & Val(r(1))))
    End Sub

    <Fact>
    Public Sub Opt1GroupNameLevelsAndAccountHeadsWithTheDayBookReadAsCells()
        Dim Master As New List(Of Object()) From {New Object() {Nothing, "M/s Test Company"}}
        ' Eight empty rows follow the title, so the "Group Name" header lands on row 10.
        For R = 2 To 9 : Master.Add({}) : Next
        Master.Add({Nothing, "Group Name", "Debit", "Credit", Nothing, Nothing, Nothing, Nothing, "Level"})
        Master.AddRange(Tree().Select(Function(t) New Object() {Nothing, t(1), t(2), t(3), Nothing, Nothing, Nothing, Nothing, CDbl(t(0) + 1)}))
        ' Each side totals 60000: 20000 + 30000 + 10000 against 50000 + 10000.
        Master.Add({Nothing, "Total", 60000.0, 60000.0})
        Dim Ledger As New List(Of Object()) From {New Object() {Nothing, "Ledger"}, New Object() {Nothing, "Account Head", "Debit", "Credit"}}
        Ledger.AddRange(Accounts.Select(Function(a) New Object() {Nothing, a(2)}))
        Import("Opt1", Workbook("Master1.xls", Master.ToArray()), Workbook("Ledger1.xls", Ledger.ToArray()), DayBook())
        AssertMasters(False)
        AssertDayBook()
        ' The same day book again, not cleared first: its vouchers are found twice and all are removed.
        Press("Opt1", "", "", DayBook(), "No", "OK")
        Assert.Contains("Duplicate Data exist. Please Re-import the DayBook.", Shown)
        Assert.Equal(0, Company.Rows("Select * from Trvchr_T01").Rows.Count)
    End Sub

    <Fact>
    Public Sub Opt2IndentedMasterFromRow13WithTheDayBookReadAsCsv()
        Dim Master As New List(Of Object())
        ' Twelve title rows put the first group on row 13.
        For R = 1 To 12 : Master.Add({"Trial Balance"}) : Next
        ' The level becomes that many ">" marks, so top groups get indent 0, sub-groups 1 and
        ' accounts 2.
        Master.AddRange(Tree().Select(Function(t) New Object() {New String(">"c, t(0)) & t(1), t(2), t(3)}))
        Dim Ledger As New List(Of Object())
        ' The ledger has 13 title rows, then each group name followed by its account, indented
        ' once and carrying its amounts.
        For R = 1 To 13 : Ledger.Add({"Ledger"}) : Next
        For Each A In Accounts
            Ledger.Add({A(1)})
            Ledger.Add({">" & A(2), Amt(A(3)), Amt(A(4))})
        Next
        Ledger.Add({"Grand Total", 60000.0, 60000.0})
        Import("Opt2", Workbook("Master2.xls", Master.ToArray()), Workbook("Ledger2.xls", Ledger.ToArray()), DayBook())
        AssertMasters(False)
        AssertDayBook()
    End Sub

    <Fact>
    Public Sub Opt3SpacedBoldMasterAndIndentedLedgerMakeNestedGroupsWithTheDayBook()
        Dim Master As New List(Of Object()) From {New Object() {"Trial Balance"}, New Object() {"Account Head", "Debit", "Credit"}, New Object() {}}
        ' Levels 0 and 1 are bold, and every row is indented by t(0)+1 spaces: "Current Assets"
        ' gets one space, "Cash-in-hand" two and "Cash" three, without bold.
        Master.AddRange(Tree().Select(Function(t) New Object() {If(t(0) < 2, "*", "") & New String(" "c, t(0) + 1) & t(1), t(2), t(3)}))
        ' A bold top group followed directly by a two-space account gives an account held directly
        ' by a top group.
        Master.AddRange({New Object() {"* Fixed Assets"}, New Object() {"  Furniture", 5000.0}})
        ' The debit total of 65000 is the tree's 60000 plus 5000 for the extra account.
        Master.Add({"Grand Total", 65000.0, 60000.0})
        Dim Ledger As New List(Of Object()) From {New Object() {"Account Head", "Debit", "Credit"}}
        For Each A In Accounts
            Ledger.Add({A(1)})
            Ledger.Add({">" & A(2), Amt(A(3)), Amt(A(4))})
        Next
        ' The ledger repeats that group and account so that the account gets imported.
        Ledger.AddRange({New Object() {"Fixed Assets"}, New Object() {">Furniture", 5000.0}})
        Import("Opt3", Workbook("Master3.xls", Master.ToArray()), Workbook("Ledger3.xls", Ledger.ToArray()), DayBook())
        ' Parents are checked only here, because this layout produces nested groups.
        AssertMasters(True)
        AssertDayBook()
        ' A top-level group that holds an account directly stays without a parent.
        Assert.Equal("", Company.Rows("Select Parent from Maacct2 Where Code='T01' and Name='Fixed Assets'").Rows(0)(0) & "")
    End Sub

    <Fact>
    Public Sub OddMasterLayoutsImportAndAMasterThatWillNotOpenKeepsTheData()
        ' Opt1 with its "Group Name" header on row 2.
        Dim Master As New List(Of Object()) From {New Object() {Nothing, "M/s Test Company"}, New Object() {Nothing, "Group Name", "Debit", "Credit"}}
        ' The columns match the first Opt1 test but there are no blank rows, so the header sits on
        ' row 2.
        Master.AddRange(Tree().Select(Function(t) New Object() {Nothing, t(1), t(2), t(3), Nothing, Nothing, Nothing, Nothing, CDbl(t(0) + 1)}))
        Dim Ledger As New List(Of Object()) From {New Object() {Nothing, "Account Head", "Debit", "Credit"}}
        Ledger.AddRange(Accounts.Select(Function(a) New Object() {Nothing, a(2)}))
        ' An empty day book path imports only the masters.
        Import("Opt1", Workbook("Master1Top.xls", Master.ToArray()), Workbook("Ledger1Top.xls", Ledger.ToArray()), "")
        AssertMasters(False)
        ' Opt2 with an account at indent level 11.
        Master = New List(Of Object())
        For R = 1 To 12 : Master.Add({"Trial Balance"}) : Next
        Master.AddRange(Tree().Select(Function(t) New Object() {New String(">"c, t(0)) & t(1), t(2), t(3)}))
        ' The extra account at indent 11 is not in the ledger, and AssertMasters does not look at
        ' it.
        Master.Add({New String(">"c, 11) & "Deep Ledger", 1.0})
        Ledger = New List(Of Object())
        For R = 1 To 13 : Ledger.Add({"Ledger"}) : Next
        For Each A In Accounts
            Ledger.Add({A(1)})
            Ledger.Add({">" & A(2), Amt(A(3)), Amt(A(4))})
        Next
        Import("Opt2", Workbook("Master2Deep.xls", Master.ToArray()), Workbook("Ledger2Deep.xls", Ledger.ToArray()), "")
        AssertMasters(False)
        ' Opt3 beginning with an indented row, with an empty row, a group indented by twelve spaces,
        ' and a top-level account row; a group of the same name is held by another company.
        Master = New List(Of Object()) From {New Object() {"Trial Balance"}, New Object() {"Account Head", "Debit", "Credit"}, New Object() {}, New Object() {"  Suspense", 100.0}}
        Master.AddRange(Tree().Select(Function(t) New Object() {If(t(0) < 2, "*", "") & New String(" "c, t(0) + 1) & t(1), t(2), t(3)}))
        ' An empty row comes first, then a bold group indented by twelve spaces, then its account
        ' one space deeper.
        Master.AddRange({New Object() {}, New Object() {"*" & New String(" "c, 12) & "Deep Group"}, New Object() {New String(" "c, 13) & "Deep Ledger", 1.0}})
        ' Both totals come to 60101: 60000 + 100 + 1 on the debit side against 60000 + 101 on the
        ' credit side.
        Master.AddRange({New Object() {"Difference in Opening Balances", Nothing, 101.0}, New Object() {"Grand Total", 60101.0, 60101.0}})
        Ledger = New List(Of Object()) From {New Object() {"Account Head", "Debit", "Credit"}}
        For Each A In Accounts
            Ledger.Add({A(1)})
            Ledger.Add({">" & A(2), Amt(A(3)), Amt(A(4))})
        Next
        Ledger.AddRange({New Object() {"Deep Group"}, New Object() {">Deep Ledger", 1.0}})
        Dim LedgerPath = Workbook("Ledger3Odd.xls", Ledger.ToArray())
        ' Prepare and Press are called separately so that another company's group can be inserted
        ' between them.
        Company.Prepare()
        ' This group shares a name with one of the masters but belongs to company T02, at position
        ' 99; AssertMasters reads only Code='T01'.
        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ('Sundry Debtors',99,'T02')", CnnSQL)
        Try
            Press("Opt3", Workbook("Master3Odd.xls", Master.ToArray()), LedgerPath, "")
        Finally
            ' The Finally removes the T02 row even if the import throws, so later tests never see
            ' it.
            ExecuteSQL("Delete from Maacct2 Where Code='T02'", CnnSQL)
        End Try
        AssertMasters(True)
        ' The account indented thirteen spaces belongs to the group indented twelve spaces just
        ' above it.
        Assert.Equal("Deep Group", Company.Rows("Select g.Name from Maacct_T01 m, Maacct2 g Where g.Code='T01' and g.Pos=m.Pos and m.Name='Deep Ledger'").Rows(0)(0))
        ' A master that will not open leaves what the company holds.
        For Each Opt In {"Opt1", "Opt2", "Opt3"}
            Dim Frm = Screen.Open("02")
            Try
                Member(Frm, Opt).Checked = True
                ' No test creates this path in the temp folder, so opening the master fails.
                Member(Frm, "TxtMaster").Text = IO.Path.Combine(IO.Path.GetTempPath(), "FVNoSuchMaster.xls")
                Member(Frm, "TxtPath").Text = LedgerPath
                ' Any exception counts here: the click is expected to fail rather than to show a
                ' message.
                Assert.ThrowsAny(Of Exception)(Sub() Member(Frm, "CmdOk").PerformClick())
            Finally
                Frm.Dispose()
            End Try
            ' Six is the count of accounts that the Opt3 import above left, since its ledger lists
            ' six accounts; a failed open keeps them under every option.
            Assert.Equal(6, Company.Rows("Select * from Maacct_T01").Rows.Count)
        Next
    End Sub

    <Fact>
    Public Sub DayBookWithADateOutsideTheYearIsRefused()
        ' The extra journal dated 2 April 2024 falls after the year end of 31 March 2024 that
        ' Prepare sets; the replies are OK and then Yes.
        Import("Opt1", "", "", DayBook(New Object() {#4/2/2024#, "Journal", "J2", "Rent", 100.0}), "OK", "Yes")
        Assert.Contains("Please Select Correct Day Book for Corrent Finincial Year...", Shown)
        ' No voucher lines remain, even though the other vouchers fall within the year.
        Assert.Equal(0, Company.Rows("Select * from Trvchr_T01").Rows.Count)
    End Sub
End Class
