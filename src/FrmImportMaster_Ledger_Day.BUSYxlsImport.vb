#Region "Referenced namespaces"
Imports System.Data.SqlClient
#End Region


Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds AccDateWiseDetail for the company's cash and bank accounts. Each account gets one
    ''' row per day of the financial year, holding that day's summed TRVCHR amount and count, and
    ''' then opening and closing balances carried from day to day.
    ''' </summary>
    Public Sub Create_DateWiseCashBankAc()
        Dim RtCash22 As New VallavexTable
        Dim RtTemp As New VallavexTable
        Dim RtTemp2 As New VallavexTable

        Dim dtTrans As Date
        Dim J As Int32
        Dim StrFromDate As String
        Dim AmtO, AmtD As Double
        Dim Dt1 As String

        ' Removes accounts that no TRVCHR row references and whose Amount and Amount1 are both 0.
        ' This runs before any per-account work.
        ExecuteSQL("delete FROM maacct WHERE  code = '" & Trim(GlCode) & "' and  m_id NOT IN " &
                    "(SELECT DISTINCT       accountid " &
            "		FROM trvchr where code  = '" & Trim(GlCode) &
           "') AND Amount=0 AND Amount1=0",
            CnnSQL)
        ExecuteSQL("Delete from  AccDateWiseDetail Where Code ='" & GlCode & "'", CnnSQL)

        ' Cash and bank accounts are the maacct rows whose POS belongs to a maacct22 group typed
        ' Cash or Bank Accounts.
        RtCash22.OpenTable(" SELECT M_id,Amount FROM maacct WHERE Code='" & GlCode & "' and  pos IN " _
                           & "( SELECT pos FROM maacct22 WHERE  Code='" & GlCode & "' and " _
                           & "(type='Cash' OR type='Bank Accounts'))  ",
                       CnnSQL)
        If RtCash22.Rows.Count > 0 Then

            GLYear = GLAss_Yr
            For I = 0 To RtCash22.Rows.Count - 1
                Button2.Text = "( " & I & " / " & RtCash22.Rows.Count - 1 & " ) "
                Button2.Refresh()
                Application.DoEvents()
                ' & binds looser than -, so a GLYear starting "2024" gives 01-Apr-2023 as the
                ' first day.
                dtTrans = "01-Apr-" & CDbl(Mid(GLYear, 1, 4)) - 1

                ' DateDiff to the same date one year later counts the days in that year, 366 for
                ' 01-Apr-2023 to 01-Apr-2024. One row is therefore written for each day through
                ' 31-Mar-2024.
                For J = 1 To DateDiff(DateInterval.Day, dtTrans, DateAdd(DateInterval.Year, 1, dtTrans))
                    StrFromDate = Format(dtTrans, "dd-MMM-yyyy")
                    ExecuteSQL("Insert Into AccDateWiseDetail   (Code,AcID,Date1) VALUES " & _
                            "('" & GlCode & "'," & Val(RtCash22.Rows(I)("M_ID").ToString & "") & _
                            ",'" & StrFromDate & "')", CnnSQL)
                    dtTrans = DateAdd(DateInterval.Day, 1, dtTrans)
                Next J

                ' dbo.Temp is shared scratch space. It is dropped and refilled for each account
                ' with that account's TRVCHR totals grouped by date.
                ExecuteSQL("if exists (select * from INFORMATION_SCHEMA.TABLES " _
                    & "where TABLE_NAME = 'Temp' AND TABLE_SCHEMA = 'dbo') " _
                    & "  drop table dbo.Temp ", CnnSQL)

                RtTemp.OpenTable("Select * Into Temp from  " _
                                 & "(  SELECT   sum(amount) AS [Amt],Date1,Count(Date1) [dt] FROM trvchr WHERE  Code ='" & GlCode & "' and" _
                                 & " AccountID =" & Val(RtCash22.Rows(I)("M_ID").ToString & "") _
                                 & " GROUP BY date1) a", CnnSQL)

                ' The Code and AcID filter on AccDateWiseDetail drops temp dates outside the
                ' calendar. The result is every calendar day with its total, or NULL where there
                ' were no transactions.
                RtTemp2.OpenTable("SELECT AccDateWiseDetail.Date1,Amt,dt " _
                    & "  FROM AccDateWiseDetail   FULL OUTER JOIN temp  " _
                     & "on AccDateWiseDetail.Date1 =temp.Date1 and  code = '" & Trim(GlCode) & "' Where  Code ='" & GlCode _
                     & "' and AcID=" & Val(RtCash22.Rows(I)("M_ID").ToString & ""), CnnSQL)
                ' The account's calendar rows are deleted only after being read. They are then
                ' re-inserted with AmtDr set to the day's signed total (0 when there is none) and
                ' DayTrans set to the day's count.
                ExecuteSQL("Delete from  AccDateWiseDetail Where Code ='" & GlCode _
                     & "' and AcID=" & Val(RtCash22.Rows(I)("M_ID").ToString & ""), CnnSQL)

                If RtTemp2.Rows.Count > 0 Then
                    For J = 0 To RtTemp2.Rows.Count - 1
                        Dt1 = Format((RtTemp2.Rows(J)("Date1")), "dd-MMM-yyyy")
                        ExecuteSQL("Insert Into AccDateWiseDetail   (Code,AcID,Date1,AmtDr,DayTrans) VALUES " &
                            "('" & GlCode & "'," & Val(RtCash22.Rows(I)("M_ID").ToString & "") &
                            ",'" & Dt1 & "'," & Val(RtTemp2.Rows(J)("Amt").ToString & "") & "," & Val(RtTemp2.Rows(J)("Dt").ToString & "") & " )", CnnSQL)
                    Next J
                End If

                RtTemp2.OpenTable("Select * from AccDateWiseDetail Where Code ='" & GlCode _
                     & "' and AcID=" & Val(RtCash22.Rows(I)("M_ID").ToString) & " Order by Date1", CnnSQL)

                If RtTemp2.Rows.Count > 0 Then
                    ' Balances run in date order, starting from the account's opening Amount. An
                    ' opening of 1000 and a day with AmtDr 250 give a close of 1250, which becomes
                    ' the next day's opening. An empty AmtCr counts as 0.
                    AmtO = Val(RtCash22.Rows(I)("Amount").ToString & "")
                    AmtD = 0
                    For J = 0 To RtTemp2.Rows.Count - 1
                        AmtD = AmtO + Val(RtTemp2.Rows(J)("AmtDr").ToString & "") - Val(RtTemp2.Rows(J)("AmtCr").ToString & "")
                        Dt1 = Format(RtTemp2.Rows(J)("Date1"), "dd-MMM-yyyy")
                        ExecuteSQL("Update AccDateWiseDetail Set AmtOp=" & AmtO & ", AmtClose=" & AmtD & " Where  Code ='" & GlCode _
                            & "' and AcID=" & Val(RtCash22.Rows(I)("M_ID").ToString & "") & "  and Date1='" & Dt1 & "'", CnnSQL)

                        AmtO = AmtD
                    Next J
                End If
            Next I
        End If
    End Sub
    ''' <summary>
    ''' Clears every company table touched here, then loads groups and accounts with opening
    ''' balances from the first worksheet of the workbook at TxtMaster.Text, starting at row 6.
    ''' </summary>
    Public Sub BUSYxlsImport()
        ' This local Double named Mid hides the Mid string function within this method.
        Dim Mid As Double
        Dim Pos As Double

        Dim VallavexRs As VallavexTable
        Dim VallavexRs2 As VallavexTable
        Dim i As Integer
        Dim AmtOp As Double

        ExecuteSQL("Delete from Maacct Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)  '25.4.15
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)  '9.4.15

        ExecuteSQL("Delete from Trvchr Where Code='" & GlCode & "'", CnnSQL)

        ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)

        Dim oXL As Object
        Dim oWB As Object
        Dim oSheet As Object

        oXL = CreateObject("Excel.Application")
        oXL.Workbooks.Open(TxtMaster.Text)
        oWB = oXL.ActiveWorkbook
        oSheet = oWB.ActiveSheet

        oSheet = oWB.Worksheets.Item(1)

        PB2.Maximum = oSheet.UsedRange.Rows.Count

        PB2.Minimum = 11
        PB2.Visible = True


        VallavexRs = New VallavexTable
        VallavexRs2 = New VallavexTable
        Pos = 0
        ' After the deletes above, both Pos and Mid start at 1.
        VallavexRs2.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        If VallavexRs2.Rows.Count > 0 Then
            Pos = VallavexRs2.Rows(0)("Pos")
        End If
        Mid = 0
        VallavexRs2.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct Where Code='" & GlCode & "'", CnnSQL)
        If VallavexRs2.Rows.Count > 0 Then
            Mid = VallavexRs2.Rows(0)("Mid")
        End If

        PB2.Maximum = oSheet.UsedRange.Rows.Count + 1
        PB2.Minimum = 1
        PB2.Step = 0
        PB2.Value = 1

        '''''1st Insert Actype at 2nd level
        For i = 6 To oSheet.UsedRange.Rows.Count
            ' The first pass adds each column-3 group name to Maacct2 once, with the next POS, and
            ' only for rows whose column 1 is filled. The lookup before inserting prevents
            ' duplicates.
            VallavexRs.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(oSheet.cells(i, 3).value, "'", "''") & "'", CnnSQL)
            If VallavexRs.Rows.Count = 0 Then
                If Not IsNothing(oSheet.cells(i, 1).value) Then
                    ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ( '" & Replace(oSheet.cells(i, 3).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "')", CnnSQL)
                    Pos = Pos + 1
                End If
            End If
            ' The bar advances on every second row in each of the two passes, so each pass fills
            ' about half of it.
            If i Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next

        For i = 6 To oSheet.UsedRange.Rows.Count
            '''''2nd insert data of maacct
            If Not IsNothing(oSheet.cells(i, 1).value) Then
                ' The second pass links each account in column 1 to its group's POS and stores the
                ' opening balance. A larger column 4 debit is stored as a positive amount;
                ' otherwise the column 5 credit is negated, so 0 and 300 give -300.
                VallavexRs.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(oSheet.cells(i, 3).value, "'", "''") & "'", CnnSQL)
                If VallavexRs.Rows.Count > 0 Then
                    AmtOp = 0
                    If Val(oSheet.cells(i, 4).value) > Val(oSheet.cells(i, 5).value) Then
                        AmtOp = Val((oSheet.cells(i, 4).value) & "")
                    Else
                        AmtOp = Val((oSheet.cells(i, 5).value) & "") * -1
                    End If
                    ExecuteSQL("Insert Into Maacct (M_Id,Name,POS,Code,GSTIN,Amount) VALUES ( " & Mid & "," & "'" & Replace(oSheet.cells(i, 1).value, "'", "''") & "'," & "" & VallavexRs.Rows(0)("POS").ToString & "," & "'" & GlCode & "'," & "''," & "" & AmtOp & ")", CnnSQL)
                    Mid = Mid + 1
                End If
            End If
            If i Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next
        oXL.Application.Workbooks.Close()
        oXL.Quit()
        PB2.Value = PB2.Maximum
        PB2.Refresh()
        Application.DoEvents()
    End Sub
End Class
