' Handles the OK click of the import form by running the importers picked by FImpTy and the option
' buttons, each step gated on which path boxes hold a file name. Most branches then look for a
' repeated voucher in the company's voucher table; if one is found, they delete that company's
' vouchers and reset the form so the day book must be imported again. A Yes/No prompt then either
' clears the form for another file set or finishes the import. Finishing runs the balance work at
' most once per FUpdt flag, calls Delete_LicCode and invokes the cancel handler. GlCode limits
' every delete and update to one company and, in several branches, also names the per-company
' tables Trvchr_<code> and Maacct_<code>.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Branches are tried in the order FARV, WINGS_ERP, BUSYXLS, MDAXLS, and any other FImpTy value
    ''' falls through to the XML import at the end. Only the MDAXLS and XML branches show a message
    ''' when the needed file is missing. The others go on to the success prompt even when no path
    ''' box was filled.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' Set only in the XML branch, once a master, day book or voucher-type file has been
        ' processed. If it stays False, that branch shows the "Please Select Correct Files"
        ' message instead of clearing and rebuilding anything.
        Dim IsImport As Boolean

        ' DtPrv1 holds one sample row of a repeated OrgVno, and DtPrv3 holds every row matching
        ' that sample. Each branch reuses both tables.
        Dim DtPrv1 As New VallavexTable
        Dim DtPrv2 As VallavexTable
        Dim DtPrv3 As New VallavexTable

        If FImpTy = "FARV" Then
            ' The master step needs both TxtMaster and TxtPath, so with only one of them filled no
            ' master or ledger data is read here. Opt1 selects Fill_DGV4_DGV5, Opt3 selects the
            ' Format3 reader, and any other choice uses the NewFarVision reader.
            If TxtMaster.Text <> "" And TxtPath.Text <> "" Then

                If Opt1.Checked = True Then
                    Fill_DGV4_DGV5()
                Else
                    If Opt3.Checked = True Then
                        Fill_DGV4_DGV5_NewFarVision_Format3()
                    Else
                        Fill_DGV4_DGV5_NewFarVision()
                    End If
                End If
            End If

            ' The day book step is gated only on TxtPath1, so it runs whether or not the master
            ' step ran.
            If TxtPath1.Text <> "" Then
                ' With Opt1 or Opt3 checked, a single day book reader runs. Otherwise
                ' ProcessDayBook_Saxenaji and then ProcessDayBook_FARVisionFormat4_CSV both run,
                ' in that order, on the same selection.
                If Opt3.Checked = True Or Opt1.Checked = True Then
                    ProcessDayBook_FARVisionFormat3_Pridador()
                Else
                    ProcessDayBook_Saxenaji()
                    ProcessDayBook_FARVisionFormat4_CSV()
                End If
            End If

            ' The subquery lists OrgVno values that occur more than once for this company, leaving
            ' out blank ones, and Top 1 takes a single row carrying one of them. There is no ORDER
            ' BY, so which repeated OrgVno gets examined depends on the row the server returns
            ' first, and only that one group is tested per click.
            DtPrv1.OpenTable("Select Top 1 * from Trvchr_" & GlCode & " where code='" & GlCode & "' and OrgVno<>'' and OrgVno in (Select OrgVno from Trvchr_" & GlCode & " where code='" & GlCode & "' and OrgVno<>'' Group by OrgVno Having Count(OrgVno)>1) ", CnnSQL)
            If DtPrv1.Rows.Count > 0 Then
                ' A repeated OrgVno alone does not count as a duplicate: Name, Date1 and Amount
                ' must also match the sample row. Quotes in OrgVno and Name are doubled so they
                ' stay inside the SQL literal, while Date1 goes in as its default string form and
                ' Amount passes through Val. Example: OrgVno 7 stored twice as (A, 500) returns 2
                ' rows and is a duplicate. OrgVno 7 stored as (A, 500) and (B, 500) returns 1 row
                ' when the sample is the A row, so it passes.
                DtPrv3.OpenTable("Select * from Trvchr_" & GlCode & " where code='" & GlCode & "' and OrgVno='" & DtPrv1.Rows(0)("OrgVno").ToString.Replace("'", "''") & "' and Name='" & DtPrv1.Rows(0)("Name").ToString.Replace("'", "''") & "' and Date1='" & DtPrv1.Rows(0)("Date1") & "' and Amount=" & Val(DtPrv1.Rows(0)("Amount").ToString) & "", CnnSQL)
                If DtPrv3.Rows.Count > 1 Then
                    MsgBox("Duplicate Data exist. Please Re-import the DayBook.", MsgBoxStyle.OkOnly, "Error")

                    ' Every voucher row of this company is removed, not only the repeated ones,
                    ' and the form is reset so the user picks the files again. The Exit Sub below
                    ' skips the success prompt and the balance work.
                    ExecuteSQL("Delete from Trvchr_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
                    ' Hiding the progress bars and browse buttons and clearing all four path boxes
                    ' returns the form to its unselected state. Because every import step is gated
                    ' on these boxes, a later click reads no file until new paths are chosen.
                    Pb1.Visible = False
                    PB2.Visible = False
                    PB3.Visible = False
                    PB4.Visible = False
                    cmdBrowse.Visible = False
                    cmdBrowse2.Visible = False
                    cmdBrowse3.Visible = False
                    TxtMaster.Text = ""
                    TxtPath.Text = ""
                    TxtPath1.Text = ""
                    TxtPath2.Text = ""



                    Exit Sub
                End If
            End If

            ' Yes only clears the form, and nothing imported so far is deleted. No finishes the
            ' import.
            If MsgBox("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & ":- Confirmation") = MsgBoxResult.Yes Then
                Pb1.Visible = False
                PB2.Visible = False
                PB3.Visible = False
                PB4.Visible = False
                cmdBrowse.Visible = False
                cmdBrowse2.Visible = False
                cmdBrowse3.Visible = False
                TxtMaster.Text = ""
                TxtPath.Text = ""
                TxtPath1.Text = ""
                TxtPath2.Text = ""
            Else
                ' FUpdt makes the closing-balance and date-wise cash/bank step run at most once.
                ' After it is set to 1, a later finish on the same form skips the step.
                If FUpdt = 0 Then
                    Update_ClosingBalance()

                    Create_DateWiseCashBankAc_New()
                    FUpdt = 1
                End If

                ' TallyData rows for the company are cleared on every finish, whether or not the
                ' balance step ran. The cancel handler is then called with this click's sender and
                ' arguments.
                ExecuteSQL("Delete from TallyData Where Code='" & GlCode & "'", CnnSQL)
                Delete_LicCode()
                CmdCancel_Click(sender, e)



            End If


        Else

            ' Unlike FARV, this branch rebuilds the summaries with Fill_AccSmry and SetAcSettings
            ' and has no duplicate-voucher check.
            If FImpTy = "WINGS_ERP" Then
                ' Opt2 selects the CSV readers for both the master file and the day book, and any
                ' other choice uses the xls readers. Each reader runs only if its own path box is
                ' filled, so master and day book can be imported in separate rounds.
                If Opt2.Checked = True Then
                    If TxtMaster.Text <> "" Then
                        WingsERP_CSVImport()

                    End If

                    If TxtPath1.Text <> "" Then
                        WingsERPImport_DAYBook_CSV()

                    End If
                Else
                    If TxtMaster.Text <> "" Then
                        WingsERP_xlsImport()
                    End If

                    If TxtPath1.Text <> "" Then
                        WingsERPImport_DAYBook()
                    End If
                End If

                ' Fill_AccSmry always runs before SetAcSettings, on whatever has been imported so
                ' far, even when neither file was chosen.
                Fill_AccSmry()
                SetAcSettings()

                ' This finishes the same way as the FARV branch: Yes clears the form, while No
                ' runs the once-only balance step, clears TallyData, calls Delete_LicCode and
                ' invokes the cancel handler.
                If MsgBox("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & ":- Confirmation") = MsgBoxResult.Yes Then
                    Pb1.Visible = False
                    PB2.Visible = False
                    PB3.Visible = False
                    PB4.Visible = False
                    cmdBrowse.Visible = False
                    cmdBrowse2.Visible = False
                    cmdBrowse3.Visible = False
                    TxtMaster.Text = ""
                    TxtPath.Text = ""
                    TxtPath1.Text = ""
                    TxtPath2.Text = ""
                Else
                    If FUpdt = 0 Then
                        Update_ClosingBalance()

                        Create_DateWiseCashBankAc_New()
                        FUpdt = 1
                    End If

                    ExecuteSQL("Delete from TallyData Where Code='" & GlCode & "'", CnnSQL)
                    Delete_LicCode()
                    CmdCancel_Click(sender, e)
                End If

            Else
                ' This branch has no duplicate-voucher check, and on finishing it also sets
                ' account groups.
                If FImpTy = "BUSYXLS" Then
                    If TxtMaster.Text <> "" Then
                        BUSYxlsImport_New()
                    End If

                    If TxtPath1.Text <> "" Then
                        BUSYXlsImport_DayBook_CSV()

                    End If

                    Fill_AccSmry()


                    SetAcSettings()
                    ' Copies each voucher's POS from its account in Maacct_<code>, matching
                    ' accountid to M_id within the same code. The inner join leaves a voucher with
                    ' no matching account unchanged.
                    ExecuteSQL("UPDATE Trvchr_" & GlCode & "  SET POS = maacct_" & GlCode & ".pos FROM Trvchr_" & GlCode & " INNER JOIN Maacct_" & GlCode & " on Trvchr_" & GlCode & ".accountid = Maacct_" & GlCode & ".M_id  AND trvchr_" & GlCode & ".code =maacct_" & GlCode & ".code Where Trvchr_" & GlCode & ".Code='" & GlCode & "'", CnnSQL)


                    If MsgBox("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & ":- Confirmation") = MsgBoxResult.Yes Then
                        Pb1.Visible = False
                        PB2.Visible = False
                        PB3.Visible = False
                        PB4.Visible = False
                        cmdBrowse.Visible = False
                        cmdBrowse2.Visible = False
                        cmdBrowse3.Visible = False
                        TxtMaster.Text = ""
                        TxtPath.Text = ""
                        TxtPath1.Text = ""
                        TxtPath2.Text = ""
                    Else
                        If FUpdt = 0 Then
                            Update_ClosingBalance()

                            ' The No path does not clear TxtPath, so it still shows whether a
                            ' ledger file was chosen in this round. Account groups are set only in
                            ' that case.
                            If TxtPath.Text <> "" Then
                                BusyXls_SetAccountsGroup()
                            End If

                            Create_DateWiseCashBankAc_New()
                            FUpdt = 1

                            ' Any account of this company left with an empty or null Parent in
                            ' Maacct2 becomes its own parent. For example, an account named Cash
                            ' with no parent gets Parent = Cash. This also runs only while FUpdt
                            ' is 0.
                            ExecuteSQL("Update Maacct2 Set Parent=Name Where Code='" & GlCode & "' and (Parent='' or Parent is Null)", CnnSQL)
                        End If

                        ExecuteSQL("Delete from TallyData Where Code='" & GlCode & "'", CnnSQL)
                        Delete_LicCode()
                        CmdCancel_Click(sender, e)
                    End If

                Else
                    If FImpTy = "MDAXLS" Then
                        ' This branch needs a master file: with only a day book chosen, it shows
                        ' the Excel files message and imports nothing.
                        If TxtMaster.Text <> "" Then

                            If TxtMaster.Text <> "" Then
                                ' Opt5 pairs MDAxlsImport with the JALRIVIA xls day book reader,
                                ' and Opt4 pairs the CSV readers, which receive their paths as
                                ' arguments. Opt6 pairs the Saral readers, and for the day book
                                ' ItextSharp_ReadPDF runs before SaralXlsImport_DayBook. With no
                                ' option checked, no file is read, but the summary rebuild,
                                ' duplicate check and prompt still run.
                                If Opt5.Checked = True Then
                                    MDAxlsImport()
                                Else
                                    If Opt4.Checked = True Then
                                        MDAxlsImport_CSV(TxtMaster.Text)
                                    Else
                                        If Opt6.Checked = True Then
                                            Saral_xlsImport()
                                        End If
                                    End If
                                End If
                            End If

                            If TxtPath1.Text <> "" Then
                                If Opt5.Checked = True Then
                                    JALRIVIAXlsImport_DayBook_New()
                                Else
                                    If Opt4.Checked = True Then
                                        JALRIVIAXlsImport_DayBook_New_CSV(TxtPath1.Text)
                                    Else
                                        If Opt6.Checked = True Then
                                            ItextSharp_ReadPDF()
                                            SaralXlsImport_DayBook()
                                        End If
                                    End If
                                End If
                            End If
                            Fill_AccSmry()
                            SetAcSettings()

                            ' This is the same one-group test as in the FARV branch, but here it
                            ' runs after Fill_AccSmry and SetAcSettings.
                            DtPrv1.OpenTable("Select Top 1 * from Trvchr_" & GlCode & "  where code='" & GlCode & "' and OrgVno<>'' and OrgVno in (Select OrgVno from Trvchr_" & GlCode & "  where code='" & GlCode & "' and OrgVno<>'' Group by OrgVno Having Count(OrgVno)>1) ", CnnSQL)
                            If DtPrv1.Rows.Count > 0 Then

                                DtPrv3.OpenTable("Select * from Trvchr_" & GlCode & "  where code='" & GlCode & "' and OrgVno='" & DtPrv1.Rows(0)("OrgVno").ToString.Replace("'", "''") & "' and Name='" & DtPrv1.Rows(0)("Name").ToString.Replace("'", "''") & "' and Date1='" & DtPrv1.Rows(0)("Date1") & "' and Amount=" & Val(DtPrv1.Rows(0)("Amount").ToString) & "", CnnSQL)
                                If DtPrv3.Rows.Count > 1 Then
                                    MsgBox("Duplicate Data exist. Please Re-import the DayBook.", MsgBoxStyle.OkOnly, "Error")

                                    ExecuteSQL("Delete from Trvchr_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)

                                    Pb1.Visible = False
                                    PB2.Visible = False
                                    PB3.Visible = False
                                    PB4.Visible = False
                                    cmdBrowse.Visible = False
                                    cmdBrowse2.Visible = False
                                    cmdBrowse3.Visible = False
                                    TxtMaster.Text = ""
                                    TxtPath.Text = ""
                                    TxtPath1.Text = ""
                                    TxtPath2.Text = ""
                                    Exit Sub
                                End If
                            End If


                            ' The POS copy is reached only when the duplicate test found nothing.
                            ExecuteSQL("UPDATE Trvchr_" & GlCode & "  SET POS = maacct_" & GlCode & ".pos FROM Trvchr_" & GlCode & " INNER JOIN Maacct_" & GlCode & " on Trvchr_" & GlCode & ".accountid = Maacct_" & GlCode & ".M_id  AND trvchr_" & GlCode & ".code =maacct_" & GlCode & ".code Where Trvchr_" & GlCode & ".Code='" & GlCode & "'", CnnSQL)
                            If MsgBox("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & ":- Confirmation") = MsgBoxResult.Yes Then
                                Pb1.Visible = False
                                PB2.Visible = False
                                PB3.Visible = False
                                PB4.Visible = False
                                cmdBrowse.Visible = False
                                cmdBrowse2.Visible = False
                                cmdBrowse3.Visible = False
                                TxtMaster.Text = ""
                                TxtPath.Text = ""
                                TxtPath1.Text = ""
                                TxtPath2.Text = ""
                            Else
                                ' The finish matches the other branches: the once-only balance
                                ' step, the TallyData delete, Delete_LicCode and the cancel
                                ' handler.
                                If FUpdt = 0 Then
                                    Update_ClosingBalance()

                                    Create_DateWiseCashBankAc_New()
                                    FUpdt = 1
                                End If

                                ExecuteSQL("Delete from TallyData Where Code='" & GlCode & "'", CnnSQL)
                                Delete_LicCode()
                                CmdCancel_Click(sender, e)
                            End If

                        Else
                            MsgBox("Please Select Respective Excel Files...")

                        End If

                    Else
                        ' The master and ledger files must be different paths, and choosing the
                        ' same file for both is refused before anything is read. ProcessMaster_New
                        ' always reads the master here, while ProcessLedger_New reads TxtPath only
                        ' when it is filled.
                        If Trim(TxtMaster.Text) <> "" Then
                            If Trim(TxtMaster.Text) = "" Then
                                MsgBox("Please select the Master XML file.", MsgBoxStyle.Information, GLMDATitle & ":- Information")
                                TxtMaster.Focus()
                                Exit Sub
                            End If

                            If Trim(TxtMaster.Text) <> "" Then
                                If Trim(TxtMaster.Text) = Trim(TxtPath.Text) Then
                                    Me.Cursor = Cursors.Default
                                    MsgBox("Data can not be imported from same XML Files." & vbCrLf & "Please select the correct XML files.", MsgBoxStyle.Information, GLMDATitle & ":- Information")
                                    Exit Sub
                                End If
                            End If

                            ProcessMaster_New(Trim(TxtMaster.Text))

                            If Trim(TxtPath.Text) <> "" Then
                                ProcessLedger_New(Trim(TxtPath.Text))
                            End If

                            IsImport = True
                        End If

                        If Trim(TxtPath1.Text) <> "" Then
                            If Trim(TxtPath1.Text) = "" Then
                                MsgBox("Please select the Daybook XML file .", MsgBoxStyle.Information, GLMDATitle & ":- Information")
                                TxtPath1.Focus()
                                Exit Sub
                            End If
                            ' TxtPath1 only decides whether this step runs. The data itself is
                            ' read from DB.xml in the application's startup folder, not from the
                            ' path shown in the box.
                            ProcessDaybook(Trim(Application.StartupPath & "\DB.xml"))
                            IsImport = True
                        End If

                        If Trim(TxtPath2.Text) <> "" Then
                            If Trim(TxtPath2.Text) = "" Then
                                MsgBox("Please select the Voucher Type Master XML file .", MsgBoxStyle.Information, GLMDATitle & ":- Information")
                                TxtPath2.Focus()
                                Exit Sub
                            End If



                            ' As with the day book, TxtPath2 only gates the step, and the voucher
                            ' types are read from VM.xml in the startup folder.
                            ProcessVoucherParent(Trim(Application.StartupPath & "\VM.xml"))
                            IsImport = True
                        End If

                        DtPrv2 = New VallavexTable

                        If IsImport = True Then

                            ' Derived rows for this company, and the vouchers an earlier import left
                            ' in Trvchr_<code>, are removed before Fill_AccSmry and SetAcSettings
                            ' rebuild them from the imported data.
                            ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)

                            ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
                            ExecuteSQL("Delete from Trvchr_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
                            ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)
                            ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
                            ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)
                            ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
                            ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
                            ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)

                            Fill_AccSmry()

                            SetAcSettings()

                            Me.Cursor = Cursors.Default
                            ' This branch tests the shared Trvchr table filtered by code, not
                            ' Trvchr_<code>, using the same one-group OrgVno, Name, Date1 and
                            ' Amount match as the other branches.
                            DtPrv1.OpenTable("Select Top 1 * from Trvchr where code='" & GlCode & "' and OrgVno<>'' and OrgVno in (Select OrgVno from Trvchr where code='" & GlCode & "' and OrgVno<>'' Group by OrgVno Having Count(OrgVno)>1) ", CnnSQL)
                            If DtPrv1.Rows.Count > 0 Then
                                DtPrv3.OpenTable("Select * from Trvchr where code='" & GlCode & "' and OrgVno='" & DtPrv1.Rows(0)("OrgVno").ToString.Replace("'", "''") & "' and Name='" & DtPrv1.Rows(0)("Name").ToString.Replace("'", "''") & "' and Date1='" & DtPrv1.Rows(0)("Date1") & "' and Amount=" & Val(DtPrv1.Rows(0)("Amount").ToString) & "", CnnSQL)
                                If DtPrv3.Rows.Count > 1 Then
                                    MsgBox("Duplicate Data exist. Please Re-import the DayBook.", MsgBoxStyle.OkOnly, "Error")

                                    ' Removes only this company's rows from the shared Trvchr
                                    ' table.
                                    ExecuteSQL("Delete from Trvchr Where Code='" & GlCode & "'", CnnSQL)

                                    Pb1.Visible = False
                                    PB2.Visible = False
                                    PB3.Visible = False
                                    PB4.Visible = False
                                    cmdBrowse.Visible = False
                                    cmdBrowse2.Visible = False
                                    cmdBrowse3.Visible = False
                                    TxtMaster.Text = ""
                                    TxtPath.Text = ""
                                    TxtPath1.Text = ""
                                    TxtPath2.Text = ""
                                    Exit Sub
                                End If
                            End If

                            ' Applies the same POS copy as the per-company version, joined on
                            ' accountid = M_id and code, but against the shared Trvchr and Maacct
                            ' tables.
                            ExecuteSQL("UPDATE Trvchr SET POS = maacct.pos FROM Trvchr INNER JOIN Maacct on Trvchr.accountid = Maacct.M_id  AND trvchr.code =maacct.code Where Trvchr.Code='" & GlCode & "'", CnnSQL)

                            If MsgBox("Data Imported successfully." & vbCrLf & "Do you want to import other parts of day book ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & ":- Confirmation") = MsgBoxResult.Yes Then
                                Pb1.Visible = False
                                PB2.Visible = False
                                PB3.Visible = False
                                PB4.Visible = False
                                cmdBrowse.Visible = False
                                cmdBrowse2.Visible = False
                                cmdBrowse3.Visible = False
                                TxtMaster.Text = ""
                                TxtPath.Text = ""
                                TxtPath1.Text = ""
                                TxtPath2.Text = ""
                            Else
                                ' Finishing here runs only Update_ClosingBalance under FUpdt.
                                ' Unlike the other branches, it neither builds the date-wise
                                ' cash/bank accounts nor clears TallyData before Delete_LicCode
                                ' and the cancel handler.
                                If FUpdt = 0 Then
                                    Update_ClosingBalance()

                                    FUpdt = 1
                                End If

                                Delete_LicCode()
                                CmdCancel_Click(sender, e)
                            End If


                        Else
                            ' Reached when none of the master, day book or voucher-type boxes held
                            ' a path, so nothing was processed or deleted.
                            Me.Cursor = Cursors.Default
                            MsgBox("Please Select Correct Files...", MsgBoxStyle.Information, GLMDATitle & ":- Information")

                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
