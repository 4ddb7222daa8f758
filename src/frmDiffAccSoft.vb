' Lets the user pick a default data import method. Each of the four choice buttons asks for Yes/No
' confirmation. On Yes it replaces the IMPDATA row in U_Misc for the current GLId with a short
' code and sets FrmImportMaster_Ledger_Day.FImpTy to that same code. It then shows that form and
' disposes this one. Button2 disposes the form without writing anything.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class FrmDiffAccSoft

    Private Sub CmdSmryReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTally.Click
        ' On No nothing is saved and this window stays open.
        If MsgBox("You Want To Set It To Default Data Import Method...", MsgBoxStyle.YesNo) = vbYes Then
            ' The delete runs before the insert so a repeated choice replaces the stored code
            ' instead of adding another IMPDATA row for this GLId. Single quotes in GLId are
            ' doubled, so a value such as A'B becomes 'A''B' inside the SQL literal.
            ExecuteSQL("Delete from U_Misc Where Code='" & Replace(CStr(GLId), "'", "''") & "' and T_Type='IMPDATA'", CnnSQL)
            ExecuteSQL("Insert Into U_Misc (Code,T_Type,M_Desc) VALUES ('" & Replace(CStr(GLId), "'", "''") & "','IMPDATA','T')", CnnSQL)

            ' FImpTy is set before Show so the import form opens with the same code just stored in
            ' M_Desc, here T.
            FrmImportMaster_Ledger_Day.FImpTy = "T"
            FrmImportMaster_Ledger_Day.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("You Want To Set It To Default Data Import Method...", MsgBoxStyle.YesNo) = vbYes Then
            ExecuteSQL("Delete from U_Misc Where Code='" & Replace(CStr(GLId), "'", "''") & "' and T_Type='IMPDATA'", CnnSQL)
            ' Same steps as the handler above, but the stored and passed code is FARV.
            ExecuteSQL("Insert Into U_Misc (Code,T_Type,M_Desc) VALUES ('" & Replace(CStr(GLId), "'", "''") & "','IMPDATA','FARV')", CnnSQL)

            FrmImportMaster_Ledger_Day.FImpTy = "FARV"
            FrmImportMaster_Ledger_Day.Show()
            Me.Dispose()
        End If
    End Sub


    Private Sub FrmDiffAccSoft_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closes without touching U_Misc, so whatever method was stored earlier stays in place.
        Me.Dispose()
    End Sub


    Private Sub CmdMDAxls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMDAxls.Click
        If MsgBox("You Want To Set It To Default Data Import Method...", MsgBoxStyle.YesNo) = vbYes Then
            ExecuteSQL("Delete from U_Misc Where Code='" & Replace(CStr(GLId), "'", "''") & "' and T_Type='IMPDATA'", CnnSQL)
            ' Same steps again, with the code MDAXLS.
            ExecuteSQL("Insert Into U_Misc (Code,T_Type,M_Desc) VALUES ('" & Replace(CStr(GLId), "'", "''") & "','IMPDATA','MDAXLS')", CnnSQL)

            FrmImportMaster_Ledger_Day.FImpTy = "MDAXLS"
            FrmImportMaster_Ledger_Day.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub CmdBusy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBusy.Click
        If MsgBox("You Want To Set It To Default Data Import Method...", MsgBoxStyle.YesNo) = vbYes Then
            ExecuteSQL("Delete from U_Misc Where Code='" & Replace(CStr(GLId), "'", "''") & "' and T_Type='IMPDATA'", CnnSQL)
            ' Same steps again, with the code BUSYXLS.
            ExecuteSQL("Insert Into U_Misc (Code,T_Type,M_Desc) VALUES ('" & Replace(CStr(GLId), "'", "''") & "','IMPDATA','BUSYXLS')", CnnSQL)

            FrmImportMaster_Ledger_Day.FImpTy = "BUSYXLS"
            FrmImportMaster_Ledger_Day.Show()
            Me.Dispose()
        End If
    End Sub
End Class
