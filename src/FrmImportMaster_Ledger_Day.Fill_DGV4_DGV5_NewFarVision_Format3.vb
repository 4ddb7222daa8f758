Partial Public Class FrmImportMaster_Ledger_Day
    Inherits Form

    ''' <summary>
    ''' Builds this company's group and ledger list from two workbooks and saves it. The workbook in
    ''' TxtMaster fills DGV4 with parent, name, column B and column C for every data row, and fills
    ''' DGV6 with depth, name and parent for bold group rows. The workbook in TxtPath fills DGV5
    ''' with amounts. DGV5 rows are then matched onto DGV4, and only matched rows are written to
    ''' Maacct2 (groups) and Maacct_&lt;GlCode&gt; (ledgers), so DGV4 and DGV6 must be complete
    ''' before those loops.
    ''' </summary>
    Public Sub Fill_DGV4_DGV5_NewFarVision_Format3()
        Dim xlAppMaster As Object
        xlAppMaster = CreateObject("Excel.Application")
        xlAppMaster.Workbooks.Open(TxtMaster.Text)
        ' Clears every row for this company from the target tables before anything is read, so
        ' each run replaces the previous import instead of adding to it. Maacct_ and Trvchr are
        ' per-company tables whose names end with GlCode.
        ExecuteSQL("Delete from Maacct_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct2  Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22  Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22  Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Trvchr" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)
        SetDGV6()

        SetDGV4()
        Dim xlwbMaster As Object
        Dim xlsheetMaster As Object
        Dim lastrw As Integer
        xlwbMaster = xlAppMaster.ActiveWorkbook
        xlsheetMaster = xlwbMaster.ActiveSheet
        ' The first worksheet is always read, whichever sheet was active when the file was saved.
        xlsheetMaster = xlwbMaster.Worksheets.Item(1)
        SetDGV4()
        Dim st As Double = 14
        PB2.Maximum = xlsheetMaster.UsedRange.Rows.Count
        PB2.Visible = True
        Dim ParentName As String
        ParentName = ""
        Dim rw As Integer = 14
        Dim rwx As Integer
        Dim CP As Integer
        Dim AccName As String
        CP = 0
        ' Finds the header cell "Account Head" in column A, and lastrw becomes the row after it.
        ' If the header is absent, lastrw stays 0. Example: a header in row 5 gives lastrw = 6 and
        ' st = 7, so the row directly under the header is skipped.
        For i As Integer = 1 To xlsheetMaster.UsedRange.Rows.Count - 1
            If Not IsNothing(xlsheetMaster.Cells(i, 1).value) Then
                If xlsheetMaster.Cells(i, 1).value = "Account Head" Then
                    lastrw = i + 1
                    Exit For
                End If
            End If
        Next


        st = lastrw + 1
        xlAppMaster.visible = True
        PB2.Minimum = st
        ' CHP holds the latest group name seen at each depth, indexed by depth minus one, so a row
        ' can look up its ancestors. It grows with ReDim Preserve when a row is deeper than the 11
        ' slots allow.
        Dim CHP(10) As String

        Dim RCL As Integer = 2

        For D As Integer = st To xlsheetMaster.UsedRange.Rows.Count
            If Not IsNothing(xlsheetMaster.Cells(D, 1).value) And Trim(xlsheetMaster.Cells(D, 1).value) <> "Grand Total" Then
                Dim DAT1 As String = xlsheetMaster.Cells(D, 1).value
                Dim ic As Integer
                Dim jc As Integer
                Dim i1 As Object
                Dim j1 As Object
                Dim FirstChr1 As String
                Dim FirstChr2 As String
                ic = 1
                ' Skips leading copies of the character in the literal to find the first real
                ' character of the trimmed text. IndexOf then gives that character's 1-based
                ' position in the raw text, which serves as the row's depth i1. Example: two such
                ' characters before "Cash" give i1 = 3 when there are no leading spaces.
                Do While True
                    FirstChr1 = Mid(Trim(xlsheetMaster.Cells(D, 1).value), ic, 1)
                    If FirstChr1 = "‭" Then
                        ic = ic + 1
                    Else
                        Exit Do
                    End If
                Loop
                i1 = DAT1.IndexOf(FirstChr1) + 1
                ' The next row's depth j1 is found the same way. The & "" keeps an empty cell from
                ' failing, and an empty next row gives j1 = 1 because IndexOf of an empty string
                ' is 0.
                Dim DAT2 As String = xlsheetMaster.Cells(D + 1, 1).value & ""
                jc = 1
                Do While True
                    FirstChr2 = Mid(Trim(xlsheetMaster.Cells(D + 1, 1).value), jc, 1)
                    If FirstChr2 = "‭" Then
                        jc = jc + 1
                    Else
                        Exit Do
                    End If

                Loop
                j1 = DAT2.IndexOf(FirstChr2) + 1
                If i1 > UBound(CHP) Then ReDim Preserve CHP(i1)
                ' A next row deeper than this one makes this row a group header, stored in CHP at
                ' its own depth. ParentName then follows the chain below: i1 = 1 takes CHP(0), i1
                ' = 3 takes CHP(1), i1 = 5 takes CHP(2), and so on for odd depths up to 13. Any
                ' other depth, such as i1 = 2, falls to the last branch and takes CHP(i1 - 1), the
                ' row's own slot.
                If i1 < j1 Then
                    CP = CP + 1
                    CHP(IIf(i1 = 0, i1, i1 - 1)) = Trim(xlsheetMaster.Cells(D, 1).value)
                    If i1 <= 0 Then
                        ParentName = CHP(i1)
                    ElseIf i1 - 1 = 0 Then
                        ParentName = CHP(i1 - 1)
                    ElseIf i1 - 2 = 1 Then
                        ParentName = CHP(i1 - 2)
                    ElseIf i1 - 3 = 2 Then
                        ParentName = CHP(i1 - 3)
                    ElseIf i1 - 4 = 3 Then
                        ParentName = CHP(i1 - 4)
                    ElseIf i1 - 5 = 4 Then
                        ParentName = CHP(i1 - 5)
                    ElseIf i1 - 6 = 5 Then
                        ParentName = CHP(i1 - 6)
                    ElseIf i1 - 7 = 6 Then
                        ParentName = CHP(i1 - 7)
                    Else
                        ParentName = CHP(i1 - 1)
                    End If
                Else
                    ' Otherwise the row is a ledger or the last entry of a group. A bold row is
                    ' still recorded in CHP so it can act as a parent for later rows.
                    xlsheetMaster.Range("A" & D).Select
                    If xlsheetMaster.Range("A" & D).Font.Bold Then
                        CHP(i1 - 1) = Trim(xlsheetMaster.Cells(D, 1).value)
                    End If
                    ' Searches upward for the nearest non-empty ancestor slot, starting two below
                    ' this row's depth and stopping at slot 0. Example: i1 = 4 with CHP(2) empty
                    ' and CHP(1) = "Current Assets" tries dd = 2, gets "", then dd = 3 yields
                    ' "Current Assets".
                    Dim dd As Integer = 2
                    Do While True

                        If (i1 - 1) > 0 Then
                            ParentName = CHP(i1 - dd)
                        ElseIf i1 = 0 Then
                            ParentName = CHP(i1 + 1)
                        Else
                            ParentName = CHP(i1 - 1)
                        End If
                        If ParentName = "" And i1 - dd > 0 Then
                            dd = dd + 1
                        Else
                            Exit Do
                        End If
                    Loop
                    rw = i1 - 1
                    rwx = rw - 1
                End If
                xlsheetMaster.Range("A" & D).Select
                ' Only bold rows enter DGV6, which the save loop later uses to create missing
                ' ancestor groups.
                If xlsheetMaster.Range("A" & D).Font.Bold Then
                    DGV6.Rows.Add(New String() {i1, Trim(xlsheetMaster.Cells(D, 1).value), ParentName, ""})
                End If
                AccName = xlsheetMaster.Cells(D, 1).value
                ' Non-breaking spaces (character 160) are removed so the name can match the second
                ' workbook, which is cleaned the same way.
                AccName = AccName.Replace(Chr(160), "")
                Dim CR6(3) As String
                CR6(0) = Trim(ParentName)
                CR6(1) = Trim(AccName)
                CR6(2) = xlsheetMaster.Cells(D, 2).value
                CR6(3) = xlsheetMaster.Cells(D, 3).value
                DGV4.Rows.Add(CR6)
            End If
            PB2.Step = PB2.Step + 1
            PB2.Value = D
        Next
        xlAppMaster.Application.Workbooks.Close()
        xlAppMaster.Quit()
        xlAppMaster = Nothing
        SetDGV5()

        Dim xlApp As Object
        Dim xlwb As Object
        Dim xlsheet As Object
        xlApp = CreateObject("Excel.Application")
        xlApp.Workbooks.Open(TxtPath.Text)
        xlwb = xlApp.ActiveWorkbook
        xlsheet = xlwb.ActiveSheet
        xlsheet = xlwb.Worksheets.Item(1)
        xlApp.visible = True
        ' Runs the same header search on the second workbook, but reading starts at lastrw itself,
        ' one row earlier than in the master sheet. If the header is missing here, lastrw keeps
        ' the master sheet's value.
        For i As Integer = 1 To xlsheet.UsedRange.Rows.Count - 1
            If Not IsNothing(xlsheet.Cells(i, 1).value) Then
                If xlsheet.Cells(i, 1).value = "Account Head" Then
                    lastrw = i + 1
                    Exit For
                End If
            End If
        Next
        ParentName = ""
        For i As Integer = lastrw To xlsheet.UsedRange.Rows.Count
            If Not IsNothing(xlsheet.Cells(i, 1).value) And Trim(xlsheet.Cells(i, 1).value) <> "Grand Total" Then
                ' Hierarchy here comes from each cell's Excel IndentLevel, not from leading
                ' characters. A row with the same indent as the next row is a ledger under the
                ' current ParentName. A row whose next row is shallower ends a group: it is added
                ' with a blank parent and ParentName is reset. A row whose next row is deeper
                ' becomes ParentName and is not added itself.
                If xlsheet.Cells(i + 1, 1).indentlevel = xlsheet.Cells(i, 1).indentlevel Then
                    Dim New_Code1 As String = xlsheet.Cells(i, 1).value
                    New_Code1 = Trim(New_Code1.Replace(Chr(160), ""))

                    Dim Cr9(3) As String
                    Cr9(0) = ParentName
                    Cr9(1) = New_Code1
                    Cr9(2) = xlsheet.Cells(i, 2).value
                    Cr9(3) = xlsheet.Cells(i, 3).value
                    DGV5.Rows.Add(Cr9)

                Else
                    If xlsheet.Cells(i + 1, 1).indentlevel < xlsheet.Cells(i, 1).indentlevel Then
                        ParentName = ""

                        Dim GP_NAME As String
                        GP_NAME = xlsheet.Cells(i, 1).value
                        GP_NAME = GP_NAME.Replace(Chr(160), "")
                        Dim Cr9(3) As String
                        Cr9(0) = ParentName
                        Cr9(1) = GP_NAME
                        Cr9(2) = xlsheet.Cells(i, 2).value
                        Cr9(3) = xlsheet.Cells(i, 3).value
                        DGV5.Rows.Add(Cr9)
                    Else
                        ' The parent text is kept as read, without trimming or removing character
                        ' 160.
                        ParentName = xlsheet.Cells(i, 1).value
                    End If
                End If
            End If
        Next
        xlApp.Application.Workbooks.Close()
        xlApp.Quit()
        xlApp = Nothing
        ' Copies amounts onto the master list. A DGV5 row matches the first DGV4 row with the same
        ' trimmed, case-insensitive name when the DGV5 parent is blank or equal to the DGV4
        ' parent. The match gets "ok" in column 4, debit in column 2, credit in column 3 and their
        ' sum in column 6. Example: Dr 500 and Cr 200 give 700.
        For i = 0 To DGV5.Rows.Count - 1
            Dim blnF As Byte = 0
            For K = 0 To DGV4.Rows.Count - 1
                If ((UCase(Trim(DGV5.Rows(i).Cells(1).Value)) = UCase(Trim(DGV4.Rows(K).Cells(1).Value)) And DGV5.Rows(i).Cells(0).Value & "" = "") Or (UCase(Trim(DGV5.Rows(i).Cells(1).Value)) = UCase(Trim(DGV4.Rows(K).Cells(1).Value)) And UCase(Trim(DGV5.Rows(i).Cells(0).Value & "")) = UCase(Trim(DGV4.Rows(K).Cells(0).Value)))) Then
                    DGV4.Rows(K).Cells(4).Value = "ok"
                    DGV4.Rows(K).Cells(6).Value = Val(DGV5.Rows(i).Cells(2).Value & "") + Val(DGV5.Rows(i).Cells(3).Value & "")
                    DGV4.Rows(K).Cells(2).Value = Val(DGV5.Rows(i).Cells(2).Value & "")
                    DGV4.Rows(K).Cells(3).Value = Val(DGV5.Rows(i).Cells(3).Value & "")
                    blnF = 1
                    Exit For
                End If
            Next
        Next
        Dim RTab As New VallavexTable
        Dim RTab1 As New VallavexTable
        Dim p_id As Double
        p_id = 0
        ' p_id is the next free group position in Maacct2 and m_id the next ledger id in the
        ' company table; isnull makes an empty result start at 1.
        RTab1.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 where code='" & GlCode & "'", CnnSQL)
        If RTab1.Rows.Count > 0 Then
            p_id = RTab1.Rows(0).Item("Pos")
        End If
        Dim m_id As Double
        m_id = 0
        RTab1.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & GlCode, CnnSQL)
        If RTab1.Rows.Count > 0 Then
            m_id = RTab1.Rows(0).Item("Mid")
        End If
        Dim Hf As Double
        PB3.Minimum = 0
        PB3.Maximum = DGV4.Rows.Count - 1
        PB3.Step = 1
        PB3.Visible = True
        For i = 0 To DGV4.Rows.Count - 1
            If DGV4.Rows(i).Cells(4).Value & "" <> "" Then
                ' Looks up the row's group (DGV4 column 0) by trimmed, upper-cased name with
                ' apostrophes removed. Names are written without apostrophes below too, so lookups
                ' and inserts agree.
                RTab.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and upper(rtrim(Name))='" & Replace(UCase(Trim(DGV4.Rows(i).Cells(0).Value)), "'", "") & "'", CnnSQL)
                If RTab.Rows.Count = 0 Then
                    ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ( '" & Replace(Trim(DGV4.Rows(i).Cells(0).Value), "'", "") & "'," & p_id & ",'" & GlCode & "')", CnnSQL)
                    Dim GrpPos As Double = p_id
                    ' Finds the new group in DGV6 and walks back to the top of the list. Each
                    ' earlier row with a smaller depth that is not yet in Maacct2 is inserted with
                    ' the next position and its DGV6 parent, left blank when that parent equals
                    ' its own name. The first same-depth row, the group's own row at L = K, sets
                    ' the group's Parent, and f keeps later same-depth rows from overwriting it.
                    For K = 0 To DGV6.Rows.Count - 1
                        If Replace(UCase(Trim(DGV6.Rows(K).Cells(1).Value)), "'", "") = Replace(UCase(Trim(DGV4.Rows(i).Cells(0).Value)), "'", "") Then
                            Dim f As Byte = 0
                            For L = K To 0 Step -1
                                If Val(DGV6.Rows(L).Cells(0).Value) < Val(DGV6.Rows(K).Cells(0).Value) Then
                                    Dim RTAB2 As New VallavexTable
                                    RTAB2.OpenTable("Select * from  Maacct2 Where Code='" & GlCode & "' and upper(rtrim(Name))='" & Replace(UCase(Trim(DGV6.Rows(L).Cells(1).Value)), "'", "") & "'", CnnSQL)
                                    If RTAB2.Rows.Count = 0 Then
                                        p_id = p_id + 1
                                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(Trim(DGV6.Rows(L).Cells(1).Value), "'", "") & "'," & p_id & ",'" & GlCode & "','" & IIf(Replace(Trim(DGV6.Rows(L).Cells(1).Value), "'", "") <> Replace(Trim(DGV6.Rows(L).Cells(2).Value), "'", ""), Replace(Trim(DGV6.Rows(L).Cells(2).Value), "'", ""), "") & "')", CnnSQL)
                                    End If
                                ElseIf Val(DGV6.Rows(L).Cells(0).Value) = Val(DGV6.Rows(K).Cells(0).Value) And f = 0 Then
                                    ExecuteSQL("Update  Maacct2 Set Parent='" & IIf(Replace(Trim(DGV6.Rows(L).Cells(1).Value), "'", "") <> Replace(Trim(DGV6.Rows(L).Cells(2).Value), "'", ""), Replace(Trim(DGV6.Rows(L).Cells(2).Value), "'", ""), "") & "' Where Code='" & GlCode & "' and Name='" & Replace(UCase(Trim(DGV4.Rows(i).Cells(0).Value)), "'", "") & "'", CnnSQL)
                                    f = 1
                                End If
                            Next
                        End If
                    Next
                    ' The stored amount is debit minus credit: Dr 500 and Cr 200 give 300.
                    Dim Cramt As Double = 0
                    Dim DRAmt As Double = 0
                    Dim TotAmt As Double = 0
                    DRAmt = Val(DGV4.Rows(i).Cells(2).Value & "")
                    Cramt = Val(DGV4.Rows(i).Cells(3).Value & "") * (-1)
                    TotAmt = Cramt + DRAmt
                    Dim RTD As New VallavexTable
                    ' If a ledger with the same name already exists, the new one is saved as "name
                    ' [group]" so the two stay distinct.
                    RTD.OpenTable("Select * from Maacct_" & GlCode & " Where  upper(rtrim(Name))='" & Replace(UCase(Trim(DGV4.Rows(i).Cells(1).Value)), "'", "") & "'", CnnSQL)
                    If RTD.Rows.Count > 0 Then
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & m_id & ",'" & Replace(Trim(DGV4.Rows(i).Cells(1).Value), "'", "") & " [" & Replace(Trim(DGV4.Rows(i).Cells(0).Value), "'", "") & "]'," & GrpPos & ",'" & GlCode & "'," & TotAmt & ")", CnnSQL)
                    Else
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & m_id & ",'" & Replace(Trim(DGV4.Rows(i).Cells(1).Value), "'", "") & "'," & GrpPos & ",'" & GlCode & "'," & TotAmt & ")", CnnSQL)
                    End If
                    ' Positions advance only when a group was created; ledger ids advance for
                    ' every saved ledger.
                    p_id = p_id + 1
                    m_id = m_id + 1
                Else
                    ' For an existing group, the ledger takes the POS of the Maacct2 row found
                    ' above.
                    Dim RTD As New VallavexTable
                    Dim Cramt As Double = 0
                    Dim DRAmt As Double = 0
                    Dim TotAmt As Double = 0
                    DRAmt = Val(DGV4.Rows(i).Cells(2).Value & "")
                    Cramt = Val(DGV4.Rows(i).Cells(3).Value & "") * (-1)
                    TotAmt = Cramt + DRAmt
                    RTD.OpenTable("Select * from Maacct_" & GlCode & " Where  upper(rtrim(Name))='" & Replace(UCase(Trim(DGV4.Rows(i).Cells(1).Value)), "'", "") & "'", CnnSQL)
                    If RTD.Rows.Count > 0 Then
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & m_id & ",'" & Replace(Trim(DGV4.Rows(i).Cells(1).Value), "'", "") & " [" & Replace(Trim(DGV4.Rows(i).Cells(0).Value), "'", "") & "]'," & RTab.Rows(0).Item("POS") & ",'" & GlCode & "'," & TotAmt & ")", CnnSQL)
                    Else
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & m_id & ",'" & Replace(Trim(DGV4.Rows(i).Cells(1).Value), "'", "") & "'," & RTab.Rows(0).Item("POS") & ",'" & GlCode & "'," & TotAmt & ")", CnnSQL)
                    End If
                    m_id = m_id + 1
                End If

            Else
                Hf = i
            End If
            PB3.Value = i
        Next
    End Sub
End Class
