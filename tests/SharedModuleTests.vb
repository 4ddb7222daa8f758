''' <summary>
''' Exercises shared-module routines against the company database that Company.Prepare sets up:
''' saving a city, summing accounts by key, reporting a failed backup, loading company info, and
''' copying a company's rows under a new code. Each test seeds its own rows for code T01 and deletes
''' them again, some in a Finally, so a rerun starts from the same state. The backup test reads the
''' message boxes it raises through Screen's Reply and Shown.
''' </summary>
Public Class SharedModuleTests

    <Fact>
    Public Sub CitySavedTwiceIsStoredOnce()
        Company.Prepare()
        ' Clears any VELLORE row left by an earlier run, so the count below reflects only the two
        ' saves made here.
        ExecuteSQL("DELETE FROM M_Misc WHERE T_Type='CITY' AND M_Desc='VELLORE'")
        SaveNewCity("VELLORE", "")
        SaveNewCity("VELLORE", "")
        ' If the second save added a duplicate instead of finding the first row, the count would
        ' be 2.
        Assert.Equal(1, Company.Rows("SELECT M_F1 FROM M_Misc WHERE T_Type='CITY' AND M_Desc='VELLORE'").Rows.Count)
        ExecuteSQL("DELETE FROM M_Misc WHERE T_Type='CITY' AND M_Desc='VELLORE'")
    End Sub

    <Fact>
    Public Sub AccountSumTakesTheCreditOfTheAccountWithTheKeyItself()
        Company.Prepare()
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='U_Account' and xtype='U') CREATE TABLE U_Account ([code] [nvarchar] (20) NULL)")
        For Each Col In {"A_Group [float]", "A_Key [nvarchar] (100)", "A_Merge [float]", "A_Type [nvarchar] (20)", "T_type [nvarchar] (20)", "A_Deb [float]", "A_Bal [float]"}
            ExecuteSQL("ALTER TABLE U_Account ADD " & Col & " NULL")
        Next
        ExecuteSQL("DELETE FROM U_Account WHERE code='T01'")
        ' Two rows share key 05.02, one debit (A_Deb=1, 100) and one credit (A_Deb=0, 30); a third
        ' row sits under the child key 05.02.1.
        ExecuteSQL("INSERT INTO U_Account (code,A_Group,A_Key,A_Merge,A_Type,T_type,A_Deb,A_Bal) VALUES ('T01',0,'05.02',0,'Assets','ACCOUNT',1,100)")
        ExecuteSQL("INSERT INTO U_Account (code,A_Group,A_Key,A_Merge,A_Type,T_type,A_Deb,A_Bal) VALUES ('T01',0,'05.02',0,'Assets','ACCOUNT',0,30)")
        ExecuteSQL("INSERT INTO U_Account (code,A_Group,A_Key,A_Merge,A_Type,T_type,A_Deb,A_Bal) VALUES ('T01',0,'05.02.1',0,'Assets','ACCOUNT',1,10)")
        ' The expected 80 matches 100 + 10 − 30: both debit rows, including the child key, are
        ' added and the credit row of 05.02 itself is subtracted.
        Assert.Equal(80.0, Sum_Of_Account_ACC("05.02", "Assets", "A_Bal"))
        ExecuteSQL("DELETE FROM U_Account WHERE code='T01'")
    End Sub

    <Fact>
    Public Sub BackupTheServerRefusesIsReported()
        Company.Prepare()
        GLDbName = "JALRIVIA_Audit"
        Dim Ini = IO.Path.Combine(Application.StartupPath, "Backup.ini")
        Dim Folder = IO.Path.Combine(IO.Directory.GetParent(Application.StartupPath).FullName, "JALRIVIABackUP")
        ' Writes a backup settings file beside the program; the backup folder beside the program's
        ' parent folder is removed in the Finally.
        IO.File.WriteAllText(Ini, "[Backup]" & vbCrLf & "FileNo=1" & vbCrLf)
        Try
            Shown.Clear()
            ' With no answers queued, this only starts the dialog timer, so each box GetDBBkUP
            ' shows is closed with OK and its text is added to Shown.
            Reply()
            GetDBBkUP()
            Assert.Contains(Shown, Function(s) s.EndsWith("Error in Backup."))
        Finally
            IO.File.Delete(Ini)
            If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub CompanyInfoTakesAStatusWithoutItsSecondField()
        Company.Prepare()
        ExecuteSQL("Delete from U_Ass_Year Where Code='T01'")
        ' Ass_From is given month first ('04/01/2023'); the status row below holds only M_Desc.
        ExecuteSQL("Insert Into U_Ass_Year (T_Type,Code,C_ID,Ass_From,Ass_To,Ass_Yr,Ass_Status) Values ('ASS_YEAR','T01',901,'04/01/2023','03/31/2024','2024-25','Trust')")
        ExecuteSQL("DELETE FROM M_Misc WHERE M_Desc='Trust'")
        ExecuteSQL("INSERT INTO M_Misc (T_Type,M_Desc) VALUES ('STATUS','Trust')")
        Try
            Dim Info As New ClsInfo
            ' Both values are checked in one string: the start date must read day first as
            ' 01-04-2023, and the empty part after the bar is C_Status1, taken from a status row
            ' with no second field.
            Assert.Equal("01-04-2023|", Info.GLST_Date & "|" & Info.C_Status1)
        Finally
            ExecuteSQL("DELETE FROM M_Misc WHERE M_Desc='Trust'")
            ExecuteSQL("Delete from U_Ass_Year Where Code='T01'")
        End Try
    End Sub

    <Fact>
    Public Sub CompanyDataTakenUnderANewCodeKeepsItsTextAndDecimals()
        Company.Prepare()
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='U_Stock' and xtype='U') CREATE TABLE U_Stock ([ID] [int] IDENTITY (1, 1) NOT NULL, [code] [nvarchar] (20) NULL, [S_Name] [nvarchar] (100) NULL, [S_Rate] [decimal] (12, 2) NULL)")
        ExecuteSQL("DELETE FROM U_Stock WHERE code LIKE 'T01%'")
        ExecuteSQL("INSERT INTO U_Stock (code,S_Name,S_Rate) VALUES ('T01','Bolts for T01 line',12.5)")
        ' The exported database is a second connection to the same server here.
        cnnExport.ConnectionString = "Driver={SQL Server};server=" & GLSvrName & ";database=" & GLDbName & ";uid=" & Trim(LoginNM) & ";pwd=" & Trim(LoginPwd)
        cnnExport.Open()
        Try
            Gl_Code = "T01"
            ' Copies the T01 rows of U_Stock under the new code T01A.
            Transfer_AllImport("U_Stock", False, "Y", "T01A")
            Dim Stock = Company.Rows("SELECT code, S_Name, S_Rate FROM U_Stock WHERE code <> 'T01' AND code LIKE 'T01%'")
            ' The filter leaves only the copied rows. 'T01' inside S_Name must survive unchanged,
            ' and Val turns the decimal(12,2) rate into 12.5 rather than 12.50.
            Assert.Equal({"T01A|Bolts for T01 line|12.5"}, Stock.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & "|" & r(1) & "|" & Val(r(2))))
        Finally
            cnnExport.Close()
            ExecuteSQL("DELETE FROM U_Stock WHERE code LIKE 'T01%'")
        End Try
    End Sub
End Class
