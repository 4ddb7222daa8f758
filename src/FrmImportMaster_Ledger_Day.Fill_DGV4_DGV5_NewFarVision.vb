Partial Public Class FrmImportMaster_Ledger_Day
    Inherits Form

    ''' <summary>
    ''' Does the same rebuild for a FarVision layout whose hierarchy comes from the Excel indent
    ''' level of column A rather than a level column. Here the matched balances from the second
    ''' sheet replace the master amounts before accounts and groups are written.
    ''' </summary>
    Public Sub Fill_DGV4_DGV5_NewFarVision()
        Dim xlapp As Object = CreateObject("Excel.Application")
        xlapp.Workbooks.Open(TxtMaster.Text)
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
        SetDGV4()
        Dim xlwb As Object = xlapp.ActiveWorkbook
        Dim xlws As Object = xlwb.ActiveSheet
        xlws = xlwb.Worksheets.Item(1)

        Me.SetDGV4()

        Dim L As Double
        ' Master data is read from row 13 onward. There is no header search, so the sheet must
        ' keep this fixed layout.
        L = 13
        PB2.Maximum = xlws.UsedRange.Rows.Count
        PB2.Minimum = L
        PB2.Visible = True
        Dim Par As String = ""
        Dim I As Integer
        Dim K As Integer

        I = 14
        Dim x As Integer
        K = 0
        Dim Temp(15) As String
        Dim sArray() As String
        Dim R As Integer
        Dim F2 As String

        ' Temp holds, for each indent level, the last name seen at that level. Each row records
        ' itself in its own slot and takes the name one level up as Par, and a row at indent 0 is
        ' its own Par. For example, "Assets" at 0, "Current Assets" at 1 and "Cash" at 2 give Cash
        ' the parent Current Assets. Excel caps indent at 15, which fits the 16 slots.
        For R = L To xlws.UsedRange.Rows.Count
            If Not IsNothing(xlws.cells(R, 1).value) Then
                If xlws.cells(R, 1).indentlevel < xlws.cells(R + 1, 1).indentlevel Then
                    K = K + 1
                    Temp(xlws.cells(R, 1).indentlevel) = xlws.cells(R, 1).value

                    If xlws.cells(R, 1).indentlevel > 0 Then
                        Par = Temp(xlws.cells(R, 1).indentlevel - 1)
                    Else
                        Par = Temp(xlws.cells(R, 1).indentlevel)
                    End If
                Else
                    Temp(xlws.cells(R, 1).indentlevel) = xlws.cells(R, 1).value
                    If xlws.cells(R, 1).indentlevel > 0 Then
                        Par = Temp(xlws.cells(R, 1).indentlevel - 1)
                    Else
                        Par = Temp(xlws.cells(R, 1).indentlevel)
                    End If
                    x = xlws.cells(R, 1).indentlevel
                    x = x - 1
                End If
                F2 = xlws.cells(R, 1).value
                F2 = F2.Replace(Chr(160), "")
                ' In this grid, DGV4 column 0 holds the parent name, not a level, and columns 2
                ' and 3 hold sheet columns B and C.
                sArray = New String() {Par, F2, xlws.cells(R, 2).value, xlws.cells(R, 3).value}
                DGV4.Rows.Add(sArray)
            End If
            PB2.Step = PB2.Step + 1
            PB2.Value = R
        Next
        xlapp.Application.Workbooks.Close()
        xlapp.Quit()
        xlapp = Nothing
        SetDGV5()
        Dim xlapp1 As Object = CreateObject("Excel.Application")
        xlapp1.Workbooks.Open(TxtPath.Text)
        Dim xlwb1 As Object = xlapp1.ActiveWorkbook
        Dim xlws1 As Object = xlwb1.ActiveSheet
        xlws1 = xlwb1.Worksheets.Item(1)
        Par = ""
        Dim R1 As Integer
        Dim F3 As String
        Dim F4 As String
        Dim sArray3() As String
        Dim sArray4() As String

        ' Balances start at row 14, skipping "Grand Total", and the next row's indent decides what
        ' each row is. If the next row is deeper, this row is a group: it becomes Par and is not
        ' added. If the indent is equal, the row is a leaf under the current Par. If the next row
        ' is shallower, the row is added with Par cleared, so the last entry before a group ends
        ' carries a blank parent.
        For R1 = 14 To xlws1.UsedRange.Rows.Count
            If Not IsNothing(xlws1.cells(R1, 1).value) And xlws1.cells(R1, 1).value <> "Grand Total" Then
                If xlws1.cells(R1 + 1, 1).indentlevel = xlws1.cells(R1, 1).indentlevel Then
                    F3 = xlws1.cells(R1, 1).value
                    F3 = F3.Replace(Chr(160), "")
                    sArray3 = New String() {Par, F3, xlws1.cells(R1, 2).value, xlws1.cells(R1, 3).value}
                    DGV5.Rows.Add(sArray3)
                Else
                    If xlws1.cells(R1 + 1, 1).indentlevel < xlws1.cells(R1, 1).indentlevel Then
                        Par = ""
                        F4 = xlws1.cells(R1, 1).value
                        F4 = F4.Replace(Chr(160), "")
                        sArray4 = New String() {Par, F4, xlws1.cells(R1, 2).value, xlws1.cells(R1, 3).value}
                        DGV5.Rows.Add(sArray4)
                    Else
                        Par = xlws1.cells(R1, 1).value
                    End If
                End If
            End If
        Next
        xlapp1.Application.Workbooks.Close()
        xlapp1.Quit()
        xlapp1 = Nothing

        Dim Ar1, Ar2 As Integer
        ' A DGV5 row matches the first DGV4 row with the same trimmed, case-insensitive name,
        ' provided the DGV5 parent is blank or equals the DGV4 parent; this separates same-named
        ' accounts in different groups. A match sets column 4 to "ok" and column 6 to the sum of
        ' the two amounts. It also overwrites columns 2 and 3 with DGV5's debit and credit. The
        ' jump leaves the inner loop after the first match.
        For Ar2 = 0 To DGV5.Rows.Count - 1
            Dim ThisMatch As Byte = 0
            For Ar1 = 0 To DGV4.Rows.Count - 1
                If (UCase(Trim(DGV5.Rows(Ar2).Cells(1).Value)) = UCase(Trim(DGV4.Rows(Ar1).Cells(1).Value)) And DGV5.Rows(Ar2).Cells(0).Value & "" = "") Or (UCase(Trim(DGV5.Rows(Ar2).Cells(1).Value)) = UCase(Trim(DGV4.Rows(Ar1).Cells(1).Value)) And UCase(Trim(DGV5.Rows(Ar2).Cells(0).Value & "")) = UCase(Trim(DGV4.Rows(Ar1).Cells(0).Value))) Then
                    DGV4.Rows(Ar1).Cells(4).Value = "ok"
                    DGV4.Rows(Ar1).Cells(6).Value = Val((DGV5.Rows(Ar2).Cells(2).Value & "")) + Val((DGV5.Rows(Ar2).Cells(3).Value & ""))
                    DGV4.Rows(Ar1).Cells(2).Value = Val((DGV5.Rows(Ar2).Cells(2).Value & ""))
                    DGV4.Rows(Ar1).Cells(3).Value = Val((DGV5.Rows(Ar2).Cells(3).Value & ""))
                    ThisMatch = 1
                    GoTo ExitLoop
                End If
            Next
ExitLoop:
        Next

        Dim RParent As New VallavexTable
        Dim RGGrade As New VallavexTable
        Dim POS As Double
        POS = 0
        ' POS and M_ID continue from the current maxima plus one, which is normally 1 after the
        ' deletes above.
        RGGrade.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & GlCode & "'", ModMain.CnnSQL)
        If RGGrade.Rows.Count > 0 Then
            POS = RGGrade.Rows(0)("Pos")
        End If
        Dim Mid As Double
        Mid = 0
        RGGrade.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & GlCode & " Where Code='" & GlCode & "'", ModMain.CnnSQL)
        If RGGrade.Rows.Count > 0 Then
            Mid = RGGrade.Rows(0)("Mid")
        End If

        PB3.Minimum = 0
        PB3.Maximum = DGV4.Rows.Count - 1
        PB3.Step = 1
        PB3.Visible = True

        ' PRow tracks the most recent unmatched DGV4 row, and its name becomes the group for the
        ' matched rows after it. For example, "Current Assets" (unmatched) followed by "Cash" and
        ' "Bank" (matched) files both under Current Assets. Matched rows that come before any
        ' unmatched row use row 0.
        Dim PRow As Double
        For Ar1 = 0 To DGV4.Rows.Count - 1
            If DGV4.Rows(Ar1).Cells(4).Value & "" <> "" Then
                DGV4.Rows(Ar1).Cells(5).Value = DGV4.Rows(PRow).Cells(1).Value
                ' Group names are compared upper-cased, with trailing spaces ignored on both
                ' sides.
                RParent.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and upper(rtrim(Name))='" & Replace(UCase(Trim(DGV4.Rows(PRow).Cells(1).Value)), "'", "''") & "'", ModMain.CnnSQL)
                If RParent.Rows.Count = 0 Then
                    ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ( '" & Replace(DGV4.Rows(PRow).Cells(1).Value & "", "'", "''") & "'," & "" & POS & "," & "'" & GlCode & "')", CnnSQL)
                    Dim DD As Double
                    Dim CC As Double
                    Dim tdd As Double
                    DD = 0
                    CC = 0
                    tdd = 0

                    DD = Val((DGV4.Rows(Ar1).Cells(2).Value & ""))
                    ' The stored amount is debit minus credit, so 0 debit and 1200 credit gives
                    ' -1200.
                    CC = Val((DGV4.Rows(Ar1).Cells(3).Value & "")) * -1
                    tdd = DD + CC
                    Dim RParent2 As New VallavexTable
                    ' If an account of the same name already exists, the new one is saved as "name
                    ' [parent]" using column 0. A second Cash under Current Assets therefore
                    ' becomes "Cash [Current Assets]".
                    RParent2.OpenTable("Select * from Maacct_" & GlCode & " Where Code='" & GlCode & "' and upper(rtrim(Name))='" & Replace(UCase(Trim(DGV4.Rows(Ar1).Cells(1).Value)), "'", "''") & "'", ModMain.CnnSQL)
                    If RParent2.Rows.Count > 0 Then
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & "" & Mid & "," & "'" & Replace(DGV4.Rows(Ar1).Cells(1).Value & "", "'", "''") & " [" & Replace(DGV4.Rows(Ar1).Cells(0).Value & "", "'", "''") & "]" & "'," & "" & POS & "," & "'" & GlCode & "'," & "" & tdd & ")", CnnSQL)
                    Else
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & "" & Mid & "," & "'" & Replace(DGV4.Rows(Ar1).Cells(1).Value & "", "'", "''") & "'," & "" & POS & "," & "'" & GlCode & "'," & "" & tdd & ")", CnnSQL)
                    End If
                    ' POS advances only when a new group is inserted, while M_ID advances for
                    ' every account.
                    POS = POS + 1
                    Mid = Mid + 1
                Else
                    Dim RParent1 As New VallavexTable
                    Dim DD1 As Double
                    Dim CC1 As Double
                    Dim tdd1 As Double
                    DD1 = 0
                    CC1 = 0
                    tdd1 = 0
                    DD1 = Val((DGV4.Rows(Ar1).Cells(2).Value & ""))
                    CC1 = Val((DGV4.Rows(Ar1).Cells(3).Value & "")) * -1
                    tdd1 = DD1 + CC1
                    RParent1.OpenTable("Select * from Maacct_" & GlCode & " Where Code='" & GlCode & "' and upper(rtrim(Name))='" & Replace(UCase(Trim(DGV4.Rows(Ar1).Cells(1).Value)), "'", "''") & "'", ModMain.CnnSQL)
                    If RParent1.Rows.Count > 0 Then
                        ' The account takes its POS from the existing group row found by the
                        ' lookup above.
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & "" & Mid & "," & "'" & Replace(DGV4.Rows(Ar1).Cells(1).Value & "", "'", "''") & " [" & Replace(DGV4.Rows(Ar1).Cells(0).Value & "", "'", "''") & "]" & "'," & "" & RParent.Rows(0)("POS") & "," & "'" & GlCode & "'," & "" & tdd1 & ")", CnnSQL)
                    Else
                        ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,Amount) VALUES ( " & "" & Mid & "," & "'" & Replace(DGV4.Rows(Ar1).Cells(1).Value & "", "'", "''") & "'," & "" & RParent.Rows(0)("POS") & "," & "'" & GlCode & "'," & "" & tdd1 & ")", CnnSQL)
                    End If
                    Mid = Mid + 1
                End If
            Else
                ' Unmatched rows act as group headings, so this row's index is kept for the
                ' matched rows that follow.
                PRow = Ar1
            End If
            PB3.Value = Ar1
        Next
    End Sub

End Class
