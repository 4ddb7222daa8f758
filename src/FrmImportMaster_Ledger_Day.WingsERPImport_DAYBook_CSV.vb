' Imports a day book exported as a spreadsheet into the voucher table for the current GlCode.
' CreateCSVFor_WingsDayBook runs first and drives Excel to fix date and amount formats and strip
' commas, saving the first sheet as WingsDayBook.csv in the startup folder.
' WingsERPImport_DAYBook_CSV then reads that file line by line, skips everything up to a header
' row whose third field is "Voucher No", and turns each later voucher row into a DataRow. All rows
' are bulk-copied in one call, after which VoucherTypeLink is rebuilt from the distinct voucher
' types and OrgVType is copied from V_Type.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts the workbook named in TxtPath1 into a comma-separated file that the importer can
    ''' split with a plain Split on ",", using late-bound Excel automation.
    ''' </summary>
    Private Sub CreateCSVFor_WingsDayBook()

        ' The previous export is removed so the file read later comes from this run's SaveAs.
        If IO.File.Exists(Application.StartupPath & "\WingsDayBook.csv") = True Then
            IO.File.Delete(Application.StartupPath & "\WingsDayBook.csv")
        End If

        Dim xlxapp As Object
        Dim book As Object
        Dim SaveFileCSV As String
        Dim sheet As Object

        xlxapp = CreateObject("Excel.Application")
        ' Suppresses Excel prompts, such as the overwrite and CSV-format warnings on SaveAs, so
        ' automation does not block.
        xlxapp.DisplayAlerts = False

        book = xlxapp.Workbooks.Open(TxtPath1.Text)

        sheet = book.Sheets(1)


        ' Dates in column B are forced to dd/mm/yyyy because the importer cuts them by position:
        ' characters 1-2 day, 4-5 month, 7-10 year.
        sheet.Range("B1", "B" & (sheet.usedRange.rows.count)).NumberFormat = "dd/mm/yyyy;@"
        ' Debit and credit columns G and H get a plain numeric format so Val can read them without
        ' thousands separators.
        sheet.Range("G1", "H" & (sheet.usedRange.rows.count)).NumberFormat = "############.00;@"

        ' Commas inside cells would add extra fields once the sheet is saved as CSV, so they
        ' become spaces before saving.
        sheet.Range("A1", "L" & sheet.usedRange.rows.count).Replace(",", " ")
        sheet.Range("D1", "D" & sheet.usedRange.rows.count).Replace(",", " ")
        sheet.Range("E1", "E" & sheet.usedRange.rows.count).Replace(",", " ")
        sheet.Range("F1", "F" & sheet.usedRange.rows.count).Replace(",", " ")
        sheet.Range("J1", "J" & sheet.usedRange.rows.count).Replace(",", " ")
        sheet.Range("I1", "I" & sheet.usedRange.rows.count).Replace(",", " ")

        SaveFileCSV = Application.StartupPath & "\WingsDayBook.csv"

        ' The CSV keeps the cell text as formatted above, which is what the parser below depends
        ' on.
        book.SaveAs(SaveFileCSV, Microsoft.Office.Interop.Excel.XlFileFormat.xlCSV)
        book.Close()
        xlxapp.Quit()

    End Sub

    '------------------------------------------------ Wings Erp Day Book Import ------------------------------------------------------
    Public Sub WingsERPImport_DAYBook_CSV()
        ' Becomes True once the "Voucher No" header line is found; no rows are imported before
        ' that.
        Dim lpVnoHead As Boolean = False

        CreateCSVFor_WingsDayBook()

        Dim string_arr() As String
        Dim x_string_arr() As String

        Dim dtr1 As DataRow
        Dim FileDate As Object

        Dim dts As DataTable
        Dim NextId As Double

        Dim DrTmp As OdbcDataReader
        Dim FileLine As String
        Dim VnoTable As VallavexTable
        Dim Cnt As Integer
        Dim dt1 As VallavexTable = New VallavexTable
        Dim VchNo As Double
        Dim VDtl1 As Double
        Dim strdate As String
        Dim PartyGSTIN As String

        ' Used only to decide whether to offer clearing existing vouchers for this code; dt1 is
        ' reused later for voucher types.
        dt1.OpenTable("SELECT top 1 * FROM TRVCHR_" & GlCode & " WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        If dt1.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GLMDATitle & " - Question") = MsgBoxResult.Yes Then
                ' Clearing happens before the next ids are read, so after a delete both M_id and
                ' vno numbering restart from the bottom.
                ExecuteSQL("DELETE from trvchr_" & GlCode & " where code='" & GlCode & "'")
            End If
        End If

        NextId = 1
        DrTmp = Nothing
        ' Returns 1 when no rows exist for this code, otherwise one above the highest M_id; each
        ' imported row then takes the next value.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR_" & GlCode & " WHERE rtrim(code) = '" & Trim(GlCode) & "' ", DrTmp, CnnSQL)
        Do While DrTmp.Read
            NextId = Val(DrTmp(0) & "")
        Loop
        DrTmp.Close()
        DrTmp = Nothing

        VchNo = 0
        VnoTable = New VallavexTable
        ' Starting point for voucher numbers; it is raised each time the voucher number in the
        ' file changes.
        VnoTable.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR_" & GlCode & " WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If VnoTable.Rows.Count > 0 Then
            VchNo = Val(VnoTable.Value(0, "vno") & "")
        End If
        VnoTable = Nothing

        Dim UDesc2 As String = ""
        Dim vchVType As String = ""
        Dim vaPrtyName1 As String = ""
        Dim EnteredBy As String = ""
        Dim vchRefDt As String = ""
        Dim RefNo As String = ""

        ' The line count is used only to size the progress bar; parsing reads the file again
        ' through a StreamReader.
        string_arr = File.ReadAllLines(Application.StartupPath & "\WingsDayBook.csv")

        Pb1.Visible = True
        Pb1.Maximum = string_arr.Length + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        dts = New DataTable
        dts.Columns.Add("M_id", Type.GetType("System.Double"))
        dts.Columns.Add("code", Type.GetType("System.String"))
        dts.Columns.Add("name", Type.GetType("System.String"))
        dts.Columns.Add("Amount", Type.GetType("System.Double"))
        dts.Columns.Add("type", Type.GetType("System.Boolean"))
        dts.Columns.Add("date1", Type.GetType("System.DateTime"))
        dts.Columns.Add("vno", Type.GetType("System.Double"))
        dts.Columns.Add("U_Desc2", Type.GetType("System.String"))
        dts.Columns.Add("V_Type", Type.GetType("System.String"))
        dts.Columns.Add("RefNo", Type.GetType("System.String"))
        dts.Columns.Add("RefDT", Type.GetType("System.DateTime"))
        dts.Columns.Add("PartyGSTIN", Type.GetType("System.String"))
        dts.Columns.Add("ENTEREDBY", Type.GetType("System.String"))
        dts.Columns.Add("narr", Type.GetType("System.String"))
        dts.Columns.Add("OrgVno", Type.GetType("System.String"))

        Dim objreader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\WingsDayBook.csv")

        Dim lpOlvNo As String = ""
        Dim OrgVno As String = ""

        Do While objreader.EndOfStream = False

            ' Finds the next usable line: lines with 7 or fewer fields are skipped, and before the
            ' header every line is skipped.
            Do
                FileLine = objreader.ReadLine

                ' Apostrophes are dropped before splitting, so they never reach the row values.
                x_string_arr = Split(Replace(FileLine, "'", ""), ",")

                If x_string_arr.Length <= 7 Then
                    Continue Do
                End If
                If Trim(x_string_arr(2)) = "Voucher No" Then

                    lpVnoHead = True
                    ' The header line itself is not data, so the line after it is taken as the
                    ' first candidate row.
                    FileLine = objreader.ReadLine
                    x_string_arr = Split(Replace(FileLine, "'", ""), ",")
                    Exit Do
                Else
                    If lpVnoHead = True Then
                        Exit Do
                    End If
                End If

            Loop Until objreader.EndOfStream
            ' A 10-field row is treated as a cell broken across lines, so following lines are
            ' appended until the field count changes or the file ends.
            Do While x_string_arr.Length = 10 And objreader.EndOfStream = False
                FileLine = FileLine & objreader.ReadLine
                x_string_arr = Split(Replace(FileLine, "'", ""), ",")
            Loop
            If x_string_arr.Length <> 11 Then
                x_string_arr = Split(Replace(FileLine, "'", ""), ",")
            End If

            ' Rows with a blank voucher number add nothing, nor does a line left at the end of a
            ' file with no header or ending in short lines.
            If lpVnoHead = True And x_string_arr.Length > 7 AndAlso Trim(x_string_arr(2)) <> "" Then

                strdate = Trim(x_string_arr(1))
                ' Rebuilds the dd/mm/yyyy text as day-month-year, with the month passed through
                ' ChkMonth; the result is stored as date1.
                FileDate = Mid(strdate, 1, 2) & "-" & ChkMonth(Mid(strdate, 4, 2)) & "-" & Mid(strdate, 7, 4)
                vaPrtyName1 = Trim(x_string_arr(4))

                ' The description column sits at index 9 on an 11-field row; on other widths it is
                ' taken as the third field from the end.
                If x_string_arr.Length <> 11 Then

                    If UDesc2 = "" Then
                        UDesc2 = Trim(x_string_arr(x_string_arr.Length - 3))
                    Else
                        ' An earlier description is kept while the new one contains it; for
                        ' example, "Rent" stays when the next row has "Rent Paid" but is replaced
                        ' by "Salary".
                        If InStr(Trim(x_string_arr(x_string_arr.Length - 3)), UDesc2) = 0 Then
                            UDesc2 = Trim(x_string_arr(x_string_arr.Length - 3))
                        End If
                    End If
                Else
                    If UDesc2 = "" Then
                        UDesc2 = Trim(x_string_arr(9))
                    Else
                        If InStr(Trim(x_string_arr(9)), UDesc2) = 0 Then
                            UDesc2 = Trim(x_string_arr(9))
                        End If
                    End If
                End If
                ' Consecutive lines with the same voucher number share one vno; a change of
                ' number, even back to an earlier one, gets a new vno.
                If Trim(x_string_arr(2)) <> lpOlvNo Then
                    VchNo = VchNo + 1
                End If
                EnteredBy = ""
                vchVType = "Journal"
                ' "NULL" marks no reference date, so RefDT is left as DBNull below.
                vchRefDt = "NULL"
                RefNo = ""
                PartyGSTIN = ""
                lpOlvNo = Trim(x_string_arr(2))
                OrgVno = Trim(x_string_arr(2))
                ' A positive credit in column H is stored as a negative amount, otherwise the
                ' debit in column G is used; for example, G=0 and H=250 gives -250, and G=500 and
                ' H=0 gives 500.
                If Val(Trim(x_string_arr(7))) > 0 Then
                    VDtl1 = Val(Trim(x_string_arr(7))) * -1
                Else
                    VDtl1 = Val(Trim(x_string_arr(6)))
                End If

                dtr1 = dts.NewRow
                dtr1("M_id") = NextId
                dtr1("code") = GlCode
                ' Pipe characters in party names are stored as backslashes.
                dtr1("name") = Replace(Replace(vaPrtyName1, "'", ""), "|", "\")
                dtr1("Amount") = VDtl1
                dtr1("type") = True
                dtr1("date1") = FileDate
                dtr1("vno") = Val(VchNo)
                dtr1("U_Desc2") = Replace(UDesc2, "'", "")
                dtr1("V_Type") = vchVType
                dtr1("RefNo") = RefNo
                If vchRefDt <> "NULL" Then
                    dtr1("RefDT") = vchRefDt
                End If

                dtr1("PartyGSTIN") = PartyGSTIN
                dtr1("ENTEREDBY") = EnteredBy
                ' The source voucher number is kept both as narration and as OrgVno.
                dtr1("narr") = lpOlvNo
                dtr1("OrgVno") = OrgVno
                dts.Rows.Add(dtr1)
                NextId += 1
            End If
            Pb1.Refresh()
        Loop
        objreader.Close()

        ' All parsed rows are written in one bulk copy after the whole file is read, mapping
        ' columns by name, with a 2000-second timeout and batches of 5000 rows.
        Using copy = New SqlBulkCopy(CnnBulk)
            copy.DestinationTableName = "trvchr_" & GlCode
            copy.ColumnMappings.Add("M_id", "M_id")
            copy.ColumnMappings.Add("code", "code")
            copy.ColumnMappings.Add("name", "name")
            copy.ColumnMappings.Add("Amount", "Amount")
            copy.ColumnMappings.Add("type", "type")
            copy.ColumnMappings.Add("date1", "date1")
            copy.ColumnMappings.Add("vno", "vno")
            copy.ColumnMappings.Add("U_Desc2", "U_Desc2")
            copy.ColumnMappings.Add("V_Type", "V_Type")
            copy.ColumnMappings.Add("RefNo", "RefNo")
            copy.ColumnMappings.Add("RefDT", "RefDT")
            copy.ColumnMappings.Add("PartyGSTIN", "PartyGSTIN")
            copy.ColumnMappings.Add("ENTEREDBY", "ENTEREDBY")
            copy.ColumnMappings.Add("narr", "narr")
            copy.ColumnMappings.Add("OrgVno", "OrgVno")
            copy.BulkCopyTimeout = 2000
            copy.BatchSize = 5000
            copy.WriteToServer(dts)
        End Using

        ' Voucher types are read from the whole table for this code, so rows kept from earlier
        ' imports are included too.
        dt1.OpenTable("SELECT DISTINCT  V_Type aa FROM trvchr_" & GlCode & " WHERE code ='" & GlCode & "'  ORDER BY aa", CnnSQL)
        If dt1.Rows.Count > 0 Then
            ' The links for this code are deleted and rebuilt, so each distinct type appears once.
            ExecuteSQL("Delete from VoucherTypeLink where Code='" & GlCode & "'", CnnSQL)
            Dim lpVMstr As String = ""
            For Cnt = 0 To dt1.Rows.Count - 1
                ' Types containing "Cash Receipt" or "Cash Payment" map to those masters; every
                ' other type maps to "Journal".
                If InStr(dt1.Rows(Cnt).Item("aa").ToString, "Cash Receipt") > 0 Then
                    lpVMstr = "Cash Receipt"
                ElseIf InStr(dt1.Rows(Cnt).Item("aa").ToString, "Cash Payment") > 0 Then
                    lpVMstr = "Cash Payment"
                Else
                    lpVMstr = "Journal"
                End If
                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & lpVMstr & "','" & Replace(dt1.Rows(Cnt).Item("aa").ToString, "'", "''") & "')", CnnSQL)
            Next
        End If
        ' Copies V_Type into OrgVType for every row of this code, including rows imported before
        ' this run.
        ExecuteSQL("   UPDATE Trvchr_" & GlCode & "  SET OrgVType=V_Type WHERE code='" & GlCode & "' ", CnnSQL)
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        Application.DoEvents()
    End Sub
End Class
