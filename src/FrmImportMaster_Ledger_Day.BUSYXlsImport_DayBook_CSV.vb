Imports System.Data.Odbc
Imports System.IO

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

#Region "Ledger Data Import - Day Book"

    ''' <summary>
    ''' Imports the day book from DataMigration.csv in the startup folder into the per-company table
    ''' named TRVCHR_ followed by GlCode, after calling CreateCSVFor_BusyDayBook. Lines are gathered
    ''' into multi-row inserts and queued U_Desc2 updates that run in batches.
    ''' </summary>
    Sub BUSYXlsImport_DayBook_CSV()
        Call CreateCSVFor_BusyDayBook()
        Dim date1 As String, dk As Double, PartyGSTIN As String, LineArr() As String
        Dim Cnt1 As Integer 'For day book
        Dim Strline As String, objReader As StreamReader, Remarks As String, strInsert2 As String
        Dim vdate As Date, AccName As String, VType As String, day_query As String, EnteredBy As String
        Dim i As Integer, j As Integer, counter As Integer, Skip_Start As Boolean, RefNo, RefDT As String, PUREPARTY As String

        Dim trvchrrs As New VallavexTable
        trvchrrs.OpenTable("SELECT top 1 * FROM TRVCHR_" & ModMain.GlCode & " WHERE rtrim(code) = '" & Trim(ModMain.GlCode) & "'", CnnSQL)
        If trvchrrs.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & " - Question") = vbYes Then
                ExecuteSQL("DELETE from trvchr_" & ModMain.GlCode & "  where code='" & ModMain.GlCode & "'")
            End If
        End If

        Dim rsTemp As OdbcDataReader = Nothing, m_id_Dayb As Double
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR_" & ModMain.GlCode & "  WHERE rtrim(code) = '" & Trim(ModMain.GlCode) & "' ", rsTemp, ModMain.CnnSQL)
        While rsTemp.Read
            m_id_Dayb = Val(rsTemp.Item(0) & "")
        End While
        rsTemp.Close()
        rsTemp = Nothing

        ' V_No_M_Id starts at max(vno), which is 0 for an empty table, so the first dated line
        ' raises it to 1 before its rows are queued.
        Dim V_No_M_Id As Double = 0
        Dim rs_m_id As New VallavexTable
        rs_m_id.OpenTable("SELECT isnull(max(vno),0) as vno FROM TRVCHR_" & ModMain.GlCode & "  WHERE rtrim(code) = '" & Trim(ModMain.GlCode) & "' ", CnnSQL)
        If rs_m_id.Rows.Count > 0 Then
            V_No_M_Id = Val(rs_m_id.Value(0, "vno") & "")
        End If
        rs_m_id = Nothing

        Remarks = ""
        VType = ""
        AccName = ""
        EnteredBy = ""
        RefDT = ""
        RefNo = ""
        Cnt1 = 0
        strInsert2 = ""
        counter = 0
        day_query = ""
        ' ReadAllLines is used only for the line count that sizes the progress bar. LineArr is
        ' then reused below for the fields of each line.
        LineArr = System.IO.File.ReadAllLines(Application.StartupPath & "\DataMigration.csv")

        Pb1.Visible = True
        Pb1.Maximum = LineArr.Length + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        i = 1

        Dim Narr As String = ""
        Dim OrgVno As String = ""

        objReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\DataMigration.csv")
        Do While objReader.EndOfStream = False
            Strline = objReader.ReadLine()
            ' Single quotes are stripped from the whole line before splitting, so field values
            ' contain none when placed in quoted SQL literals. The split breaks on every comma, so
            ' a field cannot itself hold one.
            LineArr = Split(Replace(Strline, "'", ""), ",")

            ' Lines before the header whose first field is "Date" (in any case) are skipped. The
            ' header itself is consumed by reading the next line, and from then on every line must
            ' split into at least six fields.
            If UCase(Trim(LineArr(0))) = "DATE" Then
                Strline = objReader.ReadLine()
                LineArr = Split(Replace(Strline, "'", ""), ",")
                Skip_Start = True
            End If
            ' The first data line with fields 3, 4 and 5 all blank ends the import.
            If Skip_Start = True AndAlso (Trim(LineArr(5)) = "" And Trim(LineArr(4)) = "" And Trim(LineArr(3)) = "") Then Exit Do
            If Skip_Start = True AndAlso (LineArr(5) <> "" Or Trim(LineArr(4)) <> "") Then
                Dim EntryAt As String = ""

                If Trim(LineArr(0)) <> "" Then
                    ' Here the day is characters 1-2 and the month 4-5, so "15/03/2024" becomes
                    ' "15-" & ChkMonth("03") & "-2024". vdate holds it as a Date for the range
                    ' check, while date1 keeps the text for the insert.
                    vdate = Mid(LineArr(0), 1, 2) & "-" & ChkMonth(Mid(LineArr(0), 4, 2)) & "-" & Mid(LineArr(0), 7, 4)
                    date1 = Mid(LineArr(0), 1, 2) & "-" & ChkMonth(Mid(LineArr(0), 4, 2)) & "-" & Mid(LineArr(0), 7, 4)
                    ' A date outside the financial year ends the import. Text still queued in
                    ' day_query and strInsert2 is discarded, and only batches already executed
                    ' remain in the table.
                    If GLSt_Date > vdate Or GLEd_Date < vdate Then '"DD-MMM-YYYY"
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        MsgBox("Please Select Correct Day Book for Corrent Finincial Year...")
                        Exit Sub
                    End If
                End If
                AccName = LineArr(3)
                ' Field 4 is debit and field 5 credit. A larger debit is stored as a positive
                ' amount; otherwise the credit is negated, so "0","750" gives -750. Equal amounts
                ' also add the account name to Remarks.
                If Val(Replace(LineArr(4), ",", "")) > Val(Replace(LineArr(5), ",", "")) Then
                    dk = Val(Replace(LineArr(4), ",", ""))
                Else
                    dk = Val(Replace(LineArr(5), ",", "")) * -1
                End If
                If Val(Replace(LineArr(4), ",", "")) = Val(Replace(LineArr(5), ",", "")) Then Remarks = Remarks & LineArr(3) & ","

                If Trim(LineArr(1)) <> "" Then VType = LineArr(1)
                EnteredBy = ""
                If Trim(LineArr(0)) <> "" Then
                    ' Narr and OrgVno take field 2 only on dated lines, so undated lines reuse
                    ' their voucher's values.
                    Narr = LineArr(2)
                    OrgVno = LineArr(2)
                End If

                PUREPARTY = LineArr(3)
                RefDT = "NULL"
                RefNo = ""
                ' Both branches behave alike, so each dated line closes the previous voucher. A
                ' non-empty Remarks list, minus its trailing comma, is queued as an update for
                ' that voucher's Vno, and then the number advances.
                If V_No_M_Id <> 1 And Trim(LineArr(0)) <> "" Then
                    If Len(Remarks) > 0 Then
                        Remarks = Mid(Remarks, 1, Len(Remarks) - 1)
                        Cnt1 = Cnt1 + 1
                        strInsert2 = strInsert2 & "Update Trvchr_" & ModMain.GlCode & "  Set U_Desc2='" & Remarks & "' where code='" & ModMain.GlCode & "' and Vno=" & V_No_M_Id & vbNewLine
                    End If
                    Remarks = ""
                    V_No_M_Id = V_No_M_Id + 1
                ElseIf Trim(LineArr(0)) <> "" Then
                    If Len(Remarks) > 0 Then
                        Remarks = Mid(Remarks, 1, Len(Remarks) - 1)
                        Cnt1 = Cnt1 + 1
                        strInsert2 = strInsert2 & "Update Trvchr_" & ModMain.GlCode & "  Set U_Desc2='" & Remarks & "' where code='" & ModMain.GlCode & "' and Vno=" & V_No_M_Id & vbNewLine
                    End If
                    Remarks = ""
                    V_No_M_Id = V_No_M_Id + 1
                End If

                PartyGSTIN = ""
                If dk <> 0 Then
                    ' One VALUES tuple is built for each non-zero line. At 1000 tuples, the row
                    ' limit of a single SQL Server INSERT ... VALUES, the batch is sent. The
                    ' queued U_Desc2 updates run after it, so the rows they target already exist.
                    day_query = day_query & "(" & m_id_Dayb & ",'" & ModMain.GlCode & "','" & Replace(Replace(AccName, "'", ""), "|", "\") & "'," & dk & ",1,'" & date1 & "'," & Val(V_No_M_Id) & ",'" & Replace(Remarks, "'", "") & "','" & VType & "','" & RefNo & "'," & RefDT & ",'" & PartyGSTIN & "','" & EnteredBy & "','" & Narr & "','" & OrgVno & "'),"
                    counter = counter + 1
                    If counter >= 1000 Then
                        day_query = Mid(day_query, 1, Len(day_query) - 1)
                        ExecuteSQL("INSERT INTO TRVCHR_" & ModMain.GlCode & " (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & day_query & "")
                        day_query = ""
                        ExecuteSQL(strInsert2, ModMain.CnnSQL)
                        strInsert2 = ""

                        counter = 0
                    End If
                End If
                ' m_id advances for every counted line, whether it was inserted or not.
                m_id_Dayb = m_id_Dayb + 1
            End If
            Pb1.Value = Pb1.Value + 1
            Pb1.Refresh()
            Application.DoEvents()
        Loop
        objReader.Close()

        ' Sends the last partial batch after dropping its trailing comma.
        If day_query <> "" Then
            day_query = Mid(day_query, 1, Len(day_query) - 1)
            ExecuteSQL("INSERT INTO TRVCHR_" & ModMain.GlCode & " (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & day_query & "")

        End If

        ' Names gathered after the last dated line go to the last voucher number.
        If Len(Remarks) > 0 Then
            Remarks = Mid(Remarks, 1, Len(Remarks) - 1)
            strInsert2 = strInsert2 & "Update Trvchr_" & ModMain.GlCode & "  Set U_Desc2='" & Remarks & "' where code='" & ModMain.GlCode & "' and Vno=" & V_No_M_Id & vbNewLine
        End If
        ExecuteSQL(strInsert2, ModMain.CnnSQL)

        trvchrrs.OpenTable("SELECT DISTINCT  V_Type aa FROM trvchr_" & ModMain.GlCode & "  WHERE code ='" & ModMain.GlCode & "'  ORDER BY aa", ModMain.CnnSQL)

        If trvchrrs.Rows.Count > 0 Then
            ExecuteSQL("Delete from VoucherTypeLink where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
            Dim Bankrcpt As String = ""
            For j = 0 To trvchrrs.Rows.Count - 1

                ' The first substring hit wins in this order, so "Purc Rcpt" maps to Bank Receipt.
                ' Types that match nothing become Journal.
                If InStr(trvchrrs.Rows(j).Item("aa").ToString, "Rcpt") > 0 Then
                    Bankrcpt = "Bank Receipt"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "Pymt") > 0 Then
                    Bankrcpt = "Bank Payment"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "Cntr") > 0 Then
                    Bankrcpt = "Contra"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "Jrnl") > 0 Then
                    Bankrcpt = "Journal"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "PrRt") > 0 Then
                    Bankrcpt = "Purchase Return"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "SlRt") > 0 Then
                    Bankrcpt = "Sale Return"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "Sale") > 0 Then
                    Bankrcpt = "Sales"

                ElseIf InStr(trvchrrs.Rows(j).Item("aa").ToString, "Purc") > 0 Then
                    Bankrcpt = "Purchase"

                Else
                    Bankrcpt = "Journal"

                End If
                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & ModMain.GlCode & "','" & Bankrcpt & "','" & trvchrrs.Rows(j).Item("aa").ToString & "')", ModMain.CnnSQL)

            Next
        End If


        ' OrgVType is copied before V_Type is overwritten with the mapped master name from
        ' VoucherTypeLink.
        ExecuteSQL("   UPDATE Trvchr_" & ModMain.GlCode & "   SET OrgVType=V_Type WHERE code='" & ModMain.GlCode & "' ", ModMain.CnnSQL)
        ExecuteSQL("   UPDATE Trvchr_" & ModMain.GlCode & "    SET V_Type = ( SELECT V_Mstr FROM VoucherTypeLink WHERE code='" & ModMain.GlCode & "' and (VoucherTypeLink.V_Tran = Trvchr_" & ModMain.GlCode & ".V_Type and code='" & ModMain.GlCode & "' )) WHERE code='" & ModMain.GlCode & "' ", ModMain.CnnSQL)

        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()

    End Sub


#End Region


End Class
