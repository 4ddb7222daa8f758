''' <summary>
''' Checks two ways the program is entered. One drives the private startup handler with a licence
''' code, so that the code's M_Misc row and the company's year row fill the global company, type and
''' year values. The other clicks each import-method button on FrmDiffAccSoft and answers the
''' confirmation with No and then Yes.
''' </summary>
Public Class StartTests

    ''' <summary>Runs the program's start with an import code, as its first argument.</summary>
    Private Sub Start(ByVal code As String)
        ' Cleared first, so a rejected code is seen to leave these globals empty.
        GlCode = ""
        GLImpType = ""
        Dim App As New Global.SelviNo.My.MyApplication
        CallPrivate(App, "MyApplication_Startup", App, New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({code})))
    End Sub

    <Fact>
    Public Sub OnlyTheImportCodesRowGivesTheCompanyTypeAndYear()
        Company.Prepare()
        ExecuteSQL("Delete from U_Ass_Year Where Code='T01'", CnnSQL)
        ' The IMP_RND row ties licence code T01LICENCE0004 to company T01 and import type 04.
        ExecuteSQL("Insert Into M_Misc (T_Type,Code,M_Desc,M_F1) Values ('IMP_RND','T01','T01LICENCE0004','04')", CnnSQL)
        ExecuteSQL("Insert Into U_Ass_Year (T_Type,Code,C_ID,Ass_From,Ass_To,Ass_Yr) Values ('ASS_YEAR','T01',901,'04/01/2023','03/31/2024','2024-25')", CnnSQL)
        ' A code with no IMP_RND row must change neither global.
        Start("T01LICENCE0003")
        Assert.Equal("", GlCode)
        Assert.Equal("", GLImpType)
        Start("T01LICENCE0004")
        Assert.Equal("T01", GlCode)
        Assert.Equal("04", GLImpType)
        ' GLId comes from C_ID, and the dates come from the year row's month-first Ass_From and
        ' Ass_To.
        Assert.Equal(901.0, GLId)
        Assert.Equal(#4/1/2023#, GLSt_Date)
        Assert.Equal(#3/31/2024#, GLEd_Date)
        Assert.Equal("2024-25", GLAss_Yr)
    End Sub

    <Fact>
    Public Sub EachImportMethodAfterYesLeavesOneRowAndNoLeavesItAsItWas()
        Company.Prepare()
        GLImpType = "01"
        ' Each pair holds a button's field name and the M_Desc its Yes answer must store.
        For Each Method In {({"CmdTally", "T"}), ({"Button1", "FARV"}), ({"CmdMDAxls", "MDAXLS"}), ({"CmdBusy", "BUSYXLS"})}
            Dim Frm As New FrmDiffAccSoft
            Frm.Show()
            ' No keeps the form open; Yes closes it and opens the import screen.
            Reply("No")
            Member(Frm, Method(0)).PerformClick()
            Assert.False(Frm.IsDisposed)
            Reply("Yes")
            Member(Frm, Method(0)).PerformClick()
            Assert.True(Frm.IsDisposed)
            Dim Rows = Company.Rows("Select M_Desc from U_Misc Where Code='901' and T_Type='IMPDATA'")
            ' Single fails if a row was added rather than replaced, because all four methods write
            ' the same Code and T_Type.
            Assert.Equal(Method(1), Rows.Rows.Cast(Of DataRow).Single()(0))
            Assert.True(Global.SelviNo.My.MyProject.Forms.FrmImportMaster_Ledger_Day.Visible)
            Global.SelviNo.My.MyProject.Forms.FrmImportMaster_Ledger_Day.Dispose()
        Next
    End Sub
End Class
