Imports System.IO
Imports System.Data.Odbc

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports the pipe-separated text file FN into the table TRVCHR_ followed by GlCode, using the
    ''' same column order as the Excel imports but with zero-based fields. Batching, voucher
    ''' numbering and the VoucherTypeLink rebuild follow JALRIVIAXlsImport_DayBook_New.
    ''' </summary>
    Public Sub JALRIVIAXlsImport_DayBook_New_CSV(ByVal FN As String)
        Dim MaxId As Double, Recno As Double, Series As String

        Dim Cnt As Integer = 0
        Dim PartyGSTIN As String
        Dim InsM As String = ""
        Dim partG As String = ""
        Dim NodeName As String = ""
        Dim Vtype As String = ""

        Dim RefNo As String = ""
        Dim DateString As String
        Dim DateFormat As String = ""
        Dim ExtraCol As String
        Dim RefDT As String = ""
        Dim EnteredBy As String = ""
        Dim VchNo As Double = 0

        Dim RsT1 As New VallavexTable
        With RsT1
            .OpenTable("SELECT top 1 * FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
            If .Rows.Count > 0 Then
                If MsgBox("Do you want to clear Daybook first.", vbQuestion + vbYesNo, GLMDATitle & " - Question") = vbYes Then
                    ExecuteSQL("DELETE from trvchr_" & GlCode & "  where code='" & GlCode & "'")
                End If
            End If
        End With

        Dim Dr As OdbcDataReader = Nothing
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "' ", Dr, CnnSQL)
        While Dr.Read = True
            MaxId = Val(Dr(0) & "")
        End While
        Dr.Close() : Dr = Nothing

        Dim rsT As New VallavexTable
        RsT.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR_" & GlCode & "  WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If RsT.Rows.Count > 0 Then
            VchNo = Val(RsT.Value(0, "vno") & "")
        End If
        RsT = Nothing

        Dim objReader As StreamReader
        Dim strLine As String
        Dim xx() As String, Amt As Double, OrgVno As Object, AmtVal As Double

        objReader = My.Computer.FileSystem.OpenTextFileReader(FN)
        Do While objReader.EndOfStream = False
' The first line, and any line whose first field is "Date", jumps back here to read the next line
' without inserting anything.
LL1:
            strLine = objReader.ReadLine()

            ' Apostrophes are removed from the whole line before splitting, so no field needs
            ' escaping later. Each data line needs at least 11 fields, because xx(10) is read.
            xx = Split(Replace(strLine, "'", ""), "|")
            Recno += 1

            If Recno = 1 Or xx(0) = "Date" Then GoTo LL1
            If xx(0) <> "" Then
                ' The same once-only date-layout question as the Excel import, asked from the
                ' first field.
                If Mid(xx(0), 1, 2) <> Mid(xx(0), 4, 2) And DateFormat = "" Then
                    If MsgBox("Your Excel Date Format is (dd-MM-yyyy) :- " & Mid(xx(0), 1, 2) & "-" & Mid(xx(0), 4, 2) & "-" & Mid(xx(0), 7, 4), vbYesNo, "Information") = vbYes Then
                        DateFormat = "DMY"
                    Else
                        If MsgBox("Your Excel Date Format is (MM-dd-yyyy) :- " & Mid(xx(0), 4, 2) & "-" & Mid(xx(0), 1, 2) & "-" & Mid(xx(0), 7, 4), vbYesNo, "Information") = vbYes Then
                            DateFormat = "MDY"
                        End If
                    End If
                End If

                If DateFormat = "DMY" Then
                    DateString = Mid(xx(0), 1, 2) & "-" & ChkMonth(Mid(xx(0), 4, 2)) & "-" & Mid(xx(0), 7, 4)
                ElseIf DateFormat = "MDY" Then
                    DateString = Mid(xx(0), 4, 2) & "-" & ChkMonth(Mid(xx(0), 1, 2)) & "-" & Mid(xx(0), 7, 4)
                Else
                    DateString = xx(0)
                End If

                NodeName = xx(2)
                ' A bracketed amount is negative: "(1,250.00)" gives 1250 and then −1250. Plain
                ' amounts drop commas and go through Val.
                If InStr(xx(1), "(") > 0 Then
                    Amt = CDbl(Replace(Replace(xx(1), "(", ""), ")", "")) * -1
                    AmtVal = Val(Replace(Amt, ",", ""))
                Else
                    Amt = Val(Replace(xx(1), ",", ""))
                    AmtVal = Val(Replace(Amt, ",", ""))
                End If

                partG = xx(5)
                Vtype = xx(8)
                EnteredBy = xx(9)
                OrgVno = xx(10)
                ExtraCol = xx(6)
                If xx(4) <> "" Then
                    If DateFormat = "DMY" Then
                        RefDT = "'" & Mid(xx(4), 1, 2) & "-" & ChkMonth(Mid(xx(4), 4, 2)) & "-" & Mid(xx(4), 7, 4) & "'"
                    ElseIf DateFormat = "MDY" Then
                        RefDT = "'" & Mid(xx(4), 4, 2) & "-" & ChkMonth(Mid(xx(4), 1, 2)) & "-" & Mid(xx(4), 7, 4) & "'"
                    Else
                        ' With no layout chosen, the reference date field is stored as it stands,
                        ' in quotes.
                        RefDT = "'" & xx(4) & "'"
                    End If
                Else : RefDT = "NULL"
                End If

                RefNo = xx(3)

                ' Series starts as Nothing, so the first data row sets it; each later change in
                ' field 10 raises VchNo, and OrgVno is kept only on a voucher's first row.
                If Series = "" Then
                    Series = xx(10)
                Else
                    If Series = xx(10) Then
                        OrgVno = ""
                    Else
                        Series = xx(10)
                        OrgVno = xx(10)
                        VchNo += 1
                    End If
                End If

                PartyGSTIN = xx(7)

                ' Only NodeName and partG are cleaned here; the other fields rely on the
                ' apostrophe removal done at the split.
                InsM = InsM & "(" & MaxId & ",'" & GlCode & "','" & Replace(Replace((NodeName), "'", ""), "|", "\") & "'," & AmtVal & ",1,'" & DateString & "'," & Val(VchNo) & ",'" & Replace(partG, "'", "") & "','" & Vtype & "','" & RefNo & "'," & RefDT & ",'" & PartyGSTIN & "','" & EnteredBy & "','" & Series & "','" & OrgVno & "'),"

                MaxId += 1
                Cnt += 1
                If Cnt >= 1000 Then
                    InsM = Mid(InsM, 1, Len(InsM) - 1)
                    ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "  (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & InsM & "")
                    ' LblTot grows by 1000 after each full batch; the final partial batch is not
                    ' added to it.
                    LblTot.Text = Val(LblTot.Text) + Cnt
                    LblTot.Refresh()
                    InsM = ""
                    Cnt = 0
                End If

            End If
        Loop

        If Not (InsM = "") Then
            InsM = Mid(InsM, 1, Len(InsM) - 1)
            ExecuteSQL("INSERT INTO TRVCHR_" & GlCode & "  (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values" & InsM & "")
        End If

        With RsT1
            ' Reuses RsT1 to list the distinct types, which also covers rows kept when the clear
            ' was declined.
            .OpenTable("Select Distinct V_Type from Trvchr_" & GlCode & "  Where Code='" & GlCode & "' order by v_type", CnnSQL)
            If .Rows.Count > 0 Then
                ExecuteSQL("Delete from VoucherTypeLink where code='" & GlCode & "'", CnnSQL)
                For I As Integer = 0 To RsT1.Rows.Count - 1
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & RsT1.Rows(I)("v_Type").ToString & "','" & RsT1.Rows(I)("v_Type").ToString & "')", CnnSQL)
                Next
            End If
        End With
        ' Pb1 is not stepped per line in this import; it is only set to its maximum here.
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh() : System.Windows.Forms.Application.DoEvents()

    End Sub

End Class
