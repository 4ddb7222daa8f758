Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the rows of TempSaralDayBook.xls in the startup folder to the company's TRVCHR_
    ''' voucher table, numbering vouchers on from the current maximum, then rebuilds VoucherTypeLink
    ''' from the stored voucher types.
    ''' </summary>
    Public Sub SaralXlsImport_DayBook()
        Dim o_XL As Object = CreateObject("Excel.Application")
        o_XL.Workbooks.Open((Application.StartupPath & "\TempSaralDayBook.xls"))
        Dim o_wb As Object = o_XL.ActiveWorkbook
        Dim o_sheet As Object = o_wb.ActiveSheet
        o_sheet = o_wb.Worksheets.Item(1)
        Dim vTable As New VallavexTable
        ' The clear-first question is asked only when the company already has vouchers; answering
        ' No keeps them, and the import appends.
        vTable.OpenTable("SELECT top 1 * FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        If vTable.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, GLMDATitle & " - Question") = MsgBoxResult.Yes Then
                ExecuteSQL("DELETE from trvchr_" & GlCode & "  where code='" & GlCode & "'")
            End If
        End If
        If CnnSQL.State = ConnectionState.Closed Then CnnSQL.Open()
        Dim drSQL As Odbc.OdbcDataReader = Nothing
        Dim vM_Id As Double
        ' max(M_id)+1 is NULL when the company has no rows, so isnull yields 1; vno below is found
        ' the same way.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "' ", drSQL, CnnSQL)
        Do While drSQL.Read
            vM_Id = Val(drSQL.Item(0) & "")
        Loop
        drSQL.Close()
        drSQL = Nothing
        Dim vAmount As Double
        Dim vVno As Double = 0
        Dim vTable1 As New VallavexTable
        vTable1.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If vTable1.Rows.Count > 0 Then
            vVno = Val(vTable1.Value(0, "vno") & "")
        End If
        vTable1 = Nothing
        Dim cnt As Integer = 0
        Dim SqlValues As String = ""
        Dim vvremark As String = ""
        Dim vVoucherType As String = ""
        Dim vLedgerName As String = ""
        Dim vEnteredBy As String = ""
        Dim vRemark As String = ""
        Dim vRefDate As String = ""
        Dim vRefNo As String = ""
        Pb1.Visible = True
        Pb1.Maximum = o_sheet.UsedRange.Rows.Count() + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1

        Dim v_date As Object
        Dim v_vtype As String = ""
        Dim v_refno As String = ""
        Dim vBillNo As String = ""
        ' Row 1 is skipped, and each later row may carry a debit side in columns 4 and 5 and a
        ' credit side in columns 6 and 7.
        For x As Integer = 2 To o_sheet.UsedRange.Rows.Count
            ' And binds tighter than Or, so a new voucher starts on row 2, or on a row with a
            ' reference in column 2 once one has been seen. Rows without one reuse the previous
            ' voucher's number, date and type, so a voucher spans the rows that follow it.
            If (o_sheet.cells(x, 2).value & "" <> "") And (v_refno <> "") Or (x = 2) Then
                v_refno = o_sheet.cells(x, 2).value
                If x <> 2 Then vVno += 1
                v_date = o_sheet.cells(x, 3).value
                vVoucherType = o_sheet.cells(x, 1).value
            End If
            ' The remark is reset from column 8, without its "Remark : " prefix, on every row
            ' whose column 8 lacks "Bill No.", and it carries to later rows.
            If InStr(o_sheet.cells(x, 8).value, "Remark : ") >= 0 And InStr(o_sheet.cells(x, 8).value, "Bill No.") = 0 Then
                vvremark = Replace(o_sheet.cells(x, 8).value, "Remark : ", "")
            End If
            vEnteredBy = ""
            vRefDate = "NULL"
            vRefNo = ""
            Dim vPartyGSTIN As String = ""
            ' The bill number starts 9 characters after the start of "Bill No.", so "Bill No. 45"
            ' gives "45"; it carries to later rows until replaced.
            If InStr(o_sheet.cells(x, 8).value, "Bill No.") > 0 Then
                vBillNo = Mid(o_sheet.cells(x, 8).value, InStr(o_sheet.cells(x, 8).value, "Bill No.") + 9)
            End If
            If o_sheet.cells(x, 4).value <> "" Then
                vLedgerName = o_sheet.cells(x, 4).value
                vAmount = Val(o_sheet.cells(x, 5).value)
                ' Tuple fields follow the INSERT column list. Type is always 1, RefDT is the bare
                ' NULL literal, and "|" in a ledger name becomes "\".
                SqlValues = SqlValues & "(" & vM_Id & ",'" & GlCode & "','" & Replace(Replace(vLedgerName, "'", ""), "|", "\") & "'," & vAmount & ",1,'" & Replace(v_date & "", "'", "''") & "'," & Val(vVno) & ",'" & Replace(vvremark, "'", "") & "','" & Replace(vVoucherType, "'", "''") & "','" & vRefNo & "'," & vRefDate & ",'" & vPartyGSTIN & "','" & vEnteredBy & "','" & Replace(vBillNo, "'", "''") & "','" & Replace(v_refno, "'", "''") & "'),"
                cnt = cnt + 1
            End If
            If o_sheet.cells(x, 6).value <> "" Then
                vLedgerName = o_sheet.cells(x, 6).value
                ' Credit amounts are negated, so 250 in column 7 is stored as -250.
                vAmount = Val(o_sheet.cells(x, 7).value) * -1
                SqlValues = SqlValues & "(" & vM_Id & ",'" & GlCode & "','" & Replace(Replace(vLedgerName, "'", ""), "|", "\") & "'," & vAmount & ",1,'" & Replace(v_date & "", "'", "''") & "'," & Val(vVno) & ",'" & Replace(vvremark, "'", "") & "','" & Replace(vVoucherType, "'", "''") & "','" & vRefNo & "'," & vRefDate & ",'" & vPartyGSTIN & "','" & vEnteredBy & "','" & Replace(vBillNo, "'", "''") & "','" & Replace(v_refno, "'", "''") & "'),"
                cnt = cnt + 1
            End If

            ' One row can add two tuples, so a batch is flushed at 950 or 951 tuples, and the
            ' remainder is inserted after the loop.
            If cnt >= 950 Then
                SqlValues = Mid(SqlValues, 1, Len(SqlValues) - 1)
                ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "  (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & SqlValues & "")
                SqlValues = ""
                cnt = 0
            End If
            ' m_id advances once per sheet row, so the debit and credit tuples from one row share
            ' it.
            vM_Id = vM_Id + 1
            Pb1.Value = Pb1.Value + 1
        Next
        If SqlValues <> "" Then
            SqlValues = Mid(SqlValues, 1, Len(SqlValues) - 1)
            ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "  (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & SqlValues & "")
        End If

        ' VoucherTypeLink is rebuilt from every distinct V_Type now stored for the company,
        ' imported or not, and each type is mapped to itself.
        vTable.OpenTable("Select Distinct V_Type from Trvchr_" & GlCode & "  Where Code='" & GlCode & "' order by v_type", CnnSQL)
        If vTable.Rows.Count > 0 Then
            ExecuteSQL("Delete from VoucherTypeLink where code='" & GlCode & "'", CnnSQL)
            For i As Integer = 0 To (vTable.Rows.Count - 1)
                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & Replace(vTable.Rows(i).Item("v_Type").ToString, "'", "''") & "','" & Replace(vTable.Rows(i).Item("v_Type").ToString, "'", "''") & "')", CnnSQL)
            Next
        End If

        ' Excel is closed and quit, then the bar is filled and the form repainted.
        o_XL.Application.Workbooks.Close()
        o_XL.Quit()
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()
    End Sub
End Class
