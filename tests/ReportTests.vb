Imports CrystalDecisions.CrystalReports.Engine

Public Class ReportTests

    ''' <summary>The year rows of two clients of the audit program, T01 and T02, with their firms.</summary>
    Private Sub AddYears(ByVal ParamArray Rows() As String)
        ExecuteSQL("DELETE FROM U_Ass_Year WHERE Code IN ('T01','T02')")
        ExecuteSQL("DELETE FROM U_Sing_Client WHERE S_Ass_id IN (9901,9902)")
        For Each Row In Rows
            ExecuteSQL("INSERT INTO U_Ass_Year (T_Type,Code,Ass_Id,Ass_From,Ass_To,Ass_Place,Ass_Firm,Ass_By,Ass_F2_3) VALUES ('ASS_YEAR'," & Row & ")")
        Next
    End Sub

    <Fact>
    Public Sub FooterOfAClientWithoutFirmShowsNoRegistrationNumberOfTheClientBefore()
        Company.Prepare()
        ' The firm's registration number, a field of the audit program's firm table.
        ExecuteSQL("ALTER TABLE U_CA_Firm ADD Cf_Reg_No nvarchar(50)")
        ExecuteSQL("DELETE FROM U_CA_Firm WHERE CF_Id IN (9901,9902)")
        ExecuteSQL("INSERT INTO U_CA_Firm (T_Type,Code,CF_Id,CF_Name,CF_Status,Cf_Reg_No) VALUES ('CA_FIRM','T01',9901,'Rao & Co','2','004512S')")
        AddYears("'T01','9901','2023-04-01','2024-03-31','Chennai','9901','1',''", "'T02','9902','2023-04-01','2024-03-31','Madurai','9902','1',''")
        Report = New ReportDocument
        Try
            FillSubReport_Footer("Rpt_Footer.rpt", "31-03-2024")
            Assert.Equal("Rao & Co|004512S", dTable_F.Rows(0)("F43") & "|" & dTable_F.Rows(0)("F53"))
            GlCode = "T02"
            FillSubReport_Footer("Rpt_Footer.rpt", "31-03-2024")
            Assert.Equal("Madurai||", dTable_F.Rows(0)("F41") & "|" & dTable_F.Rows(0)("F43") & "|" & dTable_F.Rows(0)("F53"))
        Finally
            GlCode = Company.Code
            AddYears()
        End Try
    End Sub

    <Fact>
    Public Sub TwoSignatoryFooterKeepsTheFirstNameWholeAfterTheSignedForLine()
        Company.Prepare()
        AddYears("'T01','9901','2023-04-01','2024-03-31','Chennai','0','0','Sign_1'")
        ExecuteSQL("INSERT INTO U_Sing_Client (T_Type,Code,S_Id,S_Client,S_Desg,S_Ass_id) VALUES ('SING','T01',1,'Ramesh Kumar','Director',9901)")
        ExecuteSQL("INSERT INTO U_Sing_Client (T_Type,Code,S_Id,S_Client,S_Desg,S_Ass_id) VALUES ('SING','T01',2,'Suresh','Director',9901)")
        Report = New ReportDocument
        GLPrnSD = "For Anand Textiles"
        Try
            FillSubReport_Footer2("Rpt_Footer2.rpt", "2", "31-03-2024")
            ' The second name starts 32 columns after the first, whatever the line above them.
            Assert.Equal(" \par For Anand Textiles\par \par  Ramesh Kumar" & Space(20) & "Suresh", dTable_F2.Rows(0)("F43"))
        Finally
            GLPrnSD = Nothing
            AddYears()
        End Try
    End Sub

    <Fact>
    Public Sub ChildrenOfARepairedGroupGetKeysOfTheirOwnAndSubgroupsMoveWithTheirLedgers()
        Company.Prepare()
        ' The audit program's account tree (U_Account), which the import's schema doesn't make.
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='U_Account' and xtype='U') CREATE TABLE U_Account ([code] [nvarchar] (20) NULL)")
        For Each Col In {"T_Type [nvarchar] (20)", "A_Id [float]", "A_Name [nvarchar] (100)", "A_Key [nvarchar] (100)", "A_pKey [nvarchar] (100)", "A_Type [nvarchar] (20)", "A_Group [bit]", "A_Order [float]", "A_Repair [bit]", "A_Merge [bit]"}
            ExecuteSQL("ALTER TABLE U_Account ADD " & Col)
        Next
        ExecuteSQL("DELETE FROM U_Account WHERE code='T01'")
        ' Group 1.0 is the new parent and its first slot 1.0.0 is a group's; the old group 1.5
        ' has two ledgers and a subgroup with a ledger of its own.
        For Each Row In {"11,'Stock','1.0.0','1.0',1", "12,'Cash','1.5.0','1.5',0", "13,'Bank','1.5.1','1.5',0", "14,'Loans','1.5.2','1.5',1", "15,'Staff Loan','1.5.2.0','1.5.2',0"}
            ExecuteSQL("INSERT INTO U_Account (code,T_Type,A_Type,A_Order,A_Repair,A_Merge,A_Id,A_Name,A_Key,A_pKey,A_Group) VALUES ('T01','ACCOUNT','Assets',1,0,0," & Row & ")")
        Next

        Dim Repair = GetType(mdAnnReport).GetMethod("Repair_Child", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Repair.Invoke(Nothing, New Object() {"2", "1.5", "Assets", 0.0, "1.0"})

        ' The children take the free slots in the order they are read; the subgroup's ledger follows it.
        Dim Rows = Company.Rows("SELECT A_Name, A_Key, A_pKey FROM U_Account WHERE code='T01' AND A_Id > 11").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r(0)), Function(r) r(1) & "|" & r(2))
        Assert.Equal({"1.0.1|1.0", "1.0.2|1.0", "1.0.3|1.0"}, {Rows("Cash"), Rows("Bank"), Rows("Loans")}.OrderBy(Function(k) k))
        Assert.Equal(Split(Rows("Loans"), "|")(0) & ".0|" & Split(Rows("Loans"), "|")(0), Rows("Staff Loan"))
    End Sub
End Class
