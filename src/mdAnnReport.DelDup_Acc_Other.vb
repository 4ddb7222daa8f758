' Merges duplicate account rows in U_Account for the company code GlCode, one account type at a
' time. Each M_Account row is matched to U_Account rows with the same type, name and group. When
' one of those rows has a different A_Id, the row holding the master's A_Id is deleted, provided
' it has no dependants. The first mismatched row then takes over that row's A_Id, A_Order and
' A_TempCode, inside one transaction on CnnSQL.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports Newtonsoft.Json
Partial Module mdAnnReport
    Public Sub DelDup_Acc_Other()

        Dim tpAccStr As String = ""
        Dim cmdSave As OdbcCommand
        Dim rstemp As New VallavexTable
        Dim rsMainTemp As New VallavexTable
        Dim rsDupTemp As New VallavexTable
        Dim rsMainAcc As New VallavexTable
        cmdSave = New OdbcCommand
        Dim UpdStr As String
        Dim cnnTrans As OdbcTransaction
        ' The type names are fixed literals and go into the SQL unescaped.
        For tempCnt As Integer = 0 To 3
            tpAccStr = ""
            If tempCnt = 0 Then
                tpAccStr = "Assets"
            ElseIf tempCnt = 1 Then
                tpAccStr = "Liabilities"
            ElseIf tempCnt = 2 Then
                tpAccStr = "Income"
            ElseIf tempCnt = 3 Then
                tpAccStr = "Expenditure"
            End If

            rsMainTemp.OpenTable("Select * from M_Account where A_Type='" & tpAccStr & "' order by A_Id", CnnSQL)
            If rsMainTemp.Rows.Count > 0 Then
                For tCnt As Integer = 0 To rsMainTemp.Rows.Count - 1
                    ' Finds rows for this company that match the master row on type, name and
                    ' group but carry a different A_Id. Only row 0 of this result is renumbered
                    ' later.
                    rstemp.OpenTable("Select * from U_Account where Code='" & Replace(GlCode, "'", "''") & "' and A_Type='" & Replace(rsMainTemp.Value(tCnt, "A_Type") & "", "'", "''") & "' and A_Name='" & Replace(rsMainTemp.Value(tCnt, "A_Name") & "", "'", "''") & "' and A_Group='" & Replace(rsMainTemp.Value(tCnt, "A_Group") & "", "'", "''") & "' and A_Id <>" & rsMainTemp.Value(tCnt, "A_Id") & "", CnnSQL)
                    If rstemp.Rows.Count > 0 Then

                        ' Fetches the row that already holds the master's A_Id. Only its first row
                        ' is treated as the one to remove.
                        rsDupTemp.OpenTable("Select * from U_Account where Code='" & Replace(GlCode, "'", "''") & "' and A_Type='" & Replace(rsMainTemp.Value(tCnt, "A_Type") & "", "'", "''") & "'and A_Name='" & Replace(rsMainTemp.Value(tCnt, "A_Name") & "", "'", "''") & "' and A_Group='" & Replace(rsMainTemp.Value(tCnt, "A_Group") & "", "'", "''") & "' and A_Id=" & rsMainTemp.Value(tCnt, "A_Id") & "", CnnSQL)
                        If rsDupTemp.Rows.Count > 0 Then
                            ' Any row whose A_Pkey starts with the candidate's A_Key depends on
                            ' it. If one exists, the merge is skipped, so a row with dependants is
                            ' never deleted.
                            rsMainAcc.OpenTable("Select * from U_Account where Code='" & Replace(GlCode, "'", "''") & "' and A_Type='" & tpAccStr & "' and A_Pkey like '" & Replace(rsDupTemp.Value(0, "A_Key") & "", "'", "''") & "%'", CnnSQL)
                            If rsMainAcc.Rows.Count = 0 Then
                                ' The delete and the renumbering update share this transaction, so
                                ' either both take effect or neither does.
                                cnnTrans = CnnSQL.BeginTransaction
                                cmdSave.Connection = CnnSQL
                                cmdSave.Transaction = cnnTrans

                                Try
                                    UpdStr = "Delete from U_Account where A_ID=" & rsDupTemp.Value(0, "A_ID") & " and A_Type='" & tpAccStr & "' and A_Name='" & Replace(rsDupTemp.Value(0, "A_Name") & "", "'", "''") & "'  and code='" & Replace(GlCode, "'", "''") & "' and A_Group='" & Replace(rsDupTemp.Value(0, "A_Group") & "", "'", "''") & "' and T_Type='ACCOUNT' "
                                    cmdSave.CommandText = UpdStr
                                    cmdSave.ExecuteNonQuery()
                                    ' Example: master A_Id 12 and a duplicate at A_Id 40. Row 12
                                    ' is deleted above, then row 40 becomes A_Id 12 with row 12's
                                    ' A_Order and A_TempCode.
                                    UpdStr = "Update U_Account set A_Id=" & Val(rsDupTemp.Value(0, "A_ID")) & ",A_Order=" & Val(rsDupTemp.Value(0, "A_order")) & ",A_TempCode='" & Replace(Trim(rsDupTemp.Value(0, "A_TempCode")), "'", "''") & "' where A_Id=" & Val(rstemp.Value(0, "A_ID")) & " and A_Name='" & Replace(Trim(rstemp.Value(0, "A_Name")), "'", "''") & "' and A_Type='" & tpAccStr & "' and A_Group='" & Replace(rstemp.Value(0, "A_Group") & "", "'", "''") & "' and code='" & Replace(GlCode, "'", "''") & "' and T_Type='ACCOUNT'"
                                    cmdSave.CommandText = UpdStr
                                    cmdSave.ExecuteNonQuery()
                                    cnnTrans.Commit()
                                Catch ex As Exception
                                    ' A failed statement undoes the delete too and leaves the
                                    ' connection without an open transaction.
                                    cnnTrans.Rollback()
                                    Throw
                                End Try
                            End If
                        End If
                    End If
                Next
            End If
        Next


    End Sub
End Module
