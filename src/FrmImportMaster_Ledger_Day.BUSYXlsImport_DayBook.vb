Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Public Sub BUSYXlsImport_DayBook()
        ' Excel is driven through late-bound COM, so every member call below is resolved at run
        ' time. The workbook at TxtPath1.Text is opened, and only its first worksheet is read.
        Dim xlApp = CreateObject("Excel.Application")
        xlApp.Workbooks.Open(TxtPath1.Text)
        Dim xlWorkBook = xlApp.ActiveWorkbook
        Dim xlWorkSheet = xlWorkBook.ActiveSheet
        xlWorkSheet = xlWorkBook.Worksheets.Item(1)

        Dim rsMain As New VallavexTable
        ' One existing TRVCHR row for the company is enough to offer clearing. If the user answers
        ' No, the old rows stay and the import appends after them, because the M_id and vno seeds
        ' below are read after this choice.
        rsMain.OpenTable("SELECT top 1 * FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        If rsMain.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & " - Question") = MsgBoxResult.Yes Then
                ExecuteSQL("DELETE from trvchr where code='" & GlCode & "'")
            End If
        End If
        Dim rs As Odbc.OdbcDataReader = Nothing
        ' The M_id seed is max+1, or 1 when the company has no rows (for example right after the
        ' delete above). It then rises by one for every counted sheet row.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", rs, CnnSQL)
        Dim VMid As Double
        Do While rs.Read
            VMid = Val(rs(0) & "")
        Loop
        rs.Close()
        rs = Nothing
        Dim c1 As Integer, rstemp As VallavexTable, v As Double, ACCTNAME As String, BVCHR As String, VType As String, EnteredBy As String, RefDT As String, RefNo As String
        v = 0
        rstemp = New VallavexTable()
        ' v starts at max(vno)+1, so on an empty table it is 1. The first dated row then flushes
        ' to Vno 1 and moves v to 2, which makes 2 the first voucher number the rows are inserted
        ' with.
        rstemp.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)

        If rstemp.Rows.Count > 0 Then
            v = Val(rstemp.Value(0, "vno") & "")
        End If
        rstemp = Nothing
        BVCHR = "" : VType = "" : ACCTNAME = "" : EnteredBy = "" : RefDT = "" : RefNo = ""
        Pb1.Visible = True
        Pb1.Maximum = xlWorkSheet.UsedRange.Rows.Count() + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1

        Dim ProgramStartR As Integer = 1
        ' Finds the header row whose column 1 holds "Date"; data starts on the row after it, or at
        ' row 1 if no header is found. Neither this loop nor the data loop ever reads the last
        ' used row.
        For c1 = 1 To xlWorkSheet.UsedRange.Rows.Count() - 1
            If Not IsNothing(xlWorkSheet.cells(c1, 1).value) Then
                If xlWorkSheet.cells(c1, 1).value = "Date" Then
                    ProgramStartR = c1 + 1 : Exit For
                End If
            End If
        Next
        Dim AccName As String, PartyGSTIN As String
        Dim Narr As Object, OrgVno As Object
        Dim BVCHR_BAL As Double
        Dim VDate As Object
        For r As Integer = ProgramStartR To xlWorkSheet.UsedRange.Rows.Count() - 1
            ' Only rows with something in column 5 are processed. A row with a date in column 1
            ' opens a new voucher, and undated rows belong to the voucher above them.
            If Not IsNothing(xlWorkSheet.cells(r, 5).value) Then
                If Not IsNothing(xlWorkSheet.cells(r, 1).value) Then
                    ' Characters 4-5 are taken as the day and 1-2 as the month, so "03/15/2024"
                    ' becomes "15-" & ChkMonth("03") & "-2024". On undated rows VDate keeps the
                    ' value from the last dated row.
                    VDate = Mid(xlWorkSheet.cells(r, 1).value, 4, 2) & "-" & ChkMonth(Mid(xlWorkSheet.cells(r, 1).value, 1, 2)) & "-" & Mid(xlWorkSheet.cells(r, 1).value, 7, 4)
                End If
                ' A date outside the financial year range closes Excel and stops the whole import.
                ' Rows inserted by earlier iterations stay in TRVCHR.
                If GLSt_Date > VDate Or GLEd_Date < VDate Then
                    Me.Cursor = Cursors.Default
                    MsgBox("Please Select Correct Day Book for Corrent Finincial Year...")
                    xlApp.Application.Workbooks.Close()
                    xlApp.Quit()
                    Exit Sub
                End If

                ACCTNAME = xlWorkSheet.cells(r, 4).value

                ' Column 5 is debit and column 6 credit. 500 with an empty credit gives +500 and
                ' an empty debit with 200 gives -200. Equal values fall to the negated credit, so
                ' 0/0 yields 0 and 100/100 yields -100.
                If Val(xlWorkSheet.cells(r, 5).value) > Val(xlWorkSheet.cells(r, 6).value) Then
                    BVCHR_BAL = Val(xlWorkSheet.cells(r, 5).value)
                Else
                    BVCHR_BAL = Val(xlWorkSheet.cells(r, 6).value) * -1
                End If
                ' Rows with equal debit and credit add their account name to the comma list that
                ' is later written to U_Desc2 of the voucher.
                If Val(xlWorkSheet.cells(r, 5).value) = Val(xlWorkSheet.cells(r, 6).value) Then
                    BVCHR = BVCHR & xlWorkSheet.cells(r, 4).value & ","
                End If
                If Not IsNothing(xlWorkSheet.cells(r, 2).value) AndAlso Trim(xlWorkSheet.cells(r, 2).value.ToString) <> "" Then
                    VType = xlWorkSheet.cells(r, 2).value
                End If

                EnteredBy = ""
                Narr = xlWorkSheet.cells(r, 11).value
                OrgVno = xlWorkSheet.cells(r, 11).value
                AccName = xlWorkSheet.cells(r, 4).value
                RefDT = "NULL"
                RefNo = ""
                Narr = BVCHR
                ' When column 1 is filled, both branches do the same work, so every dated row
                ' closes the previous voucher: the gathered names, minus the trailing comma, go to
                ' U_Desc2 of Vno v and v moves on. Names are appended above before this step, so a
                ' dated row's own equal-amount name lands on the previous voucher.
                If v <> 1 And Not IsNothing(xlWorkSheet.cells(r, 1).value) Then
                    If Len(BVCHR) > 0 Then BVCHR = Mid(BVCHR, 1, Len(BVCHR) - 1)
                    ExecuteSQL("Update Trvchr Set U_Desc2='" & Replace(BVCHR, "'", "''") & "' where code='" & GlCode & "' and Vno=" & v, CnnSQL)
                    BVCHR = "" : Narr = ""
                    v = v + 1
                Else
                    If Not IsNothing(xlWorkSheet.cells(r, 1).value) Then
                        If Len(BVCHR) > 0 Then BVCHR = Mid(BVCHR, 1, Len(BVCHR) - 1)
                        ExecuteSQL("Update Trvchr Set U_Desc2='" & Replace(BVCHR, "'", "''") & "' where code='" & GlCode & "' and Vno=" & v, CnnSQL)
                        BVCHR = "" : Narr = ""
                        v = v + 1
                    End If
                End If

                PartyGSTIN = ""
                ' Zero-amount rows are not inserted, but VMid still advances, so M_id values can
                ' skip. Names drop quotes and turn "|" into "\". RefDT is the unquoted word NULL,
                ' so the column gets SQL NULL, and type is always 1. Narr is blanked before the
                ' insert, so the column 11 value survives only in OrgVno.
                If BVCHR_BAL <> 0 Then
                    Narr = ""
                    ExecuteSQL("INSERT INTO TRVCHR(m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values(" & VMid & ",'" & GlCode & "','" & Replace(Replace(ACCTNAME, "'", ""), "|", "\") & "'," & BVCHR_BAL & ",1,'" & Replace(VDate & "", "'", "''") & "'," & Val(v) & ",'" & Replace(BVCHR, "'", "") & "','" & Replace(VType, "'", "''") & "','" & RefNo & "'," & RefDT & ",'" & PartyGSTIN & "','" & EnteredBy & "','" & Narr & "','" & Replace(OrgVno, "'", "''") & "')")
                End If
                VMid = VMid + 1
            End If
            Pb1.Value = Pb1.Value + 1
        Next
        ' Names gathered after the last dated row still belong to the last voucher and are written
        ' to it here.
        If Len(BVCHR) > 0 Then
            BVCHR = Mid(BVCHR, 1, Len(BVCHR) - 1)
            ExecuteSQL("Update Trvchr Set U_Desc2='" & Replace(BVCHR, "'", "''") & "' where code='" & GlCode & "' and Vno=" & v, CnnSQL)
        End If
        xlApp.Application.Workbooks.Close()
        xlApp.Quit()

        ' Each distinct imported voucher type is rebuilt into VoucherTypeLink for the company,
        ' replacing the company's earlier links.
        rsMain.OpenTable("SELECT DISTINCT  V_Type aa FROM trvchr WHERE code ='" & GlCode & "'  ORDER BY aa", CnnSQL)
        If rsMain.Rows.Count > 0 Then
            ExecuteSQL("Delete from VoucherTypeLink where Code='" & GlCode & "'", CnnSQL)
            Dim V_Type As String = ""
            For Rmain = 0 To rsMain.Rows.Count - 1
                ' The checks run in order and the first substring hit wins, so "Sale Rcpt" maps to
                ' Bank Receipt. A type that matches none of them becomes Journal.
                If InStr(rsMain.Rows(Rmain)("aa").ToString(), "Rcpt") > 0 Then
                    V_Type = "Bank Receipt"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "Pymt") > 0 Then
                    V_Type = "Bank Payment"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "Cntr") > 0 Then
                    V_Type = "Contra"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "Jrnl") > 0 Then
                    V_Type = "Journal"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "PrRt") > 0 Then
                    V_Type = "Purchase Return"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "SlRt") > 0 Then
                    V_Type = "Sale Return"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "Sale") > 0 Then
                    V_Type = "Sales"
                ElseIf InStr(rsMain.Rows(Rmain)("aa").ToString(), "Purc") > 0 Then
                    V_Type = "Purchase"
                Else
                    V_Type = "Journal"
                End If
                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & V_Type & "','" & Replace(rsMain.Rows(Rmain)("aa").ToString(), "'", "''") & "')", CnnSQL)
            Next
        End If

        ' OrgVType must be copied before the next statement replaces V_Type with the mapped master
        ' name; otherwise the imported type is lost.
        ExecuteSQL("   UPDATE Trvchr  SET OrgVType=V_Type WHERE code='" & GlCode & "' ", CnnSQL)
        ExecuteSQL("   UPDATE Trvchr   SET V_Type = ( SELECT V_Mstr FROM VoucherTypeLink WHERE code='" & GlCode & "' and (VoucherTypeLink.V_Tran = Trvchr.V_Type and code='" & GlCode & "' )) WHERE code='" & GlCode & "' ", CnnSQL)
        ' POS and AccountID come from the maacct row with the same name. Names without a match get
        ' NULL, and each name must match at most one maacct row for the scalar subquery.
        ExecuteSQL("   UPDATE Trvchr   SET POS = ( SELECT POS FROM maacct WHERE code='" & GlCode & "' and (maacct.name = Trvchr.Name) and code='" & GlCode & "' ) WHERE code='" & GlCode & "' ", CnnSQL)
        ExecuteSQL("   UPDATE Trvchr   SET AccountID = ( SELECT M_id FROM maacct WHERE code='" & GlCode & "' and (maacct.name = Trvchr.Name) and code='" & GlCode & "' ) WHERE code='" & GlCode & "' ", CnnSQL)
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()
    End Sub
End Class
