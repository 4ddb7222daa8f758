Imports System.Data.Odbc
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the first sheet of the TxtPath1 workbook cell by cell through Excel and sends one
    ''' INSERT per voucher row into TRVCHR_&lt;GlCode&gt;, each typed Journal, then rebuilds
    ''' VoucherTypeLink for the code and copies V_Type into OrgVType.
    ''' </summary>
    Sub WingsERPImport_DAYBook()
        Dim Tdr1 As Double
        Dim XL, WB, WS As Object
        XL = CreateObject("Excel.Application")
        XL.Workbooks.Open(TxtPath1.Text)
        WB = XL.ActiveWorkbook
        WS = WB.ActiveSheet
        ' The active sheet is replaced here, so the first worksheet is always the one read.
        WS = WB.Worksheets.Item(1)

        Dim RstTable1 = New VallavexTable
        ' Clearing is offered only when the code already has day-book rows; answering No keeps
        ' them and the new rows are appended after them.
        RstTable1.OpenTable("SELECT top 1 * FROM TRVCHR_" & GlCode & " WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        If RstTable1.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle + " - Question") = MsgBoxResult.Yes Then
                ExecuteSQL("DELETE from trvchr_" & GlCode & " where code='" & GlCode & "'")
            End If
        End If

        Dim m_id As Double
        m_id = 1
        Dim Rstmid As OdbcDataReader = Nothing
        ' Gives max M_id + 1, or 1 when the code has no rows, so new ids follow the kept ones.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR_" & GlCode & " WHERE rtrim(code) = '" & Trim(GlCode) & "' ", Rstmid, CnnSQL)
        Do While Rstmid.Read
            m_id = Val(Rstmid(0) & "")
        Loop
        Rstmid.Close()
        Rstmid = Nothing
        ' The first row of this run, from which a refused day book is taken out again.
        Dim FirstMid As Double = m_id
        Dim Vno As Double
        Vno = 0
        Dim RstTable = New VallavexTable
        ' Vno starts at max vno + 1 and the first row does not advance it, so with max vno 40 the
        ' first imported voucher gets 41.
        RstTable.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR_" & GlCode & " WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If RstTable.Rows.Count > 0 Then
            Vno = Val(RstTable.Value(0, "vno") & "")
        End If
        RstTable = Nothing
        Dim UDesc2 = ""
        Dim VType = ""
        Dim Tparty = ""
        Dim EnteredBy = ""
        Dim RefDT = ""
        Dim RefNo As String = ""
        Pb1.Visible = True
        Pb1.Maximum = WS.UsedRange.Rows.Count + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        Dim VnoRow As Integer
        VnoRow = 1

        ' Looks for the "Voucher No" header in column 3 among rows 1 to the used count minus 1;
        ' data starts on the row after it, and without a header VnoRow stays 1.
        For i As Integer = 1 To WS.UsedRange.Rows.Count - 1
            If Not IsNothing(WS.cells(i, 3).value) Then
                If WS.cells(i, 3).value = "Voucher No" Then
                    VnoRow = i + 1
                    Exit For
                End If
            End If
        Next


        Dim Tbvno As String = ""
        Dim BBillno As String = ""
        Dim Tdate As String
        Dim Tcash As String
        Dim PartyGSTIN As String
        Dim Daybookdate
        For k As Integer = VnoRow To WS.UsedRange.Rows.Count - 1
            If Not IsNothing(WS.cells(k, 3).value) Then

                Tdate = WS.cells(k, 2).value
                ' Day comes from characters 4-5 and month from 1-2 of the cell text, so the cell
                ' must read mm/dd/yyyy; for 03/15/2024 the day is 15, the year 2024, and the month
                ' part is what ChkMonth returns for 03.
                Daybookdate = Mid(Tdate, 4, 2) & "-" & ChkMonth(Mid(Tdate, 1, 2)) & "-" & Mid(Tdate, 7, 4)
                ' A date outside the financial year stops the import: the rows this run inserted,
                ' those with m_id from FirstMid up, are deleted and Excel is closed, leaving
                ' VoucherTypeLink and OrgVType as they were; rows removed by answering Yes above
                ' stay removed.
                If GLSt_Date > Daybookdate Or GLEd_Date < Daybookdate Then
                    Me.Cursor = Cursors.Default
                    ParamCommand("DELETE from trvchr_" & GlCode & " where code=? and m_id>=?", GlCode, FirstMid).ExecuteNonQuery()
                    MsgBox("Please Select Correct Day Book for Corrent Finincial Year...")
                    WB.Close()
                    XL.Quit()
                    Exit Sub
                End If

                Tparty = WS.cells(k, 5).value
                Tcash = WS.cells(k, 5).value
                If UDesc2 = "" Then
                    UDesc2 = WS.cells(k, 10).value

                Else
                    ' The held narration is replaced when column 10 does not contain it, and vno
                    ' advances only when column 3 also differs from the previous row's voucher
                    ' number: rows V1/A, V1/A, V2/B get vnos 41, 41, 42.
                    If InStr(WS.cells(k, 10).value, UDesc2) = 0 Then

                        UDesc2 = WS.cells(k, 10).value

                        If WS.cells(k, 3).value <> Tbvno Then
                            Vno += 1
                        End If
                    End If
                End If

                EnteredBy = ""
                VType = "Journal"
                ' RefDT is spliced unquoted into the INSERT, so the column receives SQL NULL.
                RefDT = "NULL"
                RefNo = ""
                PartyGSTIN = ""
                Tbvno = WS.cells(k, 3).value
                BBillno = WS.cells(k, 3).value
                ' A positive column 8 becomes a negative amount, otherwise column 7 is used: 0 and
                ' 500 give -500, while 300 and blank give 300.
                If Val(WS.cells(k, 8).value) > 0 Then
                    Tdr1 = Val(WS.cells(k, 8).value) * -1

                Else
                    Tdr1 = Val(WS.cells(k, 7).value)
                End If
                ' Party names lose apostrophes and have | turned into \, narration loses
                ' apostrophes, and the voucher number has them doubled and goes into both Narr and
                ' OrgVno.
                ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "(m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values(" & m_id & ",'" & GlCode & "','" & Replace(Replace(Tparty, "'", ""), "|", "\") & "'," & Tdr1 & ",1,'" & Replace(Daybookdate, "'", "''") & "'," & Val(Vno) & ",'" & Replace(UDesc2, "'", "") & "','" & VType & "','" & RefNo & "'," & RefDT & ",'" & PartyGSTIN & "','" & EnteredBy & "','" & Replace(Tbvno, "'", "''") & "','" & Replace(BBillno, "'", "''") & "')")
                m_id += 1
            End If

            ' Advances for every row, including those skipped for a blank column 3.
            Pb1.Value += 1
        Next
        WB.Close()
        XL.Quit()

        RstTable1.OpenTable("SELECT DISTINCT  V_Type aa FROM trvchr_" & GlCode & " WHERE code ='" & GlCode & "'  ORDER BY aa", CnnSQL)
        Dim Strsql As String
        Dim Vsearch As String
        If RstTable1.Rows.Count > 0 Then

            ExecuteSQL("Delete from VoucherTypeLink where Code='" & GlCode & "'", CnnSQL)
            Vsearch = ""
            For i As Integer = 0 To RstTable1.Rows.Count - 1
                ' Types are matched by substring, so any type containing Cash Receipt or Cash
                ' Payment links to that master and all others link to Journal.
                If InStr(RstTable1.Rows(i).Item("aa").ToString, ("Cash Receipt")) > 0 Then
                    Vsearch = "Cash Receipt"
                Else
                    If InStr(RstTable1.Rows(i).Item("aa").ToString, ("Cash Payment")) > 0 Then
                        Vsearch = "Cash Payment"
                    Else
                        Vsearch = "Journal"
                    End If
                End If
                Strsql = "Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & Vsearch & "','" & RstTable1.Rows(i).Item("aa").ToString & "')"

                ExecuteSQL(Strsql, CnnSQL)
            Next
        End If
        ' Covers every row of the code, not only the rows just inserted.
        Strsql = "   UPDATE Trvchr_" & GlCode & "  SET OrgVType=V_Type WHERE code='" & GlCode & "' "
        ExecuteSQL(Strsql, CnnSQL)
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()
    End Sub
End Class
