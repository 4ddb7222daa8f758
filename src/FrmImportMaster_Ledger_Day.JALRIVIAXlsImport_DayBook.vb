Imports System.Data.Odbc

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the workbook at TxtPath1 through Excel automation and inserts one TRVCHR row for every
    ''' sheet row whose column A is filled. It then rebuilds VoucherTypeLink and fills POS and
    ''' AccountID from maacct by account name.
    ''' </summary>
    Public Sub JALRIVIAXlsImport_DayBook()

        Dim mID As Double
        Dim ocell As Object
        Dim VType, AccName, RefNo, blk15, PartyGSTIN, EnteredBy, UDesc2, RefDT As String

        Dim oExcel As Object
        oExcel = CreateObject("Excel.Application")

        Dim obook As Object
        obook = oExcel.Workbooks

        obook.Open(TxtPath1.Text)

        Dim obook1 As Object
        obook1 = oExcel.ActiveWorkbook

        Dim osheet As Object
        osheet = obook1.ActiveSheet

        ' This overwrites the active sheet, so the import always reads the first worksheet.
        osheet = obook1.Worksheets.Item(1)

        Dim rsmas, rsqada As VallavexTable
        rsmas = New VallavexTable
        ' Any existing row for GlCode triggers the question; answering No keeps those rows, and
        ' the new rows are numbered after them.
        rsmas.OpenTable("SELECT top 1 * FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        If rsmas.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", vbYesNo + vbQuestion, GLMDATITLE & " - Question") = vbYes Then
                ExecuteSQL("DELETE from trvchr where code='" & GlCode & "'")
            End If
        End If
        Dim orcadd As Odbc.OdbcDataReader

        orcadd = Nothing
        ' mID starts after the highest M_id for this code, or at 1 when there is none, and rises
        ' by one for each inserted row.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", orcadd, CnnSQL)
        While orcadd.Read
            mID = Val(orcadd.Item(0) & "")
        End While
        orcadd.Close()
        orcadd = Nothing
        Dim OrgVno, [Type] As Object

        Dim amt1 As Double
        Dim srno As Double = 0
        Dim i As Integer
        Dim idx As Integer
        rsqada = New VallavexTable
        ' srno starts at the next free vno and rises only when column K changes.
        rsqada.OpenTable("SELECT isnull(max(vno)+1,1) as vno FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)

        If rsqada.Rows.Count > 0 Then
            srno = Val(rsqada.Value(0, "vno") & "")
        End If
        rsqada = Nothing


        UDesc2 = ""
        VType = ""
        AccName = ""
        EnteredBy = ""
        RefDT = ""
        RefNo = ""
        Pb1.Visible = True
        ' The bar starts at 1 and advances once for every row from 2 onward, including skipped
        ' rows.
        Pb1.Maximum = osheet.UsedRange.Rows.Count + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        For i = 2 To osheet.UsedRange.Rows.Count
            If Not IsNothing(osheet.cells(i, 1).value) Then
                ocell = osheet.cells(i, 1).value
                AccName = osheet.cells(i, 3).value
                amt1 = Val(osheet.cells(i, 2).value)
                UDesc2 = osheet.cells(i, 6).value
                VType = osheet.cells(i, 9).value
                EnteredBy = osheet.cells(i, 10).value
                OrgVno = osheet.cells(i, 11).value
                blk15 = osheet.cells(i, 7).value

                If Not IsNothing(osheet.cells(i, 5).value) Then
                    ' Column E is read as text by position: characters 4–5 become the day, 1–2 go
                    ' through ChkMonth, and 7–10 give the year, which yields the quoted form
                    ' day-month-year.
                    RefDT = "'" & SqlText(Strings.Mid(osheet.cells(i, 5).value, 4, 2)) & _
                            "-" & SqlText(ChkMonth(Strings.Mid(osheet.cells(i, 5).value, 1, 2))) & _
                            "-" & SqlText(Strings.Mid(osheet.cells(i, 5).value, 7, 4)) & "'"
                Else
                    ' NULL is left unquoted so the column is stored as null.
                    RefDT = "NULL"
                End If

                RefNo = osheet.cells(i, 4).value

                ' [Type] starts as Nothing, and Nothing = "" is True in VB, so the first data row
                ' sets it. After that, column K values A, A, B give vno n, n, n+1, and OrgVno is
                ' blanked on the repeated row so that only the first row of each voucher keeps it.
                If [Type] = "" Then
                    [Type] = osheet.cells(i, 11).value
                Else
                    If [Type] = osheet.cells(i, 11).value Then
                        OrgVno = ""

                    Else
                        [Type] = osheet.cells(i, 11).value
                        OrgVno = osheet.cells(i, 11).value
                        srno = srno + 1
                    End If

                End If

                PartyGSTIN = osheet.cells(i, 8).value

                ' type is always 1. AccName loses apostrophes and has | turned into \, and UDesc2
                ' loses apostrophes, while the other text goes through SqlText. Narr receives
                ' [Type], which is column K.
                ExecuteSQL("INSERT INTO TRVCHR(m_id,code,name,amount,type,date1,vno,u_desc2,V_Type,RefNo,RefDT,PartyGSTIN,EnteredBy,Narr,OrgVno) values(" & _
                mID & ",'" & GlCode & "','" & _
                Replace(Replace(AccName, "'", ""), "|", "\") & "'," & _
               amt1 & ",1,'" & _
               SqlText(ocell) & "'," & Val(srno) & ",'" & Replace(UDesc2, "'", "") & "','" & SqlText(VType) & "','" & _
               SqlText(RefNo) & "'," & _
               RefDT & ",'" & _
               SqlText(PartyGSTIN) & "','" & SqlText(EnteredBy) & "','" & SqlText([Type]) & "','" & SqlText(OrgVno) & "')")

                mID += 1
            End If
            Pb1.Value += 1
        Next
        ' The distinct types include rows for this code kept from earlier imports; each type is
        ' linked to itself.
        rsmas.OpenTable("Select Distinct V_Type from Trvchr Where Code='" & GlCode & "' order by v_type", CnnSQL)
        If rsmas.Rows.Count > 0 Then
            ExecuteSQL("Delete from VoucherTypeLink where code='" & GlCode & "'", CnnSQL)
            For idx = 0 To rsmas.Rows.Count - 1
                ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ('" & GlCode & "','" & SqlText(rsmas.Rows(idx).Item("v_Type").ToString) & "','" & SqlText(rsmas.Rows(idx).Item("v_Type").ToString) & "')", CnnSQL)
            Next
        End If
        ' The subquery matches by name within the code and covers every row of the code, so names
        ' with no maacct match get NULL.
        ExecuteSQL("   UPDATE Trvchr " & _
                    "  SET POS = ( SELECT POS FROM maacct WHERE code='" & GlCode & "' and (maacct.name = Trvchr.Name) and code='" & GlCode & "' ) WHERE code='" & _
                    GlCode & "' ", CnnSQL)
        ExecuteSQL("   UPDATE Trvchr " & _
                    "  SET AccountID = ( SELECT M_id FROM maacct WHERE code='" & GlCode & "' and (maacct.name = Trvchr.Name) and code='" & GlCode & "' ) WHERE code='" & _
                    GlCode & "' ", CnnSQL)

        oExcel.Application.Workbooks.Close()
        oExcel.Quit()
        Pb1.Value = Pb1.Maximum
        Pb1.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Appending "" turns Nothing into an empty string before each apostrophe is doubled for a SQL
    ''' literal.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Replace(value & "", "'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds DGV4 with seven columns, and the AccGrp column takes the leftover width; a grid 800
    ''' wide gives 800−50−120−120−50−5−200−12 = 243.
    ''' </summary>
    Public Sub SetDGV4()
        DGV4.Rows.Clear()
        DGV4.Columns.Clear()

        DGV4.Columns.Add("Blk1", "Blk1")
        DGV4.Columns.Add("Name", "AccGrp")
        DGV4.Columns.Add("Text1", "Text1")
        DGV4.Columns.Add("Text2", "Text2")
        DGV4.Columns.Add("Text3", "Text3")
        DGV4.Columns.Add("Text4", "Text4")
        DGV4.Columns.Add("Text5", "Amt")

        DGV4.Columns(0).Width = 50
        DGV4.Columns(2).Width = 120
        DGV4.Columns(3).Width = 120
        DGV4.Columns(4).Width = 50
        DGV4.Columns(5).Width = 5
        DGV4.Columns(6).Width = 200
        DGV4.Columns(1).Width = DGV4.Width - DGV4.Columns(0).Width - DGV4.Columns(2).Width - DGV4.Columns(3).Width - DGV4.Columns(4).Width - DGV4.Columns(5).Width - DGV4.Columns(6).Width - 12
        DGV4.AllowUserToAddRows = False
        DGV4.AllowUserToResizeColumns = True

    End Sub


End Class
