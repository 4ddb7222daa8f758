' Rebuilds a per-day ledger of running balances for each cash and bank account of the company
' identified by GlCode, then records that an import ran. Create_DateWiseCashBankAc_New removes
' unused zero-balance accounts and clears AccDateWiseDetail for the code. For each cash or bank
' account it inserts one row per day of the year, merges in that day's voucher totals from
' trvchr_<code>, then chains opening and closing balances day by day. It finishes by calling
' UpdateImpDataTime, which keeps one DATAIMP row in U_Misc per code with a timestamp and a run
' counter.
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Public Sub Create_DateWiseCashBankAc_New()
        Dim RsJvUnique As New VallavexTable
        Dim RsTemp As New VallavexTable
        Dim RsVoucherTotal As New VallavexTable
        Dim FromDate As Date
        Dim Fld As String
        ' Only accounts with no voucher rows and with both Amount and Amount1 at zero are removed.
        ExecuteSQL("delete FROM maacct_" & GlCode & " WHERE  code = '" & Trim(GlCode) & "' and  m_id NOT IN (SELECT DISTINCT       accountid " & vbTab & vbTab & "FROM trvchr_" & GlCode & " where code  = '" & Trim(GlCode) & "') AND Amount=0 AND Amount1=0", CnnSQL)
        ExecuteSQL("Delete from  AccDateWiseDetail Where Code ='" & GlCode & "'", CnnSQL)
        ' Amount is taken as each account's opening balance for the first day of the year.
        RsJvUnique.OpenTable(" SELECT M_id,Amount FROM maacct_" & GlCode & " WHERE Code='" & GlCode & "' and  (postype='Cash' OR Postype='Bank Accounts')  ", CnnSQL)
        If RsJvUnique.Rows.Count > 0 Then
            GLYear = GLAss_Yr
            Dim i As Integer
            For i = 0 To RsJvUnique.Rows.Count - 1
                ' The year starts on 1 April of the first four characters of GLYear minus one, so
                ' a GLYear beginning "2018" gives 01-Apr-2017.
                FromDate = CDate("01-Apr-" & (Mid(GLYear, 1, 4) - 1))
                Fld = ""
                ' The loop runs 365 or 366 times, once per day until the same date a year later,
                ' building a multi-row VALUES list.
                For d As Integer = 1 To DateDiff(DateInterval.Day, FromDate, DateAdd(DateInterval.Year, 1, FromDate))
                    Dim AsOnDate As String = Format(FromDate, "dd-MMM-yyyy") 'Get Date data as 28-Nov-2017
                    Fld = Fld & "('" & GlCode & "'," & Val(RsJvUnique.Rows(i).Item("M_ID").ToString & "") & ",'" & AsOnDate & "') ,"
                    FromDate = DateAdd(DateInterval.Day, 1, FromDate)
                Next d
                If Fld <> "" Then
                    ' Drops the trailing comma left by the last VALUES tuple.
                    Fld = Mid(Fld, 1, Len(Fld) - 1)
                    ExecuteSQL("Insert Into AccDateWiseDetail   (Code,AcID,Date1) VALUES  " & Fld & "", CnnSQL)
                End If
                Fld = ""
                ExecuteSQL("if exists (select * from INFORMATION_SCHEMA.TABLES where TABLE_NAME = 'Temp' AND TABLE_SCHEMA = 'dbo')   drop table dbo.Temp ", CnnSQL)
                ' Temp holds, for this account only, the summed amount and voucher count for each
                ' date that has vouchers.
                RsTemp.OpenTable("Select * Into Temp from  (  SELECT " & "  sum(amount) AS [Amt],Date1" & ",Count(Date1) [dt] FROM trvchr_" & GlCode & " WHERE  Code ='" & GlCode & "' and AccountID =" & Val(RsJvUnique.Rows(i).Item("M_ID").ToString & "") & " GROUP BY date1) a", CnnSQL)
                ' The WHERE on Code and AcID discards rows that exist only in Temp, so every
                ' calendar day is kept and days without vouchers get null Amt and dt.
                RsVoucherTotal.OpenTable("SELECT AccDateWiseDetail.Date1,Amt,dt " & "  FROM AccDateWiseDetail " & "  FULL OUTER JOIN temp  on AccDateWiseDetail.Date1 =temp.Date1 and  code = '" & Trim(GlCode) & "' Where  Code ='" & GlCode & "' and AcID=" & Val(RsJvUnique.Rows(i).Item("M_ID").ToString & ""), CnnSQL)
                ' Calendar rows are read before this delete, then re-inserted below with their
                ' amounts and counts.
                ExecuteSQL("Delete from  AccDateWiseDetail Where Code ='" & GlCode & "' and AcID=" & Val(RsJvUnique.Rows(i).Item("M_ID").ToString & ""), CnnSQL)
                If RsVoucherTotal.Rows.Count > 0 Then
                    Dim J As Integer
                    For J = 0 To RsVoucherTotal.Rows.Count - 1
                        Dim AsOnDate As String = Format(RsVoucherTotal.Rows(J).Item("Date1"), "dd-MMM-yyyy")
                        ' Null Amt or dt becomes an empty string and Val turns it into 0.
                        Fld = Fld & "('" & GlCode & "'," & Val(RsJvUnique.Rows(i).Item("M_ID").ToString & "") & ",'" & AsOnDate & "'," & Val(RsVoucherTotal.Rows(J).Item("Amt").ToString & "") & "," & Val(RsVoucherTotal.Rows(J).Item("Dt").ToString & "") & " ) ,"
                    Next J
                End If
                If Fld <> "" Then
                    Fld = Mid(Fld, 1, Len(Fld) - 1)
                    ExecuteSQL("Insert Into AccDateWiseDetail   (Code,AcID,Date1,AmtDr,DayTrans) VALUES " & Fld & "", CnnSQL)
                End If
                Fld = ""
                ' Rows must come back in date order so each day's opening is the previous day's
                ' closing.
                RsVoucherTotal.OpenTable("Select * from AccDateWiseDetail Where Code ='" & GlCode & "' and AcID=" & Val(RsJvUnique.Rows(i).Item("M_ID").ToString) & " Order by Date1", CnnSQL)
                If RsVoucherTotal.Rows.Count > 0 Then
                    Dim AmtDr As Double = Val(RsJvUnique.Rows(i).Item("Amount").ToString & "")
                    Dim AmtClose As Double = 0
                    Dim K As Integer
                    For K = 0 To RsVoucherTotal.Rows.Count - 1
                        ' With an opening of 1000 and a day's AmtDr of 250 and AmtCr of 0, the
                        ' closing is 1250, which becomes the next day's opening.
                        AmtClose = AmtDr + Val(RsVoucherTotal.Rows(K).Item("AmtDr").ToString & "") - Val(RsVoucherTotal.Rows(K).Item("AmtCr").ToString & "")
                        Dim AsOnDate As String = Format(RsVoucherTotal.Rows(K).Item("Date1"), "dd-MMM-yyyy")
                        ' All updates for the account are batched into one script, one statement
                        ' per line.
                        Fld = Fld & "Update AccDateWiseDetail Set AmtOp=" & AmtDr & ", AmtClose=" & AmtClose & " Where  Code ='" & GlCode & "' and AcID=" & Val(RsJvUnique.Rows(i).Item("M_ID").ToString & "") & "  and Date1='" & AsOnDate & "'" & vbCrLf
                        AmtDr = AmtClose
                    Next K
                    If Fld <> "" Then
                        Fld = Mid(Fld, 1, Len(Fld) - 1)
                        ExecuteSQL("" & Fld & "", CnnSQL)
                    End If
                    Fld = ""
                End If
            Next
        End If
        ' Runs even when no cash or bank account was found.
        UpdateImpDataTime()
    End Sub
    Sub UpdateImpDataTime()
        Dim ImpType As String
        If GLImpType = "01" Then
            ImpType = "BUSY"
        ElseIf GLImpType = "02" Then
            ImpType = "FarVision"
        End If


        Dim RsUm As New VallavexTable
        RsUm.OpenTable("Select * from U_Misc Where Code='" & GlCode & "' and T_Type='DATAIMP'", CnnSQL)
        If RsUm.Rows.Count = 0 Then
            ' The first run stores the current time, minutes elapsed since a fixed reference date,
            ' and a run count of 1.
            ExecuteSQL("Insert Into U_Misc (Code,T_Type, M_D1,M_ID,M_F1,M_F2,M_Desc) VALUES ('" & GlCode & "','DATAIMP',GetDate(),DateDiff(mi,'01/01/2015',GetDate()),1,'TxtEXE','" & ImpType & "')")
        Else
            ' Later runs refresh the time fields and add one to the run count in M_F1.
            ExecuteSQL("Update U_Misc Set M_Desc='" & ImpType & "', M_D1=GetDate() ,M_ID=DateDiff(mi,'01/01/2015',GetDate()), M_F1=convert(Float,M_F1)+1, M_F2='TxtEXE' Where Code='" & GlCode & "' and T_Type='DATAIMP'")
        End If
    End Sub
End Class
