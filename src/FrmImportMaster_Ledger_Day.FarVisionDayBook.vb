Partial Public Class FrmImportMaster_Ledger_Day

    ' FarVision day book, sheet 1, from the row after the one whose column A is "Date": A date
    ' (dd/mm/yyyy), B voucher type, C voucher no, D account, E Dr, F Cr, G narration. A, B and C
    ' are given on a voucher's first line only. Opt1 and Opt3 read the cells; Opt2 (Saxenaji's
    ' export) is saved as CSV first and read as text.
    Private Sub ProcessDayBook_FARVisionFormat3_Pridador()
        Dim XL As Object = CreateObject("Excel.Application")
        Dim WS As Object = XL.Workbooks.Open(TxtPath1.Text).Worksheets.Item(1)
        Dim Lines As New List(Of String())
        For k As Integer = 1 To WS.UsedRange.Rows.Count
            Dim F(6) As String
            For c As Integer = 0 To 6
                Dim V As Object = WS.Cells(k, c + 1).value
                F(c) = If(TypeOf V Is Date, Format(V, "dd/MM/yyyy"), V & "")
            Next
            Lines.Add(F)
        Next
        XL.Workbooks.Close()
        XL.Quit()
        FarVisionDayBook(Lines)
    End Sub

    ' Saves TxtPath1 as FarVisionDayBook.csv beside the program, dates shown as dd/mm/yyyy.
    Private Sub ProcessDayBook_Saxenaji()
        Dim XL As Object = CreateObject("Excel.Application")
        XL.DisplayAlerts = False
        Dim Book As Object = XL.Workbooks.Open(TxtPath1.Text)
        Dim WS As Object = Book.Sheets(1)
        WS.Range("A1", "A" & WS.UsedRange.Rows.Count).NumberFormat = "dd/mm/yyyy;@"
        Book.SaveAs(Application.StartupPath & "\FarVisionDayBook.csv", Microsoft.Office.Interop.Excel.XlFileFormat.xlCSV)
        Book.Close()
        XL.Quit()
    End Sub

    Private Sub ProcessDayBook_FARVisionFormat4_CSV()
        Dim Lines As New List(Of String())
        Using CSV As New FileIO.TextFieldParser(Application.StartupPath & "\FarVisionDayBook.csv", System.Text.Encoding.GetEncoding(1252))
            CSV.SetDelimiters(",")
            Do While Not CSV.EndOfData
                Dim F() As String = CSV.ReadFields()
                ReDim Preserve F(6)
                Lines.Add(F)
            Loop
        End Using
        FarVisionDayBook(Lines)
    End Sub

    ' Writes the lines into Trvchr_<code> (amount Dr - Cr); a date outside the year refuses the
    ' whole day book before anything is written. Then, as the other import types do after
    ' reading, the summary and the group settings (Maacct22, which gives cash and bank accounts
    ' their day-wise balances on finishing).
    Private Sub FarVisionDayBook(ByVal Lines As List(Of String()))
        Dim Rd As Odbc.OdbcDataReader = ParamCommand("SELECT count(*), isnull(max(M_id),0), isnull(max(vno),0) FROM trvchr_" & GlCode & " WHERE code=?", GlCode).ExecuteReader()
        Rd.Read()
        Dim Found As Boolean = Rd(0) > 0, Id As Double = Rd(1), Vno As Double = Rd(2)
        Rd.Close()
        If Found Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, GLMDATitle & " - Question") = MsgBoxResult.Yes Then
                ParamCommand("DELETE from trvchr_" & GlCode & " where code=?", GlCode).ExecuteNonQuery()
                Id = 0
                Vno = 0
            End If
        End If

        Dim Rows As New List(Of Object())
        Dim Head As Boolean, D As Date, VType As String = "", VchNo As String = ""
        For Each F In Lines
            If Head And Trim(F(3) & "") <> "" Then
                If Trim(F(0) & "") <> "" Then
                    D = CDate(Mid(F(0), 1, 2) & "-" & ChkMonth(Mid(F(0), 4, 2)) & "-" & Mid(F(0), 7, 4))
                    Vno = Vno + 1
                    VType = Trim(F(1) & "")
                    VchNo = Trim(F(2) & "")
                End If
                If GLSt_Date > D Or GLEd_Date < D Then
                    Me.Cursor = Cursors.Default
                    MsgBox("Please Select Correct Day Book for Corrent Finincial Year...")
                    Exit Sub
                End If
                Id = Id + 1
                Rows.Add(New Object() {Id, GlCode, Trim(F(3)), Val(Replace(F(4) & "", ",", "")) - Val(Replace(F(5) & "", ",", "")), D, Vno, Trim(F(6) & ""), VType, VchNo, VchNo})
            End If
            If UCase(Trim(F(0) & "")) = "DATE" Then Head = True
        Next
        For Each R In Rows
            ParamCommand("INSERT INTO trvchr_" & GlCode & " (m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,Narr,OrgVno) values (?,?,?,?,1,?,?,?,?,?,?)", R).ExecuteNonQuery()
        Next

        ParamCommand("Delete from VoucherTypeLink where Code=?", GlCode).ExecuteNonQuery()
        ParamCommand("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) Select Distinct code,V_Type,V_Type from trvchr_" & GlCode & " Where code=?", GlCode).ExecuteNonQuery()
        ParamCommand("UPDATE trvchr_" & GlCode & " SET OrgVType=V_Type WHERE code=?", GlCode).ExecuteNonQuery()
        Fill_AccSmry()
        SetAcSettings()
    End Sub
End Class
