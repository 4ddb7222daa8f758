Imports System.Data.Odbc

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the first worksheet like JALRIVIAXlsImport_DayBook but writes to the table TRVCHR_
    ''' followed by GlCode. It asks once for the date layout, sends rows in batches, and does not
    ''' fill POS or AccountID.
    ''' </summary>
    Public Sub JALRIVIAXlsImport_DayBook_New()

        Dim ObjXL, ObjWB, ObjsHT As Object
        Dim obj As OdbcDataReader
        Dim SQL As String
        Dim AccName, Ex1, VType, EnteredBy, amt2, RefNo, PartyGSTIN, RefDT As String
        Dim Cnt As Integer
        Dim i, i_id As Integer
        Dim MaxId, Amt, VchNo As Double
        Dim date1, OrgVno As Object
        Dim sTyp As String
        Dim strDtFrom As String

        ObjXL = CreateObject("Excel.Application")
        ObjXL.Workbooks.Open(Me.TxtPath1.Text)
        ObjWB = ObjXL.ActiveWorkbook
        ObjsHT = ObjWB.ActiveSheet
        ObjsHT = ObjWB.Worksheets.Item(1)

        Dim rs As New VallavexTable
        rs.OpenTable("SELECT top 1 * FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)

        If rs.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & " - Question") = MsgBoxResult.Yes Then
                ExecuteSQL("DELETE from trvchr_" & GlCode & "  where code='" & GlCode & "'")
            End If
        End If

        ' The connection is opened before the reader if it is closed.
        If CnnSQL.State = ConnectionState.Closed Then CnnSQL.Open()

        obj = Nothing
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "' ", obj, CnnSQL)

        While obj.Read
            MaxId = Val(obj(0) & "")
        End While
        obj.Close()
        obj = Nothing

        VchNo = 0

        Dim r1 As New VallavexTable
        r1.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If r1.Rows.Count > 0 Then
            VchNo = Val(r1.Value(0, "vno") & "")
        End If

        r1 = Nothing

        Cnt = 0
        SQL = ""
        Ex1 = ""
        VType = ""
        AccName = ""
        EnteredBy = ""
        RefDT = ""
        RefNo = ""
        Pb1.Visible = True
        Pb1.Maximum = ObjsHT.UsedRange.Rows.Count + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        strDtFrom = ""
        For i = 2 To ObjsHT.UsedRange.Rows.Count
            If Not IsNothing(ObjsHT.Cells(i, 1).value) Then

                ' The question is asked only for a row whose characters 1–2 differ from 4–5, since
                ' equal parts cannot tell the layouts apart. Answering No to both boxes leaves
                ' strDtFrom empty, so later such rows ask again.
                If Mid(ObjsHT.Cells(i, 1).value, 1, 2) <> Mid(ObjsHT.Cells(i, 1).value, 4, 2) And strDtFrom = "" Then
                    If MsgBox("Your Excel Date Format is (dd-MM-yyyy) :- " & Mid(ObjsHT.Cells(i, 1).value, 1, 2) & "-" & Mid(ObjsHT.Cells(i, 1).value, 4, 2) & "-" & Mid(ObjsHT.Cells(i, 1).value, 7, 4), MsgBoxStyle.YesNo, "Information") = MsgBoxResult.Yes Then
                        strDtFrom = "DMY"
                    Else
                        If MsgBox("Your Excel Date Format is (MM-dd-yyyy) :- " & Mid(ObjsHT.Cells(i, 1).value, 4, 2) & "-" & Mid(ObjsHT.Cells(i, 1).value, 1, 2) & "-" & Mid(ObjsHT.Cells(i, 1).value, 7, 4), MsgBoxStyle.YesNo, "Information") = MsgBoxResult.Yes Then
                            strDtFrom = "MDY"
                        End If
                    End If
                End If

                If strDtFrom = "DMY" Then
                    ' DMY takes the day from characters 1–2 and sends 4–5 through ChkMonth, MDY
                    ' swaps the two, and an undecided layout stores the raw cell value.
                    date1 = Mid(ObjsHT.Cells(i, 1).value, 1, 2) & "-" & ChkMonth(Mid(ObjsHT.Cells(i, 1).value, 4, 2)) & "-" & Mid(ObjsHT.Cells(i, 1).value, 7, 4)
                ElseIf strDtFrom = "MDY" Then
                    date1 = Mid(ObjsHT.Cells(i, 1).value, 4, 2) & "-" & ChkMonth(Mid(ObjsHT.Cells(i, 1).value, 1, 2)) & "-" & Mid(ObjsHT.Cells(i, 1).value, 7, 4)
                Else
                    date1 = ObjsHT.Cells(i, 1).value
                End If

                AccName = ObjsHT.Cells(i, 3).value
                Amt = Val(ObjsHT.Cells(i, 2).value)
                Ex1 = ObjsHT.Cells(i, 6).value
                VType = ObjsHT.Cells(i, 9).value
                EnteredBy = ObjsHT.Cells(i, 10).value
                OrgVno = ObjsHT.Cells(i, 11).value
                amt2 = ObjsHT.Cells(i, 7).value
                ' Column E uses the DMY order only when DMY was chosen; otherwise, even while
                ' undecided, it is read in MDY order.
                If Not IsNothing(ObjsHT.Cells(i, 5).value) And strDtFrom = "DMY" Then
                    RefDT = "'" & Mid(ObjsHT.Cells(i, 5).value, 1, 2) & "-" & ChkMonth(Mid(ObjsHT.Cells(i, 5).value, 4, 2)) & "-" & Mid(ObjsHT.Cells(i, 5).value, 7, 4) & "'"
                ElseIf Not IsNothing(ObjsHT.Cells(i, 5).value) Then
                    RefDT = "'" & Replace(Mid(ObjsHT.Cells(i, 5).value, 4, 2) & "-" & ChkMonth(Mid(ObjsHT.Cells(i, 5).value, 1, 2)) & "-" & Mid(ObjsHT.Cells(i, 5).value, 7, 4), "'", "''") & "'"
                Else
                    RefDT = "NULL"
                End If

                RefNo = ObjsHT.Cells(i, 4).value

                ' sTyp starts as Nothing, which equals "", so the first row sets it; appending ""
                ' lets an empty column K compare as text.
                If sTyp = "" Then
                    sTyp = ObjsHT.Cells(i, 11).value
                Else
                    If sTyp = ObjsHT.Cells(i, 11).value & "" Then
                        OrgVno = ""
                    Else
                        sTyp = ObjsHT.Cells(i, 11).value
                        OrgVno = ObjsHT.Cells(i, 11).value
                        VchNo = VchNo + 1
                    End If
                End If

                PartyGSTIN = ObjsHT.Cells(i, 8).value

                ' Each row is added as a value tuple with a trailing comma, which is cut off
                ' before the statement runs.
                SQL = SQL & "(" & MaxId & ",'" & GlCode & "','" & Replace(Replace(AccName, "'", ""), "|", "\") & "'," & Amt & ",1,'" & Replace(date1 & "", "'", "''") & "'," & Val(VchNo) & ",'" & Replace(Ex1, "'", "") & "','" & Replace(VType, "'", "''") & "','" & Replace(RefNo, "'", "''") & "'," & RefDT & ",'" & Replace(PartyGSTIN, "'", "''") & "','" & Replace(EnteredBy, "'", "''") & "','" & Replace(sTyp, "'", "''") & "','" & Replace(OrgVno & "", "'", "''") & "'),"
                Cnt = Cnt + 1
                ' Batches stop at 1000 tuples, which is SQL Server's limit for one VALUES list;
                ' 2,500 rows run as 1000, 1000 and 500.
                If Cnt >= 1000 Then
                    SQL = Mid(SQL, 1, Len(SQL) - 1)
                    ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "  (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & SQL & "")
                    SQL = ""
                    Cnt = 0
                End If
                ' MaxId rises for every row, whichever batch the row lands in.
                MaxId = MaxId + 1
            End If
            Pb1.Value = Pb1.Value + 1
        Next
        ' Sends the last partial batch, if any rows remain.
        If SQL <> "" Then
            SQL = Mid(SQL, 1, Len(SQL) - 1)
            ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "  (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & SQL & "")
        End If

        ' VoucherTypeLink is rebuilt from every type now in the table for this code, so types from
        ' rows kept from earlier imports are included.
        rs.OpenTable("Select Distinct V_Type from Trvchr_" & GlCode & "  Where Code='" & GlCode & "' order by v_type", CnnSQL)

        If rs.Rows.Count > 0 Then

            ExecuteSQL("Delete from VoucherTypeLink where code='" & GlCode & "'", CnnSQL)

            For i_id = 0 To rs.Rows.Count - 1
                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & Replace(rs.Rows(i_id)("v_Type").ToString, "'", "''") & "','" & Replace(rs.Rows(i_id)("v_Type").ToString, "'", "''") & "')", CnnSQL)
            Next

        End If

        ObjXL.Application.Workbooks.Close()
        ObjXL.Quit()
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()
    End Sub
End Class
