''' <summary>
''' Drives the Tally and annexure paths end to end: it writes XML exports to files, runs the import
''' screen or VallavexImport, and reads back the rows left in Trvchr, Maacct, Maacct2, U_Tally and
''' the annexure subreport's table. Screen.Open sets the import type and shows the form, Member
''' fills its private text boxes, and Reply answers the confirmation before CmdOk is clicked. The
''' shared Masters export supplies the groups and ledgers that every Tally test resolves names
''' against.
''' </summary>
Public Class TallyAndAnnexureTests

    ' A Tally master export: groups and ledgers, each in its own TALLYMESSAGE.
    Private Const Masters As String = "<ENVELOPE>
 <HEADER>
  <TALLYREQUEST>Import Data</TALLYREQUEST>
 </HEADER>
 <BODY>
  <IMPORTDATA>
   <REQUESTDESC>
    <REPORTNAME>All Masters</REPORTNAME>
   </REQUESTDESC>
   <REQUESTDATA>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <GROUP NAME=""Sundry Debtors"" RESERVEDNAME=""Sundry Debtors"">
      <PARENT>Current Assets</PARENT>
     </GROUP>
    </TALLYMESSAGE>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <GROUP NAME=""Indirect Expenses"" RESERVEDNAME=""Indirect Expenses"">
      <PARENT/>
     </GROUP>
    </TALLYMESSAGE>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <LEDGER NAME=""Ravi &amp; Co"" RESERVEDNAME="""">
      <PARENT>Sundry Debtors</PARENT>
      <OPENINGBALANCE>-5000.00</OPENINGBALANCE>
     </LEDGER>
    </TALLYMESSAGE>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <LEDGER NAME=""Rent"" RESERVEDNAME="""">
      <PARENT>Indirect Expenses</PARENT>
      <OPENINGBALANCE>1200.00</OPENINGBALANCE>
     </LEDGER>
    </TALLYMESSAGE>
   </REQUESTDATA>
  </IMPORTDATA>
 </BODY>
</ENVELOPE>"

    Private Function WriteFile(ByVal name As String, ByVal text As String) As String
        ' Always the same file name in the temp folder, so each call overwrites the last test's
        ' file; the full path is returned.
        Dim Path = IO.Path.Combine(IO.Path.GetTempPath(), name)
        IO.File.WriteAllText(Path, text)
        Return Path
    End Function

    <Fact>
    Public Sub TallyDayBookGoesIntoTrvchrWithAccountsOfTheMasters()
        Company.Prepare()
        ' The day book is read from DB.xml beside the program; TxtPath1 only asks for it.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "DB.xml"), "<ENVELOPE>
 <BODY>
  <IMPORTDATA>
   <REQUESTDATA>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <VOUCHER VCHTYPE=""Sales"" ACTION=""Create"">
      <DATE>20230405</DATE>
      <NARRATION>Bill 7</NARRATION>
      <VOUCHERTYPENAME>Sales</VOUCHERTYPENAME>
      <VOUCHERNUMBER>S-7</VOUCHERNUMBER>
      <LEDGERENTRIES.LIST>
       <LEDGERNAME>Ravi &amp; Co</LEDGERNAME>
       <AMOUNT>-2500.00</AMOUNT>
       <BILLALLOCATIONS.LIST>
        <NAME>7</NAME>
        <AMOUNT>-2500.00</AMOUNT>
       </BILLALLOCATIONS.LIST>
      </LEDGERENTRIES.LIST>
      <LEDGERENTRIES.LIST>
       <LEDGERNAME>Rent</LEDGERNAME>
       <AMOUNT>2500.00</AMOUNT>
      </LEDGERENTRIES.LIST>
     </VOUCHER>
    </TALLYMESSAGE>
   </REQUESTDATA>
  </IMPORTDATA>
 </BODY>
</ENVELOPE>")
        ' Import type 02 is set before the form is created.
        Dim frm = Screen.Open("02")
        Try
            ' "T" is the value StartTests expects the Tally button to store.
            frm.FImpTy = "T"
            Member(frm, "TxtMaster").Text = WriteFile("Masters.xml", Masters)
            Member(frm, "TxtPath1").Text = "DB.xml"
            ' Yes answers the import's confirmation; any later box gets OK.
            Reply("Yes")
            Member(frm, "CmdOk").PerformClick()
            Assert.Contains(Shown, Function(s) s.StartsWith("Data Imported successfully."))

            ' Each entry with its account (GetAccID) and the POS of the account's Tally group.
            Dim Vch = Company.Rows("SELECT t.name, t.amount, t.vno, t.OrgVno, t.V_Type, t.u_desc2, g.name, t.date1 FROM Trvchr t INNER JOIN Maacct m ON t.accountid = cast(m.m_id as varchar(10)) AND m.code = t.code AND m.name = t.name INNER JOIN Maacct2 g ON g.pos = t.pos AND g.code = t.code WHERE t.code = 'T01' ORDER BY t.m_id").Rows.Cast(Of DataRow)()
            ' Signs are flipped, so Tally's −2500 for Ravi & Co becomes 2500. vno is renumbered to
            ' 1 while OrgVno keeps S-7, u_desc2 holds the narration, and &amp; arrives decoded.
            Assert.Equal({"Ravi & Co|2500|1|S-7|Sales|Bill 7|Sundry Debtors", "Rent|-2500|1|S-7|Sales|Bill 7|Indirect Expenses"}, Vch.Select(Function(r) String.Join("|", r.ItemArray.Take(7))))
            ' The Tally date 20230405 must come out as 5 Apr 2023 on both entries.
            Assert.All(Vch, Sub(r) Assert.Equal(#4/5/2023#, r(7)))
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TallyMasterXmlPutsTheLedgersUnderTheTrialBalanceGroups()
        Company.Prepare()
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='U_Tally' and xtype='U') CREATE TABLE U_Tally ([code] [nvarchar] (20) NULL, [ID1] [float] NULL, [Id2] [float] NULL, [ID3] [float] NULL, [T_Type] [nvarchar] (20) NULL, [T_Name] [nvarchar] (100) NULL, [T_name_type] [float] NULL, [T_prebal_dr] [float] NULL, [T_prebal_cr] [float] NULL, [T_bal_dr] [float] NULL, [T_bal_cr] [float] NULL)")
        ExecuteSQL("DELETE FROM U_Tally WHERE code='T01'")
        Dim Trial = WriteFile("Trial.xml", "<ENVELOPE>
 <DSPACCNAME><DSPDISPNAME>Sundry Debtors</DSPDISPNAME></DSPACCNAME>
 <DSPACCINFO><DSPCLDRAMT><DSPCLDRAMTA>-5000.00</DSPCLDRAMTA></DSPCLDRAMT><DSPCLCRAMT><DSPCLCRAMTA></DSPCLCRAMTA></DSPCLCRAMT></DSPACCINFO>
 <DSPACCNAME><DSPDISPNAME>Indirect Expenses</DSPDISPNAME></DSPACCNAME>
 <DSPACCINFO><DSPCLDRAMT><DSPCLDRAMTA></DSPCLDRAMTA></DSPCLDRAMT><DSPCLCRAMT><DSPCLCRAMTA>1200.00</DSPCLCRAMTA></DSPCLCRAMT></DSPACCINFO>
</ENVELOPE>")
        ' Reads the master export for the tree and the trial-balance export for the amounts into
        ' U_Tally.
        Call New VallavexImport().Import_Tally(WriteFile("Masters.xml", Masters), Trial)

        ' Links each ledger (T_name_type 0) to its parent group through Id2 = ID1.
        Dim Led = Company.Rows("SELECT c.T_Name, p.T_Name as grp, c.T_bal_dr, c.T_bal_cr FROM U_Tally c INNER JOIN U_Tally p ON p.ID1 = c.Id2 AND p.code = c.code WHERE c.code = 'T01' AND c.T_name_type = 0 ORDER BY c.ID1")
        ' Ravi & Co ends with 5000 on the debit side and Rent with 1200 on the credit side, both
        ' without a sign.
        Assert.Equal({"Ravi & Co|Sundry Debtors|5000|0", "Rent|Indirect Expenses|0|1200"}, Led.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    <Fact>
    Public Sub AnnexureTableHoldsTheFixedAssetsAndTheirPurchasesForTheSubReport()
        Company.Prepare()
        ' Tables of the audit program that FillReport reads and the import's Create_Tables doesn't make.
        For Each Ddl In {"U_fassets_IT ([code] [nvarchar] (20) NULL, [t_type] [nvarchar] (5) NULL, [p_sno] [float] NULL, [f_name] [nvarchar] (100) NULL, [descrptn] [nvarchar] (100) NULL, [f_opbal] [float] NULL, [f_PUR1] [float] NULL, [f_PUR2] [float] NULL, [f_sales] [float] NULL, [f_dep] [float] NULL, [f_clbal] [float] NULL, [f_deprate] [float] NULL)",
                         "U_Account ([code] [nvarchar] (20) NULL)", "U_Ann_Remark ([Code] [nvarchar] (20) NULL, [A_type] [nvarchar] (20) NULL, [A_Rem] [ntext] NULL)",
                         "U_A3CD ([Code] [nvarchar] (20) NULL, [S_no] [float] NULL, [sch] [nvarchar] (10) NULL)", "U_Ann_Heading ([Code] [nvarchar] (20) NULL, [CD_SNO] [float] NULL, [A_type] [nvarchar] (20) NULL)"}
            ' The first word of each definition is the table name, e.g. U_A3CD, which the
            ' existence check needs.
            ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='" & Split(Ddl, " ")(0) & "' and xtype='U') CREATE TABLE " & Ddl)
        Next
        ExecuteSQL("DELETE FROM U_fassets_IT WHERE code='T01'")
        ExecuteSQL("DELETE FROM U_JALRIVIAGeneral WHERE code='T01'")
        ' The settings row a company of the audit program has (no footer, depreciation not rounded).
        ExecuteSQL("ALTER TABLE U_Setting ADD S_ANNFooter bit")
        ExecuteSQL("ALTER TABLE U_Setting ADD RoDepFixAnn bit")
        ExecuteSQL("DELETE FROM U_Setting WHERE code='T01'")
        ExecuteSQL("INSERT INTO U_Setting (Code,S_ANNFooter,RoDepFixAnn) VALUES ('T01',0,0)")
        ' Values go in column order. The closing 127500 equals the opening 100000 plus the
        ' purchase 50000 minus depreciation 22500.
        ExecuteSQL("INSERT INTO U_fassets_IT VALUES ('T01','I',1,'Plant & Machinery','Block 15%',100000,50000,0,0,22500,127500,15)")
        ' A single purchase (Lathe, 50000) in the same fixed-asset group 'I'.
        ExecuteSQL("INSERT INTO U_JALRIVIAGeneral (T_Type,Code,G_Type,G_Text1,G_Text3,G_Date1,G_Date2,G_Num1) VALUES ('FIX_ASSETS','T01','I','Lathe','P','2023-06-01','1900-01-01',50000)")

        ' Fills annp.rpt and its fixed-asset subreport; the subreport's table is then read through
        ' Report.
        SetSubReport("annp.rpt", "Rpt_FixAssets_IT.rpt", 0, "ANN_IT", New Form With {.Text = "Annexure"}, "DetailSection3")

        Dim Rows = CType(Report.OpenSubreport("Rpt_FixAssets_IT_Sub.rpt").DataSource, DataTable).Rows.Cast(Of DataRow)()
        ' Each row fills only one of N7 and N1, so joining them shows that row's amount: 127500 on
        ' the asset row and 50000 on the purchase row.
        Assert.Equal({"ANN_IT|Plant & Machinery|Block 15%|127500", "ANN_IT_SUB||Lathe|50000"}, Rows.Select(Function(r) r("F100") & "|" & r("F1") & "|" & r("F10") & "|" & r("N7") & r("N1")))
    End Sub

    <Fact>
    Public Sub TallyXmlImportClearsTheVouchersOfAnEarlierImport()
        Company.Prepare()
        ' A voucher left over from an earlier import, which the import must remove.
        ExecuteSQL("Insert Into Trvchr_T01 (M_id,Code,Name,Amount,Type,Date1,Vno) VALUES (1,'T01','Old Account',100,1,'01-Apr-2023',1)", CnnSQL)
        Dim frm = Screen.Open("02")
        Try
            frm.FImpTy = "T"
            Member(frm, "TxtMaster").Text = WriteFile("Masters.xml", Masters)
            Reply("Yes")
            Member(frm, "CmdOk").PerformClick()
            Assert.Contains(Shown, Function(s) s.StartsWith("Data Imported successfully."))
            ' No day book is given here, so after the import no T01 vouchers remain.
            Assert.Empty(Company.Rows("Select Name from Trvchr_T01 Where Code='T01'").Rows)
            ' The summary row must read 0, not count the old voucher.
            Assert.Equal("0", Company.Rows("Select Total from AccSmry Where Code='T01' and Name='Total Vouchers'").Rows(0)(0).ToString())
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TallyMasterAndOpeningTrialBalanceGiveTheLedgersTheirGroupsAndSignedBalances()
        Company.Prepare()
        ' A group line without RESERVEDNAME, and an opening trial balance with a debit and a credit.
        Dim Master = WriteFile("Masters.xml", Masters.Replace("<GROUP NAME=""Indirect Expenses"" RESERVEDNAME=""Indirect Expenses"">", "<GROUP NAME=""Indirect Expenses"">"))
        Dim Opening = WriteFile("Opening.xml", "<ENVELOPE>
 <DSPACCNAME><DSPDISPNAME>Ravi &amp; Co</DSPDISPNAME></DSPACCNAME>
 <DSPACCINFO><DSPOPDRAMT><DSPOPDRAMTA>-5000.00</DSPOPDRAMTA></DSPOPDRAMT><DSPOPCRAMT><DSPOPCRAMTA></DSPOPCRAMTA></DSPOPCRAMT></DSPACCINFO>
 <DSPACCNAME><DSPDISPNAME>Rent</DSPDISPNAME></DSPACCNAME>
 <DSPACCINFO><DSPOPDRAMT><DSPOPDRAMTA></DSPOPDRAMTA></DSPOPDRAMT><DSPOPCRAMT><DSPOPCRAMTA>1200.00</DSPOPCRAMTA></DSPOPCRAMT></DSPACCINFO>
</ENVELOPE>")
        Dim frm = Screen.Open("02")
        Try
            frm.FImpTy = "T"
            Member(frm, "TxtMaster").Text = Master
            ' The opening trial balance is given through TxtPath.
            Member(frm, "TxtPath").Text = Opening
            Reply("Yes")
            Member(frm, "CmdOk").PerformClick()

            ' Debit balances positive, credit balances negative, as the other imports keep them.
            Dim Led = Company.Rows("SELECT m.name, m.amount, g.name FROM Maacct m INNER JOIN Maacct2 g ON g.pos = m.pos AND g.code = m.code WHERE m.code = 'T01' ORDER BY m.m_id")
            ' Ravi & Co's opening debit, written as −5000.00, becomes 5000, and Rent's credit of
            ' 1200.00 becomes −1200.
            Assert.Equal({"Ravi & Co|5000|Sundry Debtors", "Rent|-1200|Indirect Expenses"}, Led.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)))
        Finally
            frm.Dispose()
        End Try
    End Sub
End Class
