Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the company's accounts from two Excel exports. The TxtMaster sheet fills DGV4 with
    ''' the group tree, and the TxtPath sheet fills DGV5 with account balances. Names are then
    ''' matched between the two grids, and each matched row is written as an account in
    ''' Maacct_&lt;code&gt; under a group in Maacct2.
    ''' </summary>
    Sub Fill_DGV4_DGV5()
        Dim ObjExcelold, ObjWorkbookold, ObjWorksheetold As Object
        ObjExcelold = CreateObject("Excel.Application")
        ObjExcelold.Workbooks.Open(TxtMaster.Text)

        ' Every table holding data for GlCode is emptied before the workbook is read, so the
        ' import starts from nothing, and nothing removed here comes back if a later step fails.
        ExecuteSQL("Delete from Maacct Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Trvchr" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)

        SetDGV4()

        ObjWorkbookold = ObjExcelold.ActiveWorkbook
        ObjWorksheetold = ObjWorkbookold.ActiveSheet
        ObjWorksheetold = ObjWorkbookold.Worksheets.Item(1)

        Dim i As Integer

        Dim FirstRow, StartRow As Double
        StartRow = 12
        FirstRow = 1
        ' The scan looks for the header row whose column B reads "Group Name", and data starts on
        ' the row after it. The scan stops one row short of the used range. If no header is found,
        ' FirstRow stays 1 and reading starts at the top. The 12 set above is always overwritten.
        For i = 1 To ObjWorksheetold.UsedRange.Rows.Count - 1
            If IsNothing(ObjWorksheetold.cells(i, 2).value) = False Then
                If ObjWorksheetold.cells(i, 2).value = "Group Name" Then
                    FirstRow = i + 1
                    Exit For
                End If
            End If
        Next
        StartRow = FirstRow
        PB2.Maximum = ObjWorksheetold.UsedRange.Rows.Count
        PB2.Minimum = StartRow
        PB2.Visible = True
        For i = StartRow To ObjWorksheetold.UsedRange.Rows.Count
            If IsNothing(ObjWorksheetold.cells(i, 2).value) = False And ObjWorksheetold.cells(i, 2).value <> "Total" Then

                Dim Litmp0 As String
                Litmp0 = ObjWorksheetold.cells(i, 2).value
                ' Non-breaking spaces (character 160) are stripped so the name can equal the same
                ' name read into DGV5.
                Litmp0 = Litmp0.Replace(Chr(160), "")
                ' DGV4 columns are 0 for the level from sheet column I, 1 for the name, and 2 and
                ' 3 for the debit and credit from columns C and D. The matching pass below fills
                ' columns 4 and 6.
                Dim Data() As String = {ObjWorksheetold.cells(i, 9).value, Litmp0, ObjWorksheetold.cells(i, 3).value, ObjWorksheetold.cells(i, 4).value}
                DGV4.Rows.Add(Data)

            End If
            PB2.Step = PB2.Step + 1
            PB2.Value = i
        Next i

        ObjExcelold.Application.Workbooks.Close()
        ObjExcelold.Quit()
        ObjExcelold = Nothing

        SetDGV5()

        Dim ObjExcelnew, ObjWorkbooknew, ObjWorksheetnew As Object
        ObjExcelnew = CreateObject("Excel.Application")
        ObjExcelnew.Workbooks.Open(TxtPath.Text)

        ObjWorkbooknew = ObjExcelnew.ActiveWorkbook
        ObjWorksheetnew = ObjWorkbooknew.ActiveSheet
        ObjWorksheetnew = ObjWorkbooknew.Worksheets.Item(1)

        Dim y As Integer

        For y = 1 To ObjWorksheetnew.UsedRange.Rows.Count - 1
            If IsNothing(ObjWorksheetnew.cells(y, 2).value) = False Then
                ' This is the same header search on the balances sheet, keyed on "Account Head".
                ' If that header is absent, FirstRow keeps the value found in the master sheet.
                If ObjWorksheetnew.cells(y, 2).value = "Account Head" Then
                    FirstRow = y + 1
                    Exit For
                End If
            End If
        Next
        StartRow = FirstRow
        For y = StartRow To ObjWorksheetnew.UsedRange.Rows.Count
            If IsNothing(ObjWorksheetnew.cells(y, 2).value) = False And ObjWorksheetnew.cells(y, 2).value <> "Total" Then

                Dim Litmp0 As String

                Litmp0 = ObjWorksheetnew.cells(y, 2).value
                Litmp0 = Litmp0.Replace(Chr(160), "")
                ' The two amounts come from columns C and D of the row below the name, not from
                ' the name's own row.
                Dim Data() As String = {"", Litmp0, ObjWorksheetnew.cells(y + 1, 3).value, ObjWorksheetnew.cells(y + 1, 4).value}
                DGV5.Rows.Add(Data)

            End If

        Next y

        ObjExcelnew.Application.Workbooks.Close()
        ObjExcelnew.Quit()

        ObjExcelnew = Nothing


        DGV4.Visible = True
        DGV5.Visible = True


        ' Each DGV5 name marks the first DGV4 row with the same trimmed, case-insensitive name:
        ' column 4 becomes "ok" and column 6 the sum of the two DGV5 amounts. The backward walk
        ' then replaces column 6 with the name of the nearest earlier row of lower level. For
        ' example, a level-3 row below a level-2 "Current Assets" gets "Current Assets". With no
        ' such row, column 6 keeps the sum.
        For ir As Integer = 0 To DGV5.Rows.Count - 1

            For ikl As Integer = 0 To DGV4.Rows.Count - 1
                If UCase(Trim(DGV5.Rows(ir).Cells(1).Value)) = UCase(Trim(DGV4.Rows(ikl).Cells(1).Value)) Then
                    DGV4.Rows(ikl).Cells(4).Value = "ok"
                    DGV4.Rows(ikl).Cells(6).Value = Val(DGV5.Rows(ir).Cells(2).Value & "") + Val(DGV5.Rows(ir).Cells(3).Value & "")

                    Dim lvl As Integer = Val(DGV4.Rows(ikl).Cells(0).Value)
                    For ikl1 As Integer = ikl To 0 Step -1
                        If lvl > Val(DGV4.Rows(ikl1).Cells(0).Value) Then
                            DGV4.Rows(ikl).Cells(6).Value = DGV4.Rows(ikl1).Cells(1).Value
                            Exit For
                        End If
                    Next ikl1
                    Exit For
                End If
            Next ikl
        Next ir


        Dim rs As New VallavexTable
        Dim rs_max As New VallavexTable
        Dim amt, Pos, Mid As Double

        Pos = 0
        ' POS and M_ID continue from the highest existing values plus one. Because this code's
        ' rows were just deleted, both normally start at 1.
        rs_max.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        If rs_max.Rows.Count > 0 Then
            Pos = rs_max.Rows(0).Item("Pos")
        End If
        Mid = 0
        rs_max.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)
        If rs_max.Rows.Count > 0 Then
            Mid = rs_max.Rows(0).Item("Mid")
        End If

        PB3.Minimum = 0
        PB3.Maximum = DGV4.Rows.Count - 1
        PB3.Step = 1
        PB3.Visible = True

        ' Only rows marked "ok" are written, under the group named in column 6. A new group takes
        ' the current POS, the account shares it, and POS then advances. An existing group lends
        ' its POS. M_ID advances for every account.
        For byid As Integer = 0 To DGV4.Rows.Count - 1
            If DGV4.Rows(byid).Cells(4).Value & "" <> "" Then

                rs.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(DGV4.Rows(byid).Cells(6).Value & "", "'", "''") & "'", CnnSQL)
                If rs.Rows.Count = 0 Then

                    ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ( '" & Replace(DGV4.Rows(byid).Cells(6).Value & "", "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "')", CnnSQL)

                    Dim AMTDR, AMTCR, Balamt As Double
                    AMTDR = 0
                    AMTCR = 0
                    Balamt = 0
                    AMTDR = Val(DGV4.Rows(byid).Cells(2).Value & "")
                    ' Negating the credit makes the balance debit minus credit, as in the other
                    ' branch, so 500 debit and 200 credit gives 300. These amounts come from the
                    ' master sheet, not DGV5.
                    AMTCR = Val(DGV4.Rows(byid).Cells(3).Value & "") * -1

                    Balamt = AMTDR + AMTCR

                    ' Commas are removed from the name and single quotes doubled so the SQL
                    ' literal stays intact.
                    ExecuteSQL("Insert Into Maacct_" & GlCode & "  (M_Id,Name,POS,Code,Amount) VALUES ( " & Mid & ",'" & Replace(Replace(DGV4.Rows(byid).Cells(1).Value, ",", ""), "'", "''") & "'," & Pos & ",'" & GlCode & "'," & Balamt & ")", CnnSQL)

                    Pos = Pos + 1
                    Mid = Mid + 1

                Else

                    Dim AMTDR, AMTCR, Balamt As Double
                    AMTDR = 0
                    AMTCR = 0
                    Balamt = 0
                    AMTDR = Val(DGV4.Rows(byid).Cells(2).Value & "")
                    AMTCR = Val(DGV4.Rows(byid).Cells(3).Value & "")

                    Balamt = AMTDR - AMTCR

                    ExecuteSQL("Insert Into Maacct_" & GlCode & "  (M_Id,Name,POS,Code,Amount) VALUES ( " & "" & Mid & "," & "'" & Replace(Replace(DGV4.Rows(byid).Cells(1).Value, ",", ""), "'", "''") & "'," & "" & rs.Rows(0).Item("POS") & "," & "'" & GlCode & "'," & "" & Balamt & ")", CnnSQL)
                    Mid = Mid + 1

                End If
            Else
                i = byid
            End If
            PB3.Value = byid
        Next byid

    End Sub


End Class
