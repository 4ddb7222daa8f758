Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Security.Cryptography

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits Form

    ''' <summary>
    ''' Rebuilds the company's masters straight from the first sheet of the TxtMaster workbook
    ''' through Excel: a bold cell in columns A to F is a group nested by its column, and a plain
    ''' cell is an account under the group inserted last, with its opening balance read from column
    ''' G.
    ''' </summary>
    Sub WingsERP_xlsImport()
        ' Every table here is emptied for the code before the workbook is opened.
        ExecuteSQL("Delete from Maacct Where Code='" & GlCode & "'", CnnSQL)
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

        Dim objExcel As Object, objBook As Object, objSheet As Object
        objExcel = CreateObject("Excel.Application")

        objExcel.Workbooks.Open(TxtMaster.Text)

        objBook = objExcel.ActiveWorkbook
        objSheet = objBook.ActiveSheet
        ' The first worksheet is read, whatever sheet is active.
        objSheet = objBook.Worksheets.Item(1)

        PB2.Maximum = objSheet.UsedRange.Rows.Count

        PB2.Minimum = 11
        PB2.Visible = True
        Dim Tbl As New VallavexTable, Tbl1 As New VallavexTable
        Dim Pos As Double, M_Id As Double
        Pos = 1
        M_Id = 1

        ' These settings replace the ones just above; with Step 0, only the explicit increments
        ' below move the bar.
        PB2.Maximum = objSheet.UsedRange.Rows.Count + 1
        PB2.Minimum = 1
        PB2.Step = 0
        PB2.Value = 1
        Dim J As Integer, K As Integer
        ' Data starts on the row after the "Account" header in column A, searched in rows 1 to the
        ' used count minus 1.
        For J = 1 To objSheet.UsedRange.Rows.Count - 1
            If IsNothing(objSheet.cells(J, 1).value) = False Then
                If objSheet.cells(J, 1).value = "Account" Then
                    K = J + 1
                    Exit For
                End If
            End If
        Next
        Dim Str As String = "A"
        Dim Name1 As String, Name2 As String, Name3 As String, Name4 As String, Name5 As String, Name6 As String
        ' The first nonblank cell among columns A to F sets the level, and Str keeps its column
        ' letter for the account check below.
        For J = K To objSheet.UsedRange.Rows.Count
            If IsNothing(objSheet.cells(J, 1).value) = False Then
                Str = "A"
                objSheet.Range("A" & J).Select()
                ' Bold marks a group whose parent is the last bold name one column to the left, so
                ' bold Assets in A followed by bold Current Assets in B gives Current Assets the
                ' parent Assets; column A groups get an empty parent.
                If objSheet.Range("A" & J).Font.Bold Then
                    Name1 = objSheet.cells(J, 1).value
                    ' Groups are matched on exact Name, so an existing one is not inserted again
                    ' and uses no Pos.
                    Tbl.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, 1).value, "'", "''") & "'", CnnSQL)
                    If Tbl.Rows.Count = 0 Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(objSheet.cells(J, 1).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "','')", CnnSQL)
                        ' Pos advances only when a group is inserted.
                        Pos = Pos + 1
                    End If
                End If
            ElseIf IsNothing(objSheet.cells(J, 2).value) = False Then
                Str = "B"
                objSheet.Range("B" & J).Select()
                If objSheet.Range("B" & J).Font.Bold Then
                    Name2 = objSheet.cells(J, 2).value
                    Tbl.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, 2).value, "'", "''") & "'", CnnSQL)
                    If Tbl.Rows.Count = 0 Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(objSheet.cells(J, 2).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "','" & Replace(Name1, "'", "''") & "')", CnnSQL)
                        Pos = Pos + 1
                    End If
                End If
            ElseIf IsNothing(objSheet.cells(J, 3).value) = False Then
                objSheet.Range("C" & J).Select()
                Str = "C"
                If objSheet.Range("C" & J).Font.Bold Then
                    Name3 = objSheet.cells(J, 3).value
                    Tbl.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, 3).value, "'", "''") & "'", CnnSQL)
                    If Tbl.Rows.Count = 0 Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(objSheet.cells(J, 3).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "','" & Replace(Name2, "'", "''") & "')", CnnSQL)
                        Pos = Pos + 1
                    End If
                End If
            ElseIf IsNothing(objSheet.cells(J, 4).value) = False Then
                Str = "D"
                objSheet.Range("D" & J).Select()
                If objSheet.Range("D" & J).Font.Bold Then
                    Name4 = objSheet.cells(J, 4).value
                    Tbl.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, 4).value, "'", "''") & "'", CnnSQL)
                    If Tbl.Rows.Count = 0 Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(objSheet.cells(J, 4).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "','" & Replace(Name3, "'", "''") & "')", CnnSQL)
                        Pos = Pos + 1
                    End If
                End If
            ElseIf IsNothing(objSheet.cells(J, 5).value) = False Then
                Str = "E"
                objSheet.Range("E" & J).Select()
                If objSheet.Range("E" & J).Font.Bold Then
                    Name5 = objSheet.cells(J, 5).value
                    Tbl.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, 5).value, "'", "''") & "'", CnnSQL)
                    If Tbl.Rows.Count = 0 Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(objSheet.cells(J, 5).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "','" & Replace(Name4, "'", "''") & "')", CnnSQL)
                        Pos = Pos + 1
                    End If
                End If
            ElseIf IsNothing(objSheet.cells(J, 6).value) = False Then
                Str = "F"
                objSheet.Range("F" & J).Select()
                If objSheet.Range("F" & J).Font.Bold Then
                    Name6 = objSheet.cells(J, 6).value
                    Tbl.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, 6).value, "'", "''") & "'", CnnSQL)
                    If Tbl.Rows.Count = 0 Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Replace(objSheet.cells(J, 6).value, "'", "''") & "'," & "" & Pos & "," & "'" & GlCode & "','" & Replace(Name5, "'", "''") & "')", CnnSQL)
                        Pos = Pos + 1
                    End If
                End If
            End If
            objSheet.Range(Str & J).Select()
            ' When A to F are all blank, Str keeps the previous column, the cell is empty, and the
            ' import stops at that row.
            If IsNothing(objSheet.cells(J, Str).value) Then Exit For
            ' A plain cell is an account, added only when no account of that name exists for the
            ' code.
            If objSheet.Range(Str & J).Font.Bold = False Then
                Dim TblMaacct As New VallavexTable
                TblMaacct.OpenTable("Select * from Maacct_" & GlCode & " Where Code='" & GlCode & "' and Name='" & Replace(objSheet.cells(J, Str).value, "'", "''") & "'", CnnSQL)
                If TblMaacct.Rows.Count = 0 Then
                    Dim Bal() As String, Amt As Double
                    ' Column G is split on spaces: with three words the amount is the middle one
                    ' and the marker the last, with two words the amount comes first; Dr keeps it
                    ' positive, any other marker negates it, and a single word, such as a bare
                    ' number, gives 0.
                    Bal = Split(objSheet.cells(J, 7).value, " ")
                    Amt = 0
                    If UBound(Bal) = 2 Then
                        If Bal(2) = "Dr" Then
                            ' Commas are removed because Val stops at them: Val of 1,250.00 is 1
                            ' but of 1250.00 is 1250, so 1,250.00 Dr gives 1250 and 500.00 Cr
                            ' gives -500.
                            Amt = Val(Replace(Bal(1), ",", ""))
                        Else
                            Amt = Val(Replace(Bal(1), ",", "")) * -1
                        End If
                    ElseIf UBound(Bal) = 1 Then
                        If Bal(1) = "Dr" Then
                            Amt = Val(Replace(Bal(0), ",", ""))
                        Else
                            Amt = Val(Replace(Bal(0), ",", "")) * -1
                        End If
                    End If
                    ' POS is Pos - 1, the POS of the group inserted most recently; after groups at
                    ' POS 1 and 2 the account gets 2, even when its own group already existed and
                    ' was not inserted.
                    ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,GSTIN,Amount) VALUES ( " & "" & M_Id & "," & "'" & Replace(objSheet.cells(J, Str).value, "'", "''") & "'," & "" & Pos - 1 & "," & "'" & GlCode & "'," & "''," & "" & Amt & ")", CnnSQL)
                    M_Id = M_Id + 1
                End If
                TblMaacct.Clear()
                TblMaacct.Dispose()
                TblMaacct = Nothing
            End If
            ' The bar moves on every second row, so it is about half full when it is set to its
            ' maximum below.
            If J Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next
        ' Closes every workbook of this Excel instance before quitting it.
        objExcel.Application.Workbooks.Close()
        objExcel.Quit()

        PB2.Value = PB2.Maximum
        PB2.Refresh()
        Application.DoEvents()
    End Sub
End Class
