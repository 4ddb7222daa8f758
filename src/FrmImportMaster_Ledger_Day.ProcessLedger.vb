Imports System.Data.Odbc

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clearing is optional. If the user answers No, or no TRVCHR rows exist for the code, the
    ''' existing daybook rows stay and ProcessDayBook_TXT_New adds its data next to them. Either way
    ''' the import runs next.
    ''' </summary>
    Private Sub ProcessDaybook(ByVal rPath As String)
        Dim RsTrvchr As New VallavexTable

        'Delete Import data as new data to be added Then
        RsTrvchr.OpenTable("SELECT top 1 * FROM TRVCHR WHERE rtrim(code) = '" & Trim(GlCode) & "'", CnnSQL)
        ' One row is enough to decide whether to ask, so the query stops after the first match.
        If RsTrvchr.Rows.Count > 0 Then
            If MsgBox("Do you want to clear Daybook first.", vbYesNo + vbQuestion, GLMDATitle & " - Question") = vbYes Then
                ExecuteSQL("DELETE from trvchr where code='" & GlCode & "'")
            End If
        End If

        ProcessDayBook_TXT_New(rPath)
    End Sub

    ''' <summary>
    ''' Looks up an account by its exact name within the current GlCode and returns the M_ID of the
    ''' first matching row. It returns "" when nothing matches. Quotes in the name are doubled so
    ''' the SQL literal stays intact.
    ''' </summary>
    Function GetAccID(ByVal Na As String) As String
        Dim rsAcct As New VallavexTable
        GetAccID = ""
        rsAcct.OpenTable("Select *from MAACCT Where Name='" & Replace(Na, "'", "''") & "' and code = '" & Trim(GlCode) & "'", CnnSQL)
        If rsAcct.Rows.Count > 0 Then
            GetAccID = rsAcct.Rows(0).Item("M_ID")
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the opening balances from an XML export in which three tables run in parallel: row
    ''' i of DSPACCNAME, DSPOPDRAMT and DSPOPCRAMT describe the same account. Every MAACCT row for
    ''' the code is deleted first, then one row is inserted per account.
    ''' </summary>
    Private Sub ProcessLedger(ByVal rPath As String)
        Dim ds As New DataSet
        Dim dt As DataTable


        ds.ReadXml(rPath)

        Dim DrTable, AccName As DataTable
        ' Only the debit table is checked for. DSPACCNAME and DSPOPCRAMT are then used as if
        ' present.
        If ds.Tables.Contains("DSPOPDRAMT") Then
            AccName = ds.Tables("DSPACCNAME")
            DrTable = ds.Tables("DSPOPDRAMT")
            dt = ds.Tables("DSPOPCRAMT")
        Else
            MsgBox("Please give Opening Trial Balance...", MsgBoxStyle.Information)
            ds.Dispose()
            Exit Sub
        End If

        Dim Deb As Short
        Dim MID As Double
        Dim Amt, CrAmt As Double
        Dim AccLedName As String
        Dim i As Integer

        Deb = 0

        ExecuteSQL("DELETE from MAACCT where code='" & GlCode & "'")


        Dim rs As OdbcDataReader
        rs = Nothing
        ' isnull turns an empty result into 1, so numbering starts at 1 when no rows remain for
        ' the code after the delete.
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM MAACCT WHERE rtrim(code) = '" & Trim(GlCode) & "' ", rs, CnnSQL)
        Do While rs.Read
            MID = Val(rs(0) & "")
        Loop
        rs.Close()
        rs = Nothing


        PB3.Minimum = 0
        PB3.Maximum = AccName.Rows.Count
        PB3.Step = 1
        PB3.Visible = True

        ' The name table sets the row count, so the debit and credit tables must have at least as
        ' many rows.
        For i = 0 To AccName.Rows.Count - 1
            ' The Catch repeats the same reads, so a failing row raises on the second try.
            Try
                Amt = Val(DrTable.Rows(i).Item("DSPOPDRAMTA"))
                CrAmt = Val(dt.Rows(i).Item("DSPOPCRAMTA"))
            Catch
                Amt = Val(DrTable.Rows(i).Item("DSPOPDRAMTA"))
                CrAmt = Val(dt.Rows(i).Item("DSPOPCRAMTA"))
            End Try
            ' Deb is 1 for a debit-only row and 0 for a credit-only row. When both amounts are
            ' non-zero, or both are zero, Deb keeps the previous row's value.
            If Val(Amt) <> 0 And Val(CrAmt) = 0 Then Deb = 1
            If Val(CrAmt) <> 0 And Val(Amt) = 0 Then Deb = 0

            AccLedName = AccName.Rows(i).Item("DSPDISPNAME")
            AccLedName = Replace(AccLedName, vbLf, "")
            AccLedName = Trim(AccLedName)
            ' After Trim this removes one trailing carriage return. An empty name makes Mid start
            ' at 0, which raises an error.
            If Asc(Microsoft.VisualBasic.Mid(AccLedName, Len(AccLedName), 1)) = 32 Or Asc(Microsoft.VisualBasic.Mid(AccLedName, Len(AccLedName), 1)) = 13 Then AccLedName = Microsoft.VisualBasic.Mid(AccLedName, 1, Len(AccLedName) - 1)

            ' Both branches negate the amount they store. A debit value of -500 is saved as 500
            ' with type 1.
            If Deb = 1 Then
                Amt = Amt * (-1)
                ' Apostrophes are dropped and "|" becomes "\" in the stored name.
                ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount) values(" & Val(MID) & ",'" & GlCode & "','" & Replace(Replace(Trim(AccLedName), "'", ""), "|", "\") & "'," & Deb & "," & Amt & ")")
            Else
                CrAmt = CrAmt * (-1)
                ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount) values(" & Val(MID) & ",'" & GlCode & "','" & Replace(Replace(Trim(AccLedName), "'", ""), "|", "\") & "'," & Deb & "," & CrAmt & ")")
            End If
            ' Each account takes the next M_id in file order.
            MID += 1

            PB3.Value = i + 1
            PB3.Refresh()
            ' DoEvents lets the form repaint the progress bar during the loop.
            System.Windows.Forms.Application.DoEvents()

        Next
        PB3.Refresh()
        PB3.Value = PB3.Maximum
        System.Windows.Forms.Application.DoEvents()
        PB3.Refresh()
        System.Windows.Forms.Application.DoEvents()
        PB3.Refresh()
        ds.Dispose()

    End Sub

    ''' <summary>
    ''' Reads the same three parallel tables but only updates Amount on MAACCT rows already present
    ''' for the code, matched by name. Accounts that are not present get no row.
    ''' </summary>
    Private Sub ProcessLedger_New(ByVal rPath As String)
        Dim ds As New DataSet
        Dim dt As DataTable


        ds.ReadXml(rPath)

        Dim AccName, DrTable As DataTable
        If ds.Tables.Contains("DSPOPDRAMT") Then
            AccName = ds.Tables("DSPACCNAME")
            DrTable = ds.Tables("DSPOPDRAMT")
            dt = ds.Tables("DSPOPCRAMT")
        Else
            MsgBox("Please give Opening Trial Balance...", MsgBoxStyle.Information)
            ds.Dispose()
            Exit Sub
        End If

        Dim SqlStr As String = ""
        Dim i As Integer
        Dim Cnt As Integer
        Dim MID As Double
        Dim Amt, CrAmt As Double
        Dim AccLedName As String
        Dim Deb As Short

        Cnt = 0
        Deb = 0

        Dim rs As OdbcDataReader
        rs = Nothing
        ExecuteReader("SELECT isnull(max(M_id)+1,1) FROM MAACCT WHERE rtrim(code) = '" & Trim(GlCode) & "' ", rs, CnnSQL)
        Do While rs.Read
            MID = Val(rs(0) & "")
        Loop
        rs.Close()
        rs = Nothing


        PB3.Minimum = 0
        PB3.Maximum = AccName.Rows.Count
        PB3.Step = 1
        PB3.Visible = True


        Dim RsMaLedg As New VallavexTable

        For i = 0 To AccName.Rows.Count - 1
            Try
                Amt = Val(DrTable.Rows(i).Item("DSPOPDRAMTA"))
                CrAmt = Val(dt.Rows(i).Item("DSPOPCRAMTA"))
            Catch
                Amt = Val(DrTable.Rows(i).Item("DSPOPDRAMTA"))
                CrAmt = Val(dt.Rows(i).Item("DSPOPCRAMTA"))
            End Try

            If Val(Amt) <> 0 And Val(CrAmt) = 0 Then Deb = 1
            If Val(CrAmt) <> 0 And Val(Amt) = 0 Then Deb = 0

            AccLedName = AccName.Rows(i).Item("DSPDISPNAME")
            AccLedName = Replace(AccLedName, vbLf, "")
            AccLedName = Trim(AccLedName)
            If Asc(Microsoft.VisualBasic.Mid(AccLedName, Len(AccLedName), 1)) = 32 Or Asc(Microsoft.VisualBasic.Mid(AccLedName, Len(AccLedName), 1)) = 13 Then AccLedName = Microsoft.VisualBasic.Mid(AccLedName, 1, Len(AccLedName) - 1)

            ' The name is cleaned the same way as on insert, so it matches rows stored by
            ' ProcessLedger. Every row with that name is updated. IIf evaluates both amounts and
            ' picks one by Deb.
            SqlStr = SqlStr & "Update MAACCT Set Amount=" & IIf(Deb = 1, Amt * (-1), CrAmt * (-1)) & " where code='" & GlCode & "' and Name='" & Replace(Replace(Trim(AccLedName), "'", ""), "|", "\") & "'" & vbCrLf

            Cnt = Cnt + 1
            ' Statements are joined by line breaks and sent 500 at a time in one ExecuteSQL call.
            If Cnt >= 500 Then
                ExecuteSQL(SqlStr)
                SqlStr = ""
                Cnt = 0
            End If

            PB3.Value = i + 1
            PB3.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Next

        ' Sends the last partial batch, if any.
        If SqlStr <> "" Then
            ExecuteSQL(SqlStr)
            SqlStr = ""
        End If
        PB3.Refresh()
        PB3.Value = PB3.Maximum
        System.Windows.Forms.Application.DoEvents()
        PB3.Refresh()
        System.Windows.Forms.Application.DoEvents()
        PB3.Refresh()
        ds.Dispose()

    End Sub

End Class
