Imports Newtonsoft.Json
Imports System.Data.SqlClient


Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports the first worksheet of the workbook at TxtPath1.Text into TRVCHR in the same way as
    ''' BUSYXlsImport_DayBook. The difference is that rows are gathered into multi-row inserts of up
    ''' to 1000, U_Desc2 updates are queued in SQLs, and text is escaped through SqlText.
    ''' </summary>
    Sub BUSYXlsImport_DayBook_New()
        Dim MRec As Double, MSrNo As Integer
        Dim cSql As String
        Dim SQLs As String
        Dim AcNm As String
        Dim ExcelApp
        Dim W, S
        Dim R, i, X As Integer
        Dim Sdt
        Dim SNarr As String
        Dim EnteredBy As String
        Dim VnoTable As VallavexTable
        Dim TrvchrNumber As VallavexTable
        Dim SNarrT As String
        Dim V_Type As String
        Dim RefNo As String
        Dim RefDt As String
        Dim PGSTIN As String
        Dim TAmt As Double
        ExcelApp = CreateObject("Excel.Application")

        ExcelApp.Workbooks.Open(TxtPath1.Text)
        W = ExcelApp.ActiveWorkbook
        S = W.ActiveSheet
        S = W.Worksheets.Item(1)

        TrvchrNumber = New VallavexTable
        TrvchrNumber.OpenTable("SELECT top 1 * FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        ' Any existing row for the company triggers the clear prompt. On No, new rows continue
        ' from the M_id and vno values read next.
        If TrvchrNumber.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & " - Question") = MsgBoxResult.Yes Then
                ExecuteSQL("DELETE from trvchr where code='" & GlCode & "'")
            End If
        End If

        Dim Rd1 As Odbc.OdbcDataReader = Nothing
        ' MRec starts at max(M_id)+1, or 1 when the company has no rows, and rises by one for
        ' every processed sheet row.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", Rd1, CnnSQL)
        Do While Rd1.Read
            MRec = Val(Rd1(0) & "")
        Loop
        Rd1.Close()
        Rd1 = Nothing

        Dim VchNo As Double = 0.0
        VnoTable = New VallavexTable
        ' VchNo starts at max(vno), which is 0 when the table is empty, so the first dated row
        ' makes it 1 before its rows are built.
        VnoTable.OpenTable("SELECT isnull(max(vno),0) as vno FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If VnoTable.Rows.Count > 0 Then
            VchNo = Val(VnoTable.Value(0, "vno") & "")
        End If
        VnoTable = Nothing


        MSrNo = 0
        cSql = ""
        X = 0
        SQLs = ""
        SNarr = ""
        V_Type = ""
        AcNm = ""
        EnteredBy = ""
        RefDt = ""
        RefNo = ""
        Pb1.Visible = True

        Pb1.Maximum = S.UsedRange.Rows.Count + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        Dim CN As Integer = 1
        ' Data begins on the row after the first column-1 "Date" cell; with no such header it
        ' begins at row 1. Both loops skip the last used row.
        For R = 1 To S.UsedRange.Rows.Count - 1

            If Not IsNothing(S.cells(R, 1).value) Then
                If S.cells(R, 1).value = "Date" Then
                    CN = R + 1
                    Exit For
                End If
            End If
        Next
        Dim Narr As String = "", OrgVno As String = ""
        For i = CN To S.UsedRange.Rows.Count - 1

            If Not IsNothing(S.cells(i, 5).value) Then
                If Not IsNothing(S.cells(i, 1).value) Then


                    ' Characters 4-5 are the day and 1-2 the month, so "03/15/2024" gives "15-" &
                    ' ChkMonth("03") & "-2024". Undated rows keep Sdt from the last dated row.
                    Dim DateParts() As String
                    ReDim DateParts(4)
                    DateParts(0) = Mid(S.cells(i, 1).value, 4, 2)
                    DateParts(1) = "-"
                    DateParts(2) = ChkMonth(Mid(S.cells(i, 1).value, 1, 2))
                    DateParts(3) = "-"
                    DateParts(4) = Mid(S.cells(i, 1).value, 7, 4)
                    Sdt = String.Concat(DateParts)
                End If

                ' An out-of-range date closes Excel and ends the import. Tuples still in cSql and
                ' updates in SQLs are dropped, while batches already sent stay.
                If GLSt_Date > Sdt Or GLEd_Date < Sdt Then
                    Me.Cursor = Cursors.Default
                    MsgBox("Please Select Correct Day Book for Corrent Finincial Year...")
                    ExcelApp.Application.Workbooks.Close()
                    ExcelApp.Quit()
                    Exit Sub
                End If

                AcNm = S.cells(i, 4).value

                ' Debit is in column 5 and credit in column 6. 500 and 0 give 500, 0 and 200 give
                ' -200, and equal amounts give the negated credit and also add the account name to
                ' SNarr.
                If Val(S.cells(i, 5).value) > Val(S.cells(i, 6).value) Then
                    TAmt = Val(S.cells(i, 5).value)
                Else
                    TAmt = Val(S.cells(i, 6).value) * (-1)
                End If

                If Val(S.cells(i, 5).value) = Val(S.cells(i, 6).value) Then
                    SNarr = SNarr & S.cells(i, 4).value & ","
                End If
                If Not IsNothing(S.cells(i, 2).value) Then
                    If Trim(S.cells(i, 2).value.ToString) <> "" Then V_Type = S.cells(i, 2).value
                End If
                EnteredBy = ""

                ' Narr and OrgVno both come from column 3 of the dated row and carry over to the
                ' undated rows that follow it.
                If Not IsNothing(S.cells(i, 1).value) Then
                    Narr = S.cells(i, 3).value
                    OrgVno = S.cells(i, 3).value
                End If
                SNarrT = S.cells(i, 4).value
                RefDt = "NULL"
                RefNo = ""
                ' On a dated row, either branch closes the previous voucher. A non-empty SNarr,
                ' with its trailing comma removed and quotes stripped, is queued against that Vno,
                ' and VchNo then advances.
                If VchNo <> 1 And Not IsNothing(S.cells(i, 1).value) Then
                    If Len(SNarr) > 0 Then
                        SNarr = Mid(SNarr, 1, Len(SNarr) - 1)
                        X = X + 1
                        SQLs = SQLs & "Update Trvchr Set U_Desc2='" & Replace(SNarr, "'", "") & "' where code='" & GlCode & "' and Vno=" & VchNo & vbCrLf
                    End If
                    SNarr = ""
                    VchNo = VchNo + 1
                Else
                    If Not IsNothing(S.cells(i, 1).value) Then
                        If Len(SNarr) > 0 Then
                            SNarr = Mid(SNarr, 1, Len(SNarr) - 1)
                            X = X + 1
                            SQLs = SQLs & "Update Trvchr Set U_Desc2='" & Replace(SNarr, "'", "") & "' where code='" & GlCode & "' and Vno=" & VchNo & vbCrLf
                        End If
                        SNarr = ""
                        VchNo = VchNo + 1
                    End If
                End If
                If X >= 1000 Then X = 0
                PGSTIN = ""
                If TAmt <> 0 Then
                    ' RefDt is the bare word NULL, so it reaches SQL as a null rather than as
                    ' text. The row type is always 1.
                    cSql = cSql & "(" & MRec & ",'" & GlCode & "','" & Replace(Replace(AcNm, "'", ""), "|", "\") & "'," & TAmt & ",1,'" & SqlText(Sdt & "") & "'," & Val(VchNo) & ",'" & Replace(SNarr, "'", "") & "','" & SqlText(V_Type) & "','" & SqlText(RefNo) & "'," & RefDt & ",'" & SqlText(PGSTIN) & "','" & SqlText(EnteredBy) & "','" & SqlText(Narr) & "','" & SqlText(OrgVno) & "'),"
                    MSrNo = MSrNo + 1
                    ' SQL Server accepts at most 1000 rows in one INSERT ... VALUES, so the batch
                    ' is sent here. The queued updates follow, so the voucher rows they target
                    ' already exist.
                    If MSrNo >= 1000 Then
                        cSql = Mid(cSql, 1, Len(cSql) - 1)
                        ExecuteSQL("INSERT INTO TRVCHR(m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & cSql & "")
                        cSql = ""

                        ExecuteSQL(SQLs, CnnSQL)
                        SQLs = ""
                        MSrNo = 0
                    End If
                End If
                ' MRec advances even for zero-amount rows that are not inserted.
                MRec = MRec + 1
            End If
            Pb1.Value = Pb1.Value + 1
        Next

        If cSql <> "" Then
            cSql = Mid(cSql, 1, Len(cSql) - 1)
            ExecuteSQL("INSERT INTO TRVCHR(m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & cSql & "")
        End If
        ' Names collected after the last dated row belong to the last voucher.
        If Len(SNarr) > 0 Then
            SNarr = Mid(SNarr, 1, Len(SNarr) - 1)
            SQLs = SQLs & "Update Trvchr Set U_Desc2='" & Replace(SNarr, "'", "") & "' where code='" & GlCode & "' and Vno=" & VchNo & vbCrLf
        End If
        ' The final queued updates run only after the last insert above.
        ExecuteSQL(SQLs, CnnSQL)
        ExcelApp.Application.Workbooks.Close()
        ExcelApp.Quit()

        '-------------------------------------------Create VoucherType Link with Code----------------------------------
        Dim VtypeLink As String

        TrvchrNumber.OpenTable("SELECT DISTINCT  V_Type aa FROM trvchr WHERE code ='" & GlCode & "'  ORDER BY aa", CnnSQL)
        If TrvchrNumber.Rows.Count > 0 Then

            ExecuteSQL("Delete from VoucherTypeLink where Code='" & GlCode & "'", CnnSQL)
            VtypeLink = ""

            For k As Integer = 0 To TrvchrNumber.Rows.Count - 1

                ' The first substring hit wins, so "Sale Rcpt" maps to Bank Receipt. Anything
                ' unmatched becomes Journal.
                If InStr(TrvchrNumber.Rows(k)("aa").ToString, "Rcpt") > 0 Then
                    VtypeLink = "Bank Receipt"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "Pymt") > 0 Then
                    VtypeLink = "Bank Payment"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "Cntr") > 0 Then
                    VtypeLink = "Contra"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "Jrnl") > 0 Then
                    VtypeLink = "Journal"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "PrRt") > 0 Then
                    VtypeLink = "Purchase Return"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "SlRt") > 0 Then
                    VtypeLink = "Sale Return"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "Sale") > 0 Then
                    VtypeLink = "Sales"
                ElseIf InStr(TrvchrNumber.Rows(k)("aa").ToString, "Purc") > 0 Then
                    VtypeLink = "Purchase"
                Else
                    VtypeLink = "Journal"
                End If

                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & VtypeLink & "','" & SqlText(TrvchrNumber.Rows(k)("aa").ToString) & "')", CnnSQL)
            Next
        End If

        ' This must run before the next update, which overwrites V_Type with the mapped name;
        ' otherwise the imported type would be lost.
        ExecuteSQL("   UPDATE Trvchr  SET OrgVType=V_Type WHERE code='" & GlCode & "' ", CnnSQL)

        ExecuteSQL("   UPDATE Trvchr   SET V_Type = ( SELECT V_Mstr FROM VoucherTypeLink WHERE code='" & GlCode & "' and (VoucherTypeLink.V_Tran = Trvchr.V_Type and code='" & GlCode & "' )) WHERE code='" & GlCode & "' ", CnnSQL)

        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing and doubles every single quote, so O'Neil becomes O''Neil and the
    ''' value can sit inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

End Class
