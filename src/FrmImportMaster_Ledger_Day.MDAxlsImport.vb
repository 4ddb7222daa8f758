Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the account master for GlCode from the first worksheet of the workbook named in
    ''' TxtMaster, using late-bound Excel automation. First, the code's rows are deleted from the
    ''' master, group, voucher, setup, summary and related tables. Row 1 is a header; from row 2 on,
    ''' column 1 is the account name, 2 the opening amount, 3 the group, 5 the GSTIN and 6 the PAN.
    ''' A first pass registers each new group in Maacct2 with the next POS, and a second pass writes
    ''' the accounts into Maacct_GlCode with their group's POS.
    ''' </summary>
    Public Sub MDAxlsImport()
        Dim ST2 As String
        Dim RSLM As VallavexTable
        Dim POS As Double
        Dim RSL As VallavexTable
        Dim xc As Object, WB As Object, WS As Object
        Dim i As Integer
        Dim Cnt As Integer
        Dim j As Integer
        Dim MaxId As Double

        ExecuteSQL("Delete from Maacct_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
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

        xc = CreateObject("Excel.Application")
        xc.Workbooks.Open(TxtMaster.Text)
        WB = xc.ActiveWorkbook
        WS = WB.ActiveSheet
        ' The first worksheet replaces the active sheet, so the import does not depend on which
        ' sheet was active when the file was saved.
        WS = WB.Worksheets.Item(1)
        PB2.Maximum = WS.UsedRange.Rows.Count
        PB2.Minimum = 11
        PB2.Visible = True
        RSLM = New VallavexTable
        RSL = New VallavexTable
        POS = 0

        ' POS and M_ID continue after the highest values left for the code, which after the
        ' deletes above normally means both start at 1.
        RSL.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        If RSL.Rows.Count > 0 Then POS = RSL.Rows(0).Item("Pos")
        MaxId = 0
        RSL.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)
        If RSL.Rows.Count > 0 Then MaxId = RSL.Rows(0).Item("Mid")

        ' The bar advances on even rows only, so each pass adds about half the row count and the
        ' two passes together end at most at the row count plus one, the maximum set here.
        PB2.Maximum = WS.UsedRange.Rows.Count + 1
        PB2.Minimum = 1
        PB2.Step = 0
        PB2.Value = 1

        For i = 2 To WS.UsedRange.Rows.Count
            '========Check Entry Master ======START
            RSLM.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(WS.cells(i, 3).value, "'", "''") & "'", CnnSQL)
            If RSLM.Rows.Count = 0 Then
                ' A row with an empty account name adds no group here and no account in the second
                ' pass.
                If Not IsNothing(WS.cells(i, 1).value) Then
                    ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ( '" & Replace(WS.cells(i, 3).value, "'", "''") & "'," & "" & POS & "," & "'" & GlCode & "')", CnnSQL)
                    POS = POS + 1
                End If
            End If
            If i Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next
        '========Check Entry Master ======END

        Cnt = 0
        ST2 = ""
        For j = 2 To WS.UsedRange.Rows.Count
            If Not IsNothing(WS.cells(j, 1).value) Then
                RSLM.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(WS.cells(j, 3).value, "'", "''") & "'", CnnSQL)
                If RSLM.Rows.Count > 0 Then

                    Dim Amount As Double = 0
                    If Not IsNothing(WS.cells(j, 2).value) Then
                        Amount = WS.cells(j, 2).value & ""
                    End If

                    ' Each tuple follows the INSERT column order (M_Id, Name, POS, Code, GSTIN,
                    ' PAN, Amount); apostrophes are removed from name, GSTIN and PAN, and POS is
                    ' the group's position read from Maacct2.
                    ST2 = ST2 & "(" & MaxId & "," & "'" & Replace(WS.cells(j, 1).value, "'", "") & "'" & ",'" & RSLM.Rows(0).Item("POS").ToString & "','" & GlCode & "','" & Replace(WS.cells(j, 5).value, "'", "") & "','" & Replace(WS.cells(j, 6).value, "'", "") & "'," & Val(Amount) & "),"

                    Cnt = Cnt + 1
                    ' Tuples go out in batches of 1000 with the trailing comma trimmed, and MaxId
                    ' advances only for rows actually added.
                    If Cnt >= 1000 Then
                        ST2 = Mid(ST2, 1, Len(ST2) - 1)
                        ExecuteSQL("Insert Into Maacct_" & GlCode & "  (M_Id,Name,POS,Code,GSTIN,PAN,Amount) VALUES " & ST2 & "")

                        ST2 = ""
                        Cnt = 0
                    End If
                    MaxId = MaxId + 1
                End If
            End If
            If j Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next
        If ST2 <> "" Then
            ST2 = Mid(ST2, 1, Len(ST2) - 1)
            ExecuteSQL("Insert Into Maacct_" & GlCode & "  (M_Id,Name,POS,Code,GSTIN,PAN,Amount) VALUES " & ST2 & "")
        End If

        ' Closing the workbooks and quitting leaves no Excel instance running after the import.
        xc.Application.Workbooks.Close()
        xc.Quit()

        PB2.Value = PB2.Maximum
        PB2.Refresh()
        Application.DoEvents()
    End Sub
End Class
