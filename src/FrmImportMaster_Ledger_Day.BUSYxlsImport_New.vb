Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wipes every row for this company (GlCode) from the listed tables, then reads sheet 1 of the
    ''' workbook at TxtMaster in two passes. The first pass writes each distinct column-3 name to
    ''' Maact2 with its own POS. The second pass writes each row that has a column-1 value to
    ''' Maacct_&lt;code&gt;, under the POS of its column-3 name.
    ''' </summary>
    Public Sub BUSYxlsImport_New()
        ExecuteSQL("Delete from Maacct_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Trvchr_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)

        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)

        ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from TallyData Where Code='" & GlCode & "'", CnnSQL)


        Dim Rowcc As Integer
        Dim TStr As String
        Dim xlApp As Object, xlBook As Object, sheet As Object
        Dim Pos As Double, MstId As Double
        Dim q As Integer
        Dim row As Integer
        Dim TRow As Integer
        Dim TPos As Object
        Dim Cod As Double
        Dim j As Integer
        Dim TV As Double

        Rowcc = 0
        TStr = ""
        xlApp = CreateObject("Excel.Application")
        xlApp.Workbooks.Open(TxtMaster.Text)
        xlBook = xlApp.ActiveWorkbook
        sheet = xlBook.ActiveSheet
        sheet = xlBook.Worksheets.Item(1)
        PB2.Maximum = sheet.UsedRange.Rows.Count
        PB2.Minimum = 11
        PB2.Visible = True


        Dim RsMstId As VallavexTable
        Dim RsPos As VallavexTable

        RsMstId = New VallavexTable
        RsPos = New VallavexTable

        Pos = 0
        ' The deletes above leave no Maacct2 rows for this code, so Max is Null and
        ' isnull(...,0)+1 gives a starting POS of 1. M_ID below starts at 1 the same way.
        RsPos.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        If RsPos.Rows.Count > 0 Then
            Pos = RsPos.Rows(0).Item("Pos")
        End If

        MstId = 0
        RsPos.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)

        If RsPos.Rows.Count > 0 Then
            MstId = RsPos.Rows(0).Item("Mid")
        End If


        ' These settings replace the ones made above. Each of the two passes advances the bar on
        ' every even row.
        PB2.Maximum = sheet.UsedRange.Rows.Count + 1
        PB2.Minimum = 1
        PB2.Step = 0
        PB2.Value = 1

        ' Data starts one row below the first column-1 cell equal to "Name". If no cell matches,
        ' TRow keeps its default of 0.
        For q = 1 To sheet.UsedRange.Rows.Count - 1
            If Not IsNothing(sheet.cells(q, 1).value) Then
                If sheet.cells(q, 1).value = "Name" Then
                    TRow = q + 1
                    Exit For
                End If
            End If
        Next q

        ' TAcc holds the distinct column-3 names. TAccPos holds the POS assigned to each name at
        ' the same index.
        ReDim TAcc(sheet.UsedRange.Rows.Count())
        ReDim TAccPos(sheet.UsedRange.Rows.Count())

        j = 0
        For row = TRow To sheet.UsedRange.Rows.Count
            ' IndexOf compares with Object.Equals, so "Cash" and "CASH" count as different names.
            TPos = System.Array.IndexOf(TAcc, sheet.cells(row, 3).value)
            If TPos < 0 Then
                TAcc(j) = sheet.cells(row, 3).value
                ' If column 1 is empty, the name is still remembered with the current Pos, but it
                ' is not inserted and Pos does not advance.
                TAccPos(j) = Pos

                If Not IsNothing(sheet.cells(row, 1).value) Then
                    TStr = TStr & "('" & Replace(sheet.cells(row, 3).value & "", "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "'),"
                    Rowcc = Rowcc + 1
                    ' Rows are sent in batches of at most 1000, the SQL Server limit for a VALUES
                    ' list. The trailing comma is cut first.
                    If Rowcc >= 1000 Then
                        TStr = Mid(TStr, 1, Len(TStr) - 1)
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES " & TStr & "")
                        TStr = ""
                        Rowcc = 0
                    End If
                    Pos = Pos + 1
                End If
                j = j + 1
            End If

            ' This check runs inside the row loop, so any pending name is inserted on the same
            ' row. As a result, Maacct2 gets one single-row INSERT per new name.
            If TStr <> "" Then
                TStr = Mid(TStr, 1, Len(TStr) - 1)
                ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES " & TStr & "")
                TStr = ""
                Rowcc = 0
            End If
            If row Mod 2 = 0 Then PB2.Value = PB2.Value + 1
        Next

        For row = TRow To sheet.UsedRange.Rows.Count
            If Not IsNothing(sheet.cells(row, 1).value) Then
                TPos = System.Array.IndexOf(TAcc, sheet.cells(row, 3).value)

                If TPos >= 0 Then
                    TV = 0
                    ' The larger of columns 4 and 5 sets the sign. For example, 500/0 gives 500
                    ' and 0/300 gives -300, while equal values such as 200/200 give -200.
                    If Val(sheet.cells(row, 4).value) > Val(sheet.cells(row, 5).value) Then
                        TV = Val(sheet.cells(row, 4).value & "")
                    Else
                        TV = Val(sheet.cells(row, 5).value & "") * (-1)
                    End If


                    ' Apostrophes are removed from the name here instead of being doubled. GSTIN
                    ' is inserted as an empty string.
                    TStr = TStr & "(" & MstId & ",'" & Replace(sheet.cells(row, 1).value, "'", "") & "'," & Val(TAccPos(TPos) & "") & ",'" & GlCode & "','',"  & TV & "),"

                    Rowcc = Rowcc + 1
                    If Rowcc >= 1000 Then
                        TStr = Mid(TStr, 1, Len(TStr) - 1)
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,GSTIN,Amount) VALUES " & TStr & "")
                        TStr = ""
                        Rowcc = 0
                    End If
                    MstId = MstId + 1
                End If
            End If
            If row Mod 2 = 0 Then PB2.Value = PB2.Value + 1
        Next

        ' Inserts the final partial batch, which holds fewer than 1000 rows.
        If TStr <> "" Then
            TStr = Mid(TStr, 1, Len(TStr) - 1)
            ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,GSTIN,Amount) VALUES " & TStr & "")
            TStr = ""
            Rowcc = 0
        End If

        ' Closes the workbook and quits Excel only after both passes, so the sheet stays readable
        ' throughout.
        xlApp.Application.Workbooks.Close()
        xlApp.Quit()
        PB2.Value = PB2.Maximum
        PB2.Refresh()
        Application.DoEvents()
    End Sub


End Class
