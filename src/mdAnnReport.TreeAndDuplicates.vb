Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web
Partial Module mdAnnReport
    ''' <summary>
    ''' Rekeys the subtree under the old key Akey so that it hangs from the new parent key Pkey.
    ''' Children are taken in A_Id order and keyed as Pkey, a dot and their 0-based position. With
    ''' Pkey "1.2", the first two children become "1.2.0" and "1.2.1", with A_Order 1 and 2.
    ''' </summary>
    Private Sub RepairCh(ByVal Akey As String, ByVal Pkey As String, ByVal AType As String)
        Dim Adr As New VallavexTable
        Dim sNewKey As String = ""
        Dim y As Integer
        ' Only rows with A_Repair = 0 are picked, and each handled row is set to 1. A row already
        ' rekeyed in this pass is never selected again, even if keys loop back to an ancestor.
        Adr.OpenTable("Select A_Id,A_Pkey,A_Key from U_Account where Code='" & GlCode & "' and A_Type='" & AType & "' and A_Pkey='" & Akey & "'  and A_Repair = 0 order by A_Id", CnnSQL)
        If Adr.Rows.Count > 0 Then
            For y = 0 To Adr.Rows.Count - 1
                sNewKey = Pkey & "." & y
                Call ExecuteSQL("UPDATE U_Account set A_Repair=1,a_pkey='" & Pkey & "',A_key='" & Trim(sNewKey) & "',A_Order=" & Val(y + 1) & " where A_id=" & Val(Adr.Value(y, "a_id") & "") & " and code='" & Trim(GlCode) & "' and a_type='" & Trim(AType) & "'  and A_Repair = 0")
                ' The recursion passes the child's old A_Key, read before the update, because that
                ' child's own children still point at the old key.
                Call RepairCh(Adr.Value(y, "A_Key"), sNewKey, AType)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Numbers the rows reachable from the roots (A_pKey 'R') in A_psno, in tree pre-order: each
    ''' root in A_Order order, then at once all its descendants through TreeCh, before the next
    ''' root. DKey is shared and not reset here, so numbering continues from its current value. With
    ''' DKey = 0, a root with two children gets 1, the children get 2 and 3, and the next root gets
    ''' 4.
    ''' </summary>
    Public Sub TreeUp(ByVal Atype As String, Optional ByVal TName As String = "U_Account")
        Dim MR As New VallavexTable
        Dim sNewKey As String = ""
        Dim II As Integer

        MR.OpenTable("Select A_Id,A_Pkey,A_Key,A_Order from " & TName & " where Code='" & GlCode & "' and A_Type='" & Atype & "' and A_pKey='R' order by A_Order", CnnSQL)
        If MR.Rows.Count > 0 Then
            For II = 0 To MR.Rows.Count - 1
                DKey = DKey + 1
                Call ExecuteSQL("Update " & TName & " Set A_psno=" & Val(DKey) & " where Code='" & GlCode & "' and A_Type='" & Atype & "' and A_ID=" & MR.Value(II, "A_ID") & "")
                Call TreeCh(Atype, MR.Value(II, "A_Key"), TName)
            Next
        End If
        MR.Dispose()
    End Sub

    ''' <summary>
    ''' Numbers the children of Pkey in A_Order order and recurses into each child before its next
    ''' sibling, so each subtree gets consecutive A_psno values. It shares the DKey counter with
    ''' TreeUp.
    ''' </summary>
    Private Sub TreeCh(ByVal Atype As String, ByVal Pkey As String, Optional ByVal TName As String = "U_Account")
        Dim MR As New VallavexTable
        Dim II As Integer

        MR.OpenTable("Select A_Id,A_Pkey,A_Key,A_Order from " & TName & " where Code='" & GlCode & "' and A_Type='" & Atype & "' and A_pKey='" & Pkey & "' order by A_Order", CnnSQL)
        If MR.Rows.Count > 0 Then
            For II = 0 To MR.Rows.Count - 1
                DKey = DKey + 1
                Call ExecuteSQL("Update " & TName & " Set A_Psno=" & Val(DKey) & " where Code='" & GlCode & "' and A_Type='" & Atype & "' and A_ID=" & MR.Value(II, "A_ID") & "")
                Call TreeCh(Atype, MR.Value(II, "A_Key"), TName)
            Next
        End If
        MR.Dispose()
    End Sub

    ''' <summary>
    ''' Sets A_Format to 0 on leaf accounts (a_group = 0) whose parent row already has A_Format = 0.
    ''' The parent is the row with A_Key equal to the leaf's A_Pkey and the same type. A leaf with
    ''' no such parent keeps 1. Parents are read as they stand in the table, in one pass ordered by
    ''' A_Id.
    ''' </summary>
    Public Sub CheA_Format(ByVal Atype As String)
        Dim MR As New VallavexTable
        Dim MR1 As New VallavexTable
        Dim II As Integer

        MR.OpenTable("Select * from U_account where code='" & GLCode & "' and T_Type='ACCOUNT' and A_Type='" & Atype & "' and A_Format=1 and a_group = 0 order by A_Id", CnnSQL)
        If MR.Rows.Count > 0 Then
            For II = 0 To MR.Rows.Count - 1
                MR1.OpenTable("Select A_Format from U_Account where A_Key='" & MR.Value(II, "A_Pkey") & "' and Code='" & GLCode & "' and A_Type='" & MR.Value(II, "A_Type") & "' and A_Format=0", CnnSQL)
                If MR1.Rows.Count > 0 Then
                    Call ExecuteSQL("Update U_Account Set A_Format=0 where Code='" & GlCode & "' and A_Type='" & Atype & "' and A_ID=" & MR.Value(II, "A_ID") & "")
                End If
            Next II
        End If
    End Sub


    ''' <summary>
    ''' For each of the four account types, replaces an account named in M_LinkAmOld by the account
    ''' it is linked to. The named account must exist in U_Account for GLCode and have no child
    ''' rows. For a link row whose A_LinkName differs and whose linked account exists, the named row
    ''' is deleted and the linked row takes over its A_Id, A_Order and A_TempCode.
    ''' </summary>
    Public Sub UpdateDel_Account()
        Dim s As String
        Dim SqlCom As OdbcCommand
        Dim strsql As String
        Dim MyTrans As OdbcTransaction

        Dim MR As New VallavexTable
        Dim MR2 As New VallavexTable
        Dim MR1 As New VallavexTable
        Dim M4 As New VallavexTable

        SqlCom = New OdbcCommand
        s = ""
        For pp = 0 To 3
            If pp = 0 Then s = "Assets"
            If pp = 1 Then s = "Liabilities"
            If pp = 2 Then s = "Income"
            If pp = 3 Then s = "Expenditure"


            MR.OpenTable("Select distinct A_Name from M_LinkAmOld where A_Type='" & s & "' order by A_Name", CnnSQL)
            If MR.Rows.Count > 0 Then
                For JJ = 0 To MR.Rows.Count - 1
                    ' Only row 0 is used, and its own A_Type, not s, drives the later queries.
                    MR1.OpenTable("Select * from U_Account where A_Name='" & MR.Value(JJ, "A_Name") & "' and code='" & GLCode & "' and T_Type='ACCOUNT'", CnnSQL)
                    If MR1.Rows.Count > 0 Then
                        MR2.OpenTable("Select count(*) as R_No from U_account where A_Type='" & MR1.Value(0, "A_Type") & "' and A_Pkey='" & Trim(MR1.Value(0, "A_Key")) & "' and code='" & GLCode & "' and T_Type='ACCOUNT'", CnnSQL)
                        ' A count of zero means no row has this account's A_Key as its parent, so
                        ' only leaf accounts are replaced.
                        If MR2.Value(0, "R_No") = 0 Then
                            M4.OpenTable("Select * from M_LinkAmOld where A_Name='" & MR.Value(JJ, "A_Name") & "'and A_LinkName <> '" & MR.Value(JJ, "A_Name") & "'", CnnSQL)
                            If M4.Rows.Count > 0 Then
                                For JL = 0 To M4.Rows.Count - 1
                                    MR2.OpenTable("Select * from U_Account where A_Name='" & M4.Value(JL, "A_linkName") & "' and code='" & GLCode & "' and T_Type='ACCOUNT'", CnnSQL)
                                    If MR2.Rows.Count > 0 Then
                                        ' Delete and update run in one transaction. If either
                                        ' fails, both are rolled back and the exception is
                                        ' rethrown, which ends the whole routine; pairs committed
                                        ' earlier stay.
                                        MyTrans = CnnSQL.BeginTransaction
                                        SqlCom.Connection = CnnSQL
                                        SqlCom.Transaction = MyTrans
                                        Try
                                            ' ODBC binds the ? markers by position. The names
                                            ' given to AddWithValue are ignored, so the order of
                                            ' the Add calls must match the markers.
                                            strsql = "Delete from U_Account where A_ID=? and A_Type=? and code=? and T_Type='ACCOUNT'"
                                            SqlCom.CommandText = strsql
                                            SqlCom.Parameters.Clear()
                                            SqlCom.Parameters.AddWithValue("@A_ID", MR1.Value(0, "A_ID"))
                                            SqlCom.Parameters.AddWithValue("@A_Type", MR1.Value(0, "A_Type"))
                                            SqlCom.Parameters.AddWithValue("@Code", GLCode)
                                            SqlCom.ExecuteNonQuery()
                                            ' This runs after the delete, so the deleted row no
                                            ' longer holds the A_Id handed to the linked row. The
                                            ' linked row is matched by its old A_Id, name and
                                            ' type.
                                            strsql = "Update U_Account set A_Id=?,A_Order=?,A_TempCode=? where A_Id=? and A_Name=? and A_Type=? and code=? and T_Type='ACCOUNT'"
                                            SqlCom.CommandText = strsql
                                            SqlCom.Parameters.Clear()
                                            SqlCom.Parameters.AddWithValue("@NewId", Val(MR1.Value(0, "A_ID")))
                                            SqlCom.Parameters.AddWithValue("@A_Order", Val(MR1.Value(0, "A_order")))
                                            SqlCom.Parameters.AddWithValue("@A_TempCode", Trim(MR1.Value(0, "A_TempCode")))
                                            SqlCom.Parameters.AddWithValue("@OldId", Val(MR2.Value(0, "A_ID")))
                                            SqlCom.Parameters.AddWithValue("@A_Name", Trim(MR2.Value(0, "A_Name")))
                                            SqlCom.Parameters.AddWithValue("@A_Type", Trim(MR2.Value(0, "A_Type")))
                                            SqlCom.Parameters.AddWithValue("@Code", GLCode)
                                            SqlCom.ExecuteNonQuery()
                                            MyTrans.Commit()
                                        Catch ex As Exception
                                            MyTrans.Rollback()
                                            Throw
                                        End Try
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes duplicate rows, meaning rows with the same A_Name, A_Group and A_Pkey within a type.
    ''' It compares the row carrying the A_Id recorded in M_Account with one other copy. If neither
    ''' has children, the other copy is deleted. If only the other copy has children, the master-id
    ''' row is deleted and the copy takes its A_Id, A_Order and A_TempCode. If the master-id row has
    ''' children, nothing changes.
    ''' </summary>
    Public Sub DelDup_Acc()
        Dim s As String
        Dim SqlCom As OdbcCommand
        Dim strsql As String
        Dim MyTrans As OdbcTransaction

        Dim MR, M4, MR1, MR4, MR5 As New VallavexTable
        Dim M1 As New VallavexTable
        SqlCom = New OdbcCommand
        s = ""
        For i = 0 To 3
            s = ""
            If i = 0 Then s = "Assets"
            If i = 1 Then s = "Liabilities"
            If i = 2 Then s = "Income"
            If i = 3 Then s = "Expenditure"

            ' The grouping spans all T_Type values of this type. Sno is the number of rows sharing
            ' name, group and parent key.
            MR.OpenTable("SELECT A_Name,A_Group,A_Pkey,COUNT(*) AS Sno FROM U_Account WHERE CODE ='" & GlCode & "' AND A_Type ='" & s & "' GROUP BY A_Name,A_Group,A_Pkey ORDER BY A_Name", CnnSQL)
            For JJ = 0 To MR.Rows.Count - 1
                If MR.Value(JJ, "SNO") > 1 Then
                    ' Only the first M_Account row's A_Id is used to pick the copy to keep.
                    M1.OpenTable("Select * from M_Account where A_Type='" & s & "' and A_Name='" & MR.Value(JJ, "A_Name") & "' and A_Group='" & MR.Value(JJ, "A_Group") & "' and A_Pkey='" & MR.Value(JJ, "A_Pkey") & "'", CnnSQL)

                    If M1.Rows.Count > 0 Then
                        M4.OpenTable("Select * from U_Account where code='" & GLCode & "' and A_Type='" & s & "' and A_Name='" & M1.Value(0, "A_Name") & "' and A_pkey='" & M1.Value(0, "A_pkey") & "' and A_Id=" & Val(M1.Value(0, "A_Id")) & "", CnnSQL)

                        If M4.Rows.Count > 0 Then
                            ' A_Pkey LIKE key% is a prefix match. It finds children and deeper
                            ' descendants, and also rows under any key starting with the same
                            ' text, such as "1.21" for "1.2".
                            MR4.OpenTable("Select * from U_Account Where Code='" & GlCode & "' and A_Type='" & s & "' and A_pKey like '" & M4.Value(0, "A_key") & "%' ", CnnSQL)
                            If MR4.Rows.Count = 0 Then
                                ' Only row 0 of the other copies is handled, so a group of three
                                ' still has two rows after one run.
                                MR1.OpenTable("Select * from U_Account where Code='" & GlCode & "' and A_Type='" & s & "' and A_Name='" & M4.Value(0, "A_Name") & "' and A_pkey='" & M4.Value(0, "A_pkey") & "' and A_Id<>" & Val(M4.Value(0, "A_Id")) & " ", CnnSQL)
                                If MR1.Rows.Count > 0 Then
                                    MR5.OpenTable("Select * from U_Account where Code='" & GlCode & "' and A_Type='" & s & "' and A_Pkey like '" & MR1.Value(0, "A_Key") & "%'", CnnSQL)

                                    ' Example: copies with A_Id 5 (the master's) and 9, neither
                                    ' with children, so row 9 is deleted. If 9 had children, the
                                    ' Else branch would delete row 5 and renumber row 9 to 5.
                                    If MR5.Rows.Count = 0 Then
                                        MyTrans = CnnSQL.BeginTransaction
                                        SqlCom.Connection = CnnSQL
                                        SqlCom.Transaction = MyTrans
                                        Try
                                            strsql = "Delete from U_Account where A_ID=? and A_Type=?  and code=? and T_Type='ACCOUNT'"
                                            SqlCom.CommandText = strsql
                                            SqlCom.Parameters.Clear()
                                            SqlCom.Parameters.AddWithValue("@A_ID", MR1.Value(0, "A_ID"))
                                            SqlCom.Parameters.AddWithValue("@A_Type", s)
                                            SqlCom.Parameters.AddWithValue("@Code", GlCode)
                                            SqlCom.ExecuteNonQuery()
                                            SqlCom.ExecuteNonQuery()
                                            MyTrans.Commit()
                                        Catch ex As Exception
                                            MyTrans.Rollback()
                                            Throw
                                        End Try
                                    Else
                                        MyTrans = CnnSQL.BeginTransaction
                                        SqlCom.Connection = CnnSQL
                                        SqlCom.Transaction = MyTrans
                                        Try
                                            ' The master-id row is deleted first so its A_Id is
                                            ' free; the copy with children then takes that A_Id.
                                            ' Both steps share one transaction.
                                            strsql = "Delete from U_Account where A_ID=? and A_Type=? and code=? and T_Type='ACCOUNT'"
                                            SqlCom.CommandText = strsql
                                            SqlCom.Parameters.Clear()
                                            SqlCom.Parameters.AddWithValue("@A_ID", M4.Value(0, "A_ID"))
                                            SqlCom.Parameters.AddWithValue("@A_Type", s)
                                            SqlCom.Parameters.AddWithValue("@Code", GlCode)
                                            SqlCom.ExecuteNonQuery()
                                            strsql = "Update U_Account set A_Id=?,A_Order=?,A_TempCode=? where A_Id=? and A_Name=? and A_Type=? and code=? and T_Type='ACCOUNT'"
                                            SqlCom.CommandText = strsql
                                            SqlCom.Parameters.Clear()
                                            SqlCom.Parameters.AddWithValue("@NewId", Val(M4.Value(0, "A_ID")))
                                            SqlCom.Parameters.AddWithValue("@A_Order", Val(M4.Value(0, "A_order")))
                                            SqlCom.Parameters.AddWithValue("@A_TempCode", Trim(M4.Value(0, "A_TempCode")))
                                            SqlCom.Parameters.AddWithValue("@OldId", Val(MR1.Value(0, "A_ID")))
                                            SqlCom.Parameters.AddWithValue("@A_Name", Trim(MR1.Value(0, "A_Name")))
                                            SqlCom.Parameters.AddWithValue("@A_Type", s)
                                            SqlCom.Parameters.AddWithValue("@Code", GlCode)
                                            SqlCom.ExecuteNonQuery()
                                            MyTrans.Commit()
                                        Catch ex As Exception
                                            MyTrans.Rollback()
                                            Throw
                                        End Try
                                    End If
                                Else
                                End If
                            Else
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
End Module
