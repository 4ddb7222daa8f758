Partial Public Class FrmImportMaster_Ledger_Day

    ' Tally XML day book, read line by line: one TRVCHR row per ledger entry of each VOUCHER.
    ' Tally writes Dr amounts negative; the rows keep Dr positive, Cr negative.
    Private Sub ProcessDayBook_TXT_New(ByVal rPath As String)
        Dim ln As String
        Dim VDate As String = "", VType As String = "", VNo As String = "", Narr As String = "", LedName As String = ""
        Dim Ent As New List(Of String())
        Dim DayID, VchNo As Double

        Dim rs As New VallavexTable
        ' Numbering continues the existing TRVCHR rows for the code: DayID is the highest M_id
        ' plus one, and VchNo is the highest vno, so imported vouchers follow any already present.
        rs.OpenTable("SELECT isnull(max(M_id)+1,1) as MID, isnull(max(vno),0) as vno FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If rs.Rows.Count > 0 Then
            DayID = Val(rs.Value(0, "MID") & "")
            VchNo = Val(rs.Value(0, "vno") & "")
        End If
        rs.Dispose()

        Pb1.Minimum = 0
        Pb1.Maximum = 10000
        Pb1.Visible = True

        Dim reader As New System.IO.StreamReader(rPath)
        While reader.Peek() > -1
            ln = reader.ReadLine()

            If InStr(ln, "<VOUCHER ", CompareMethod.Binary) > 0 Or InStr(ln, "<VOUCHER>", CompareMethod.Binary) > 0 Then
                ' Each opening VOUCHER tag clears all per-voucher state, so nothing from the
                ' previous voucher carries over.
                VDate = "" : VType = "" : VNo = "" : Narr = "" : LedName = ""
                Ent.Clear()
            ElseIf InStr(ln, "<DATE>", CompareMethod.Binary) > 0 And VDate = "" Then
                VDate = TallyValue(ln)
            ElseIf InStr(ln, "<VOUCHERTYPENAME>", CompareMethod.Binary) > 0 Then
                VType = TallyValue(ln)
            ElseIf InStr(ln, "<VOUCHERNUMBER>", CompareMethod.Binary) > 0 Then
                VNo = TallyValue(ln)
            ElseIf InStr(ln, "<NARRATION>", CompareMethod.Binary) > 0 Then
                Narr = TallyValue(ln)
            ElseIf InStr(ln, "<LEDGERNAME>", CompareMethod.Binary) > 0 Then
                LedName = Replace(Replace(Trim(TallyValue(ln)), "'", ""), "|", "\")
            ElseIf InStr(ln, "<AMOUNT>", CompareMethod.Binary) > 0 And LedName <> "" Then
                ' The first AMOUNT after a LEDGERNAME is the entry's; bill and bank allocations follow it.
                Ent.Add({LedName, TallyValue(ln)})
                LedName = ""
            ElseIf InStr(ln, "</VOUCHER>", CompareMethod.Binary) > 0 Then
                ' Every voucher takes the next VchNo even when it has no entries; the number found
                ' in the file is stored as OrgVno.
                VchNo = VchNo + 1
                ' The DATE text is read as year from characters 1 to 4, month from 5 and 6 and day
                ' from 7 and 8, and every row is written with type 1.
                For Each E In Ent
                    ParamCommand("INSERT INTO TRVCHR(m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,AccountID,OrgVno) values(?,?,?,?,1,?,?,?,?,?,?)",
                                 DayID, GlCode, E(0), -Val(E(1)), DateSerial(Val(Mid(VDate, 1, 4)), Val(Mid(VDate, 5, 2)), Val(Mid(VDate, 7, 2))), VchNo, Narr, VType, GetAccID(E(0)), VNo).ExecuteNonQuery()
                    DayID = DayID + 1
                Next
                Ent.Clear()
                ' The bar shows VchNo modulo 10000, so it wraps instead of passing its maximum.
                Pb1.Value = VchNo Mod Pb1.Maximum
                Pb1.Refresh()
                Application.DoEvents()
            End If
        End While
        reader.Close()
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
    End Sub

    ' The text of a one-line Tally element, cleaned as the master readers clean names.
    Private Function TallyValue(ByVal ln As String) As String
        Dim tmpStart As Integer = InStr(ln, ">", CompareMethod.Binary) + 1
        Dim tmpEnd As Integer = InStr(ln, "</", CompareMethod.Binary)
        ' When no "</" follows the first '>', as in a self-closing or multi-line element, InStr
        ' returns 0 and the value is empty.
        If tmpEnd < tmpStart Then Return ""
        TallyValue = Replace(Mid(ln, tmpStart, tmpEnd - tmpStart), "&amp;", "&")
        TallyValue = Replace(TallyValue, "&apos;", "")
        TallyValue = Replace(TallyValue, "&#13;&#10;", "")
        TallyValue = Replace(TallyValue, "&#13;", "")
        TallyValue = Replace(TallyValue, "&#10;", "")
    End Function
End Class
