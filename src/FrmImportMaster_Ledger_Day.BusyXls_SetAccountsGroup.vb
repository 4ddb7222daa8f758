' Regroups ledgers from an Excel sheet opened by late-bound automation. It finds the row whose
' first cell is "Name", then checks each Maacct2 ledger under GlCode that is not yet a TallyHead
' in Jalrivia_BSTags against the data rows after it. A ledger's Parent is set from column 3 when
' that value is an existing TallyHead. Ledgers still without a Parent then get their own name.
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Public Sub BusyXls_SetAccountsGroup()
        Dim Excel As Object = CreateObject("Excel.Application")
        Dim Books As Object = Excel.Workbooks

        Dim StartRow As Integer

        Books.Open(TxtPath.Text)
        Dim MyWb As Object = Excel.ActiveWorkbook
        Dim misheet As Object = MyWb.ActiveSheet
        ' Worksheet 1 is used whichever sheet opened active.
        misheet = MyWb.Worksheets.Item(1)
        PB2.Maximum = misheet.UsedRange.Rows.Count
        PB2.Minimum = 11
        PB2.Visible = True
        Dim RsLedger As New VallavexTable
        Dim RsTag As New VallavexTable
        Dim Percent As Double = 0

        PB3.Maximum = misheet.UsedRange.Rows.Count + 1
        PB3.Minimum = 1
        PB3.Step = 0
        PB3.Value = 1
        Dim SRow As Integer
        ' StartRow becomes the row just after the first cell reading exactly "Name".
        For SRow = 1 To misheet.UsedRange.Rows.Count - 1
            If IsNothing(misheet.cells(SRow, 1).value) = False Then
                If misheet.cells(SRow, 1).value = "Name" Then StartRow = SRow + 1 : Exit For
            End If
        Next

        RsLedger.OpenTable("Select Distinct Name from Maacct2 Where Code='" & GlCode & "' " & _
                    " and Name Not In (Select TallyHead from Jalrivia_BSTags) ", CnnSQL)

        If RsLedger.Rows.Count > 0 Then
            For L As Integer = 0 To RsLedger.Rows.Count - 1
                For R As Integer = StartRow To misheet.UsedRange.Rows.Count
                    ' Names match ignoring case and outer spaces, and column 2 must be "N". The
                    ' first match stops the scan for that ledger.
                    If UCase(Trim(misheet.cells(R, 1).value)) = UCase(Trim(RsLedger.Rows(L)("Name").ToString & "")) And _
                        UCase(Trim(misheet.cells(R, 2).value)) = "N" Then
                        '--
                        RsTag.OpenTable("Select * from Jalrivia_BsTags Where TallyHead='" & Replace(misheet.cells(R, 3).value, "'", "''") & "'", CnnSQL)
                        ' When column 3 names no TallyHead, the ledger is left for the fallback
                        ' below.
                        If RsTag.Rows.Count > 0 Then
                            ExecuteSQL("Update Maacct2 Set Parent='" & Replace(misheet.cells(R, 3).value, "'", "''") & "' Where Code='" & GlCode & "' and Name='" & Replace(RsLedger.Rows(L)("Name").ToString, "'", "''") & _
                                        "" & "' ", CnnSQL)
                        End If
                        '---
                        Exit For
                    End If
                Next
            Next
        End If

        ' Any empty or null Parent becomes the ledger's own name.
        ExecuteSQL("Update Maacct2 Set Parent=Name Where Code='" & GlCode & "' and (Parent='' or Parent is Null)", CnnSQL)
        Excel.Application.Workbooks.Close()
        Excel.Quit()
    End Sub

End Class
