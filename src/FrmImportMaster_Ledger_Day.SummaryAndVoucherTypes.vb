' Builds summary counts for the company held in GlCode and loads voucher-type parent links from an
' XML file. Fill_AccSmry clears that company's AccSmry rows, then inserts totals for groups,
' accounts per group, all accounts, distinct vouchers and vouchers per type, in that order.
' ProcessVoucherParent clears VoucherTypeLink for the same code and inserts one parent-to-name
' pair per VOUCHERTYPE row while advancing PB4. ChkMonth maps two-digit month strings to short
' month names.
Imports System.Data.OleDb
Imports System.Threading
Imports SelviNo.ModMain
Imports SelviNo.FrmLedgerReport
Imports SelviNo.FrmImportMaster
Imports SelviNo.ModuleTally

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

#Region "Summary and Voucher Type Import"
    Public Sub Fill_AccSmry()
        Dim RsAccTyp As New VallavexTable
        ExecuteSQL("Delete from AccSmry Where Code='" & GlCode & "'", CnnSQL)
        Dim i As Integer
        RsAccTyp.OpenTable("Select count(Name) as [tt] from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        ' A COUNT query with no GROUP BY returns exactly one row, so row 0 is always present, and
        ' it holds 0 when there are no groups.
        ExecuteSQL("Insert Into AccSmry (Code,Name,Total,Grp) VALUES ('" & GlCode & "','Total Groups','" & RsAccTyp.Rows(0).Item("tt").ToString & "',1)", CnnSQL)
        ' The correlated subquery counts the accounts in maacct_<code> whose pos matches each
        ' group's pos, giving the number of accounts in each group.
        RsAccTyp.OpenTable("Select Name ,(SELECT count(Pos) FROM maacct_" & GlCode & "  WHERE  Code='" & GlCode & "' and pos=m2.pos ) AS [tot] ,Pos from Maacct2 M2 Where Code='" & GlCode & "' order by name", CnnSQL)
        If RsAccTyp.Rows.Count > 0 Then
            For i = 0 To RsAccTyp.Rows.Count - 1
                ' Grp is built as text, so the group at i=2 gets '1.2' and the one at i=10 gets
                ' '1.10'. Single quotes in names are doubled to keep the SQL literal intact.
                ExecuteSQL("Insert Into AccSmry (Code,Name,Total,Grp,pos) VALUES ('" & GlCode & "','     >  " & Replace(RsAccTyp.Rows(i).Item("Name").ToString, "'", "''") & "','" & RsAccTyp.Rows(i).Item("tot").ToString & "','1." & i & "'," & Val(RsAccTyp.Rows(i).Item("Pos").ToString & "") & " )", CnnSQL)
            Next i
        End If
        RsAccTyp.OpenTable("Select count(Name) as [tt] from Maacct_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Insert Into AccSmry (Code,Name,Total) VALUES ('" & GlCode & "','Total Accounts','" & RsAccTyp.Rows(0).Item("tt").ToString & "')", CnnSQL)
        ' DISTINCT vno counts each voucher once, even when it has several rows in Trvchr.
        RsAccTyp.OpenTable("Select count(DISTINCT vno) as [tt] from Trvchr_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Insert Into AccSmry (Code,Name,Total) VALUES ('" & GlCode & "','Total Vouchers','" & RsAccTyp.Rows(0).Item("tt").ToString & "')", CnnSQL)
        RsAccTyp.OpenTable("Select V_Type,Count(Distinct VNo) as [tt] from Trvchr_" & GlCode & "  Where Code='" & GlCode & "' Group by V_Type", CnnSQL)

        If RsAccTyp.Rows.Count > 0 Then
            For i = 0 To RsAccTyp.Rows.Count - 1
                ExecuteSQL("Insert Into AccSmry (Code,Name,Total) VALUES ('" & GlCode & "','     >  Total " & Replace(RsAccTyp.Rows(i).Item("V_Type").ToString, "'", "''") & "','" & RsAccTyp.Rows(i).Item("tt").ToString & "')", CnnSQL)
            Next i
        End If
    End Sub
    Function ChkMonth(ByVal TempMonth As String) As String
        ' Only exact two-digit strings match. For example, "03" returns "Mar", while "3" or "13"
        ' returns an empty string.
        Select Case TempMonth
            Case "01" : Return "Jan"
            Case "02" : Return "Feb"
            Case "03" : Return "Mar"
            Case "04" : Return "Apr"
            Case "05" : Return "May"
            Case "06" : Return "Jun"
            Case "07" : Return "Jul"
            Case "08" : Return "Aug"
            Case "09" : Return "Sep"
            Case "10" : Return "Oct"
            Case "11" : Return "Nov"
            Case "12" : Return "Dec"
            Case Else : Return ""

        End Select
    End Function

    Private Sub ProcessVoucherParent(ByVal rPath As String)
        ExecuteSQL("DELETE from VoucherTypeLink where code='" & GlCode & "'")
        Dim ds = New DataSet
        Try
            ' A failed read is retried once. If the second read also fails, its exception reaches
            ' the caller.
            ds.ReadXml(rPath)
        Catch ex As Exception
            ds.ReadXml(rPath)
        End Try

        Dim myDataTable As System.Data.DataTable
        myDataTable = ds.Tables("VOUCHERTYPE")

        If myDataTable.Rows.Count > 0 Then
            PB4.Visible = True
            PB4.Minimum = 0
            PB4.Maximum = myDataTable.Rows.Count
            PB4.Step = 1
            For JK = 0 To myDataTable.Rows.Count - 1
                ' Parent is stored as V_Mstr and Name as V_Tran, with quotes doubled.
                ExecuteSQL("Insert Into  VoucherTypeLink (Code,V_Mstr,V_Tran)VALUES ( '" & GlCode & "','" & Replace(myDataTable.Rows(JK).Item("Parent").ToString(), "'", "''") & "','" & Replace(myDataTable.Rows(JK).Item("Name").ToString(), "'", "''") & "')", CnnSQL)
                ' Inside the loop, PB4 reaches at most Count-1. The bar is set to Maximum only
                ' after the loop ends.
                PB4.Value = JK
                PB4.Refresh()
                Application.DoEvents()
                PB4.Refresh()
            Next
        End If

        Thread.Sleep(100)
        PB4.Value = PB4.Maximum
        PB4.Refresh()
        Application.DoEvents()
        PB4.Refresh()
        PB4.Refresh()

    End Sub

#End Region
End Class
