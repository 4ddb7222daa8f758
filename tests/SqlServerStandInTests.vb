''' <summary>
''' The SQL Server stand-in (stubs/SqlServer) through the program's own code: Create_Tables, and
''' the finishing Update_ClosingBalance and Create_DateWiseCashBankAc_New on rows inserted here.
''' </summary>
Public Class SqlServerStandInTests
    ''' <summary>
    ''' Company code for every row these tests write and for the per-company tables Maacct_T07 and
    ''' Trvchr_T07. Several inserts spell 'T07' and those table names out literally, so changing
    ''' this constant means changing them too.
    ''' </summary>
    Private Const Code As String = "T07"

    Private Shared Sub Connect()
        ' Opens CnnSQL only when it is not already open, so either test can run first. The company
        ' code and year are then set before any program routine is called.
        If CnnSQL.State <> ConnectionState.Open Then Call New ClsDBA().SQL_Connection()
        GlCode = Code
        GLAss_Yr = "2024-25"
    End Sub

    Private Shared Function Value(ByVal Sql As String) As String
        ' Returns the first column of the first row as text. It throws when the query returns no
        ' rows.
        Return Company.Rows(Sql).Rows(0)(0).ToString()
    End Function

    <Fact>
    Public Sub CreateTablesMakesEveryTableAndASecondRunChangesNothing()
        Connect()
        ' Drops both per-company tables so Create_Tables has to make them again.
        ExecuteSQL("Drop Table Maacct_" & Code, CnnSQL)
        ExecuteSQL("Drop Table Trvchr_" & Code, CnnSQL)
        Call New ClsDBA().Create_Tables()
        Dim Names = {"Eleminate", "AccSmry", "M_Ann_Heading", "U_Misc", "M_Misc", "U_Company", "U_Ass_Year", "M_Syctrl", "U_Sing_Client", "U_CA_Partner", "U_CA_Firm", "U_Setting", "U_Permissions", "U_UserDetails", "maacct2", "maacct", "setup", "trvchr", "Holidays", "ProcessTable", "maacct22", "VoucherTypeLink", "AccDateWiseDetail", "U_JALRIVIAGeneral", "U_GSTR2", "ProcessRSF", "TallyData", "CentPlantData", "CentPlantProcess", "CentPlantPurData", "CentPlantSaleData", "trvchr_" & Code, "Maacct_" & Code}
        ' Checks that the name list really holds 33 entries, so the count query below compares
        ' like with like.
        Assert.Equal(33, Names.Length)
        ' The count reaches 33 only if every listed table exists.
        Assert.Equal("33", Value("Select count(*) from sysobjects where xtype='U' and name in ('" & String.Join("','", Names) & "')"))

        ' Columns are ordered by table and name so the snapshots before and after can be compared
        ' row by row.
        Dim ColumnsSql = "Select table_name, column_name, data_type from INFORMATION_SCHEMA.COLUMNS where table_schema='dbo' order by table_name, column_name"
        Dim Before = Company.Rows(ColumnsSql)
        ' This row is inserted between the two runs. It survives only if the second Create_Tables
        ' leaves existing tables alone rather than recreating them.
        ExecuteSQL("Insert Into Maacct_" & Code & " (M_Id,Name,Code,Amount) VALUES (1,'Kept','" & Code & "',5)", CnnSQL)
        Call New ClsDBA().Create_Tables()
        Dim After = Company.Rows(ColumnsSql)
        Assert.Equal(Before.Rows.Count, After.Rows.Count)
        For i = 0 To Before.Rows.Count - 1
            ' A second run must not add, drop or retype any column.
            Assert.Equal(String.Join("|", Before.Rows(i).ItemArray), String.Join("|", After.Rows(i).ItemArray))
        Next
        Assert.Equal("Kept", Value("Select Name from Maacct_" & Code))
    End Sub

    <Fact>
    Public Sub FinishingLeavesBalancesVoucherKindsAndDateWiseCashAndBankRows()
        Connect()
        ' Makes sure every table exists before the deletes; rows of other company codes are left
        ' untouched.
        Call New ClsDBA().Create_Tables()
        For Each Table In {"Maacct_" & Code, "Trvchr_" & Code, "Maacct2", "Maacct22", "VoucherTypeLink", "AccDateWiseDetail", "U_Misc"}
            ExecuteSQL("Delete from " & Table & " Where Code='" & Code & "'", CnnSQL)
        Next
        ' Group positions: POS 1 to 4 with their Type values.
        ExecuteSQL("Insert Into Maacct22 (Code,Name,Type,POS) VALUES ('T07','Cash-in-Hand','Cash',1),('T07','Bank Accounts','Bank Accounts',2),('T07','Sundry Debtors','Sundry Debtors',3),('T07','Sales Accounts','Sales',4)", CnnSQL)
        ' Ledger 5 'Unused' has POS 3, a zero amount and no vouchers.
        ExecuteSQL("Insert Into Maacct_T07 (M_Id,Name,POS,Code,Amount) VALUES (1,'Cash',1,'T07',1000),(2,'HDFC Bank',2,'T07',5000),(3,'Ravi Traders',3,'T07',-200),(4,'Sales',4,'T07',0),(5,'Unused',3,'T07',0)", CnnSQL)
        ' Maps each transaction voucher type (V_Tran) to its master type (V_Mstr).
        ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('T07','Receipt','Rcpt'),('T07','Sales','Sales'),('T07','Sales Order','SO-Entry')", CnnSQL)
        ' Voucher 3 is an order (removed); "ravi traders" and the new "New Party" test the names.
        Dim Lines = {"1,'Cash',500,'05-Apr-2023',1,'Rcpt'", "2,'ravi traders',-500,'05-Apr-2023',1,'Rcpt'", "3,'Ravi Traders',1200,'05-Apr-2023',2,'Sales'", "4,'Sales',-1200,'05-Apr-2023',2,'Sales'",
                     "5,'Ravi Traders',99,'06-Apr-2023',3,'SO-Entry'", "6,'Sales',-99,'06-Apr-2023',3,'SO-Entry'", "7,'HDFC Bank',300,'07-Apr-2023',4,'Rcpt'", "8,'New Party',-300,'07-Apr-2023',4,'Rcpt'",
                     "9,'Cash',50,'07-Apr-2023',5,'Rcpt'", "10,'Ravi Traders',-50,'07-Apr-2023',5,'Rcpt'"}
        ' The join adds code, type and RefDT to every line, giving
        ' (1,'Cash',500,'05-Apr-2023',1,'Rcpt','T07',1,NULL),(2,... as one multi-row insert.
        ExecuteSQL("INSERT INTO TRVCHR_T07 (m_id,name,amount,date1,vno,V_Type,code,type,RefDT) values (" & String.Join(",'T07',1,NULL),(", Lines) & ",'T07',1,NULL)", CnnSQL)

        Dim Frm As New FrmImportMaster_Ledger_Day
        Frm.Update_ClosingBalance()
        ' Voucher 3 (SO-Entry, a Sales Order) is gone. 'ravi traders' keeps its spelling but gets
        ' account 3, 'New Party' gets the new account 6, and VTypeMstr comes from VoucherTypeLink.
        Assert.Equal("1:Cash:1:Receipt 1:ravi traders:3:Receipt 2:Ravi Traders:3:Sales 2:Sales:4:Sales 4:HDFC Bank:2:Receipt 4:New Party:6:Receipt 5:Cash:1:Receipt 5:Ravi Traders:3:Receipt",
                     String.Join(" ", Company.Rows("Select vno, name, accountid, VTypeMstr from Trvchr_T07 order by m_id").Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray))))
        ' Amount1 is the opening amount plus the remaining entries: Cash 1000+500+50=1550; HDFC
        ' 5000+300=5300; Ravi −200−500+1200−50=450, without the removed 99; Sales −1200. PosType
        ' is the Maacct22 Type at the ledger's POS, so New Party, which has no POS, gets an empty
        ' value.
        Assert.Equal("1:1550:Cash 2:5300:Bank Accounts 3:450:Sundry Debtors 4:-1200:Sales 5:0:Sundry Debtors 6:-300:",
                     String.Join(" ", Company.Rows("Select M_id, Amount1, PosType from Maacct_T07 order by M_id").Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & Val(r(1)) & ":" & r(2).ToString())))

        Frm.Create_DateWiseCashBankAc_New()
        ' The zero-amount, unused ledger 5 has been removed.
        Assert.Equal("0", Value("Select count(*) from Maacct_T07 where M_id=5"))
        ' Only Cash and Bank get date-wise rows. 366 per account fits one row a day from 1 Apr
        ' 2023 to 31 Mar 2024. AmtDr holds only the debits: Cash 500+50=550, Bank 300.
        Assert.Equal("1:366:550 2:366:300", String.Join(" ", Company.Rows("Select AcID, count(*), sum(AmtDr) from AccDateWiseDetail where Code='T07' group by AcID order by AcID").Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray))))
        ' Each day opens at the previous day's close: 5 Apr 1000→1500, 6 Apr unchanged, 7 Apr
        ' 1500→1550, 8 Apr unchanged.
        Assert.Equal("1000:1500 1500:1500 1500:1550 1550:1550", String.Join(" ", Company.Rows("Select AmtOp, AmtClose from AccDateWiseDetail where Code='T07' and AcID=1 and Date1 between '05-Apr-2023' and '08-Apr-2023' order by Date1").Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray))))
        Assert.Equal("DATAIMP", Value("Select T_Type from U_Misc where Code='T07'"))
    End Sub
End Class
