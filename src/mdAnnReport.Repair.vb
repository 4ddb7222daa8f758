' Rebuilds the dotted key hierarchy of U_Account rows for the current GlCode and one account type,
' so that each row's A_Key reads as its parent's key plus "." plus an index, and A_Order follows
' that index. RepairData picks the group rows to work on, Repair_Child and Repair_MergedChild then
' move child rows and merged rows to the new keys, and CheckKey stops a ledger key from landing on
' a key already used by a group. The A_Repair flag is the shared state: each re-keyed row is set
' to 1, and the queries that filter on A_Repair=0 then skip it. RePairAks and RepairChF do a
' simpler pass that numbers children by A_Id order. The same module also computes profit or loss,
' totals a "+" formula of account names, numbers annexures for printing and checks or deletes
' files.
Imports SelviNo.ModMain
Partial Module mdAnnReport

    ''' <summary>
    ''' Works through every group row (A_Group=1) of the given type. Group keys that are duplicated
    ''' under a parent are renumbered along with all their siblings. For a group with a unique key,
    ''' its subgroups are numbered first and its unrepaired ledger rows are placed after them.
    ''' </summary>
    Public Sub RepairData(ByVal Atype As String)
        Dim Cnt As Double
        Dim kStr As String
        Dim Repair As New VallavexTable
        Dim RepairChildTbl As New VallavexTable
        Dim Repair_Child1 As New VallavexTable
        Dim m, n, o, p As Integer

        kStr = ""
        ' The count is per (A_Key, A_pKey) pair, so Child is the number of group rows sharing both
        ' the same key and the same parent.
        Repair.OpenTable("SELECT COUNT(A_Key) AS Child, A_Key, A_pKey FROM U_Account WHERE (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 1) GROUP BY A_Key, A_pKey", CnnSQL)
        If Repair.Rows.Count > 0 Then
            For m = 0 To Repair.Rows.Count - 1
                ' Two or more groups hold the same key under one parent, so every group under that
                ' parent is given a fresh key.
                If Val(Repair.Value(m, "Child") & "") >= 2 Then
                    RepairChildTbl.OpenTable("SELECT a_id,a_key,a_type,a_pkey FROM U_Account WHERE a_pkey='" & SqlText(Trim(Repair.Value(m, "a_pkey") & "")) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 1)", CnnSQL)
                    If RepairChildTbl.Rows.Count > 0 Then
                        For n = 0 To RepairChildTbl.Rows.Count - 1
                            ' New keys follow query row order from zero. For example, three groups
                            ' under parent "2" become "2.0", "2.1" and "2.2", with A_Order 1, 2
                            ' and 3.
                            kStr = Trim(RepairChildTbl.Value(n, "a_pkey") & "") & "." & n
                            ExecuteSQL("UPDATE U_Account set a_key='" & SqlText(Trim(kStr)) & "',A_Order=" & Val(n + 1) & " where a_id=" & Val(RepairChildTbl.Value(n, "a_id") & "") & " and code='" & SqlText(Trim(GlCode)) & "' and a_type='" & SqlText(Trim(Atype)) & "' and a_group=1")
                            ' The old a_key still comes from the table in memory, read before the
                            ' UPDATE, so children that still point at the old key can be found and
                            ' moved to kStr.
                            Repair_Child("2", Trim(RepairChildTbl.Value(n, "a_key") & ""), Atype, 0, kStr)
                        Next
                    End If
                Else
                    Cnt = 0
                    RepairChildTbl.OpenTable("SELECT a_id,a_key,a_type FROM U_Account WHERE a_pkey='" & SqlText(Trim(Repair.Value(m, "a_key") & "")) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 1) order by a_pkey", CnnSQL)
                    If RepairChildTbl.Rows.Count > 0 Then
                        ' Cnt starts at the number of subgroups, so ledger rows are numbered after
                        ' them.
                        Cnt = RepairChildTbl.Rows.Count
                        For o = 0 To RepairChildTbl.Rows.Count - 1
                            ' Called with no new parent key, so Repair_Child keeps the subgroup's
                            ' own key and numbers its children from 0.
                            Repair_Child("1", Trim(RepairChildTbl.Value(o, "a_key") & ""), Atype)
                        Next
                    End If

                    ' Only ledger rows not yet marked A_Repair are taken, so a row that has
                    ' already been re-keyed keeps its key.
                    Repair_Child1.OpenTable("SELECT a_id,a_key,a_type FROM U_Account WHERE a_pkey='" & SqlText(Trim(Repair.Value(m, "a_key") & "")) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 0 and A_Repair=0) order by a_pkey", CnnSQL)
                    If Repair_Child1.Rows.Count > 0 Then
                        For p = 0 To Repair_Child1.Rows.Count - 1
                            kStr = Trim(Repair.Value(m, "a_key") & "") & "." & Val(Cnt)
                            ' Steps past any index that a group already holds. For example, with
                            ' Cnt=2 under "1.3", if a group already holds "1.3.2", the ledger row
                            ' gets "1.3.3" and A_Order 4.
                            Do While CheckKey(kStr, Atype)
                                Cnt = Cnt + 1
                                kStr = Trim(Repair.Value(m, "a_key") & "") & "." & Val(Cnt)
                            Loop
                            ExecuteSQL("UPDATE U_Account set A_Repair=1,A_key='" & SqlText(Trim(kStr)) & "',A_Order=" & Val(Cnt + 1) & " where A_id=" & Val(Repair_Child1.Value(p, "a_id") & "") & " and code='" & SqlText(Trim(GlCode)) & "' and a_type='" & SqlText(Trim(Atype)) & "' and a_group=0")
                            ' Merged rows that hung under the ledger row's old key follow it to
                            ' kStr.
                            Repair_MergedChild(Trim(Repair_Child1.Value(p, "a_key") & ""), Atype, kStr)
                            ' Moves past the slot just used, so the next ledger row starts its
                            ' search one higher.
                            Cnt = Cnt + 1
                        Next
                    End If
                End If
            Next

        End If
        Repair = Nothing
        RepairChildTbl = Nothing
        Repair_Child1 = Nothing
    End Sub
    ''' <summary>
    ''' Doubles single quotes so that a value can be embedded in a quoted SQL literal. Appending ""
    ''' turns Nothing into an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value & "", "'", "''")
    End Function

    ''' <summary>
    ''' Returns True only when a group row (A_Group=1, T_Type 'ACCOUNT') already holds strKey for
    ''' this code and type. Ledger rows are not considered.
    ''' </summary>
    Private Function CheckKey(ByVal strKey As String, ByVal strAType As String) As Boolean
        Dim SQL As New VallavexTable
        SQL.OpenTable("select * from u_account where code='" & SqlText(Trim(GlCode)) & "' and t_type='ACCOUNT' and a_type='" & SqlText(strAType) & "' and a_key='" & SqlText(strKey) & "' and a_group=1", CnnSQL)
        If SQL.Rows.Count > 0 Then
            SQL = Nothing
            Return True
        Else
            SQL = Nothing
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counts the group rows directly under A_Pkey. It returns 0 when the query gives no row.
    ''' </summary>
    Private Function GetGroupCount(ByVal A_Pkey As String, ByVal Atype As String) As Double
        Dim SQL As New VallavexTable
        SQL.OpenTable("SELECT count(*) as GrCount FROM U_Account WHERE a_pkey='" & SqlText(Trim(A_Pkey)) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 1)", CnnSQL)
        If SQL.Rows.Count > 0 Then
            GetGroupCount = Val(SQL.Value(0, "GrCount") & "")
        Else
            GetGroupCount = 0
        End If
        SQL = Nothing
    End Function
    ''' <summary>
    ''' Type "2" takes every child group and ledger row whatever its A_Repair state, while any other
    ''' Type takes only unrepaired ones. A_NewPkey decides the branch: when it is set, children move
    ''' under that key. When it is empty, children keep A_Pkey and are numbered from GrCount.
    ''' </summary>
    Private Sub Repair_Child(ByVal Type As String, ByVal A_Pkey As String, ByVal Atype As String, Optional ByVal GrCount As Double = 0, Optional ByVal A_NewPkey As String = "")
        Dim kStr As String
        Dim ChildTbl As New VallavexTable
        Dim Counter As Double
        Dim n As Integer
        kStr = ""
        Counter = 0
        If Type = "2" Then
            ' Only this query reads a_group, which the A_NewPkey branch needs. Callers that pass a
            ' new key use Type "2".
            ChildTbl.OpenTable("SELECT a_id,a_key,a_group FROM U_Account WHERE a_pkey='" & SqlText(Trim(A_Pkey)) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 0 or a_group =1)", CnnSQL)
        Else
            ChildTbl.OpenTable("SELECT a_id,a_key FROM U_Account WHERE a_pkey='" & SqlText(Trim(A_Pkey)) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND ((A_Group = 0 or a_group=1) and A_Repair=0)", CnnSQL)
        End If

        If ChildTbl.Rows.Count > 0 Then
            Counter = 0
            For n = 0 To ChildTbl.Rows.Count - 1
                ' Keys count on from the last one given and step past slots held by groups, but
                ' A_Order still follows the row position n. A subgroup takes its own children
                ' along to its new key.
                If A_NewPkey <> "" Then
                    kStr = A_NewPkey & "." & Val(Counter)
                    Do While CheckKey(kStr, Atype)
                        Counter = Counter + 1
                        kStr = A_NewPkey & "." & Val(Counter)
                    Loop
                    ExecuteSQL("UPDATE U_Account set a_repair=1,a_pkey='" & SqlText(A_NewPkey) & "',A_key='" & SqlText(Trim(kStr)) & "',A_Order=" & Val(n + 1) & " where A_id=" & Val(ChildTbl.Value(n, "a_id") & "") & " and code='" & SqlText(Trim(GlCode)) & "' and a_type='" & SqlText(Trim(Atype)) & "' and a_group=" & Val(ChildTbl.Value(n, "a_group") & ""))
                    If Val(ChildTbl.Value(n, "a_group") & "") = 1 Then Repair_Child("2", Trim(ChildTbl.Value(n, "a_key") & ""), Atype, 0, kStr)
                    Counter = Counter + 1
                Else
                    ' Without a new parent key, numbering starts at GrCount and does no collision
                    ' check. For example, with A_Pkey "3.1" and GrCount 0, two rows become "3.1.0"
                    ' and "3.1.1", with A_Order 1 and 2.
                    Counter = GrCount
                    kStr = A_Pkey & "." & Val(GrCount)
                    ExecuteSQL("UPDATE U_Account set A_Repair=1,A_key='" & SqlText(Trim(kStr)) & "',A_Order=" & Val(GrCount + 1) & " where A_id=" & Val(ChildTbl.Value(n, "a_id") & "") & " and code='" & SqlText(Trim(GlCode)) & "' and a_type='" & SqlText(Trim(Atype)) & "'")
                    GrCount = GrCount + 1
                End If

                ' Runs for every child in both branches, moving merged rows from the child's old
                ' key to its new one.
                Repair_MergedChild(Trim(ChildTbl.Value(n, "a_key") & ""), Atype, kStr)
            Next
        End If
        ChildTbl = Nothing
    End Sub

    ''' <summary>
    ''' Moves the unrepaired merged ledger rows under A_Pkey to A_NewPKey, numbered from 0. For
    ''' example, with new key "1.4", two merged rows become "1.4.0" and "1.4.1".
    ''' </summary>
    Private Sub Repair_MergedChild(ByVal A_Pkey As String, ByVal Atype As String, ByVal A_NewPKey As String)
        Dim kStr As String
        Dim MergedTbl As New VallavexTable
        Dim n As Integer

        MergedTbl.OpenTable("SELECT a_id FROM U_Account WHERE a_pkey='" & SqlText(Trim(A_Pkey)) & "' and (CODE = '" & SqlText(Trim(GlCode)) & "') AND (A_Type = '" & SqlText(Trim(Atype)) & "') AND (A_Group = 0 and A_Merge=1 and A_Repair=0)", CnnSQL)
        If MergedTbl.Rows.Count > 0 Then
            For n = 0 To MergedTbl.Rows.Count - 1
                kStr = A_NewPKey & "." & n
                ExecuteSQL("UPDATE U_Account set A_Repair=1,a_pkey='" & SqlText(A_NewPKey) & "',A_key='" & SqlText(Trim(kStr)) & "',A_Order=" & Val(n + 1) & " where A_id=" & Val(MergedTbl.Value(n, "a_id") & "") & " and code='" & SqlText(Trim(GlCode)) & "' and a_type='" & SqlText(Trim(Atype)) & "' and a_group=0 AND a_merge=1")
            Next
        End If
        MergedTbl = Nothing
    End Sub

    Public Sub DeleteINI()
        ' The file path is built from the application's startup folder. Nothing happens when the
        ' file is absent.
        Dim path As String = Application.StartupPath & "\" & "Package.ini"
        Dim f As New System.IO.FileInfo(path)

        If f.Exists Then
            f.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Gives sequential An_printNO values to the annexures listed in the grid, following grid row
    ''' order. Rows whose first column is 0 or non-numeric are skipped and use up no number. For
    ''' example, ids 7, 0, 3 give 7→1 and 3→2.
    ''' </summary>
    Public Sub Update_PrintingNo(ByVal AnnType As String, ByRef grid As DataGridView)

        Dim DispGrid As New VallavexGrid(grid)
        Dim I As Double
        Dim C As Double
        Dim Counter As Double
        C = DispGrid.Rows - 1
        I = 1
        For Counter = 0 To Val(C)
            If Not Val(DispGrid.GetText(0, Counter)) = 0 Then
                ExecuteSQL("UPDATE U_Annexures SET An_printNO=" & I & " WHERE Code='" & SqlText(Trim(GlCode)) & "' AND An_Type='" & SqlText(Trim(AnnType)) & "' AND An_Id=" & Val(Val(DispGrid.GetText(0, Counter))) & " ; ")
                I = I + 1
            End If
        Next

        DispGrid = Nothing

    End Sub


    Public Function CheckPath(ByVal FilePath As String) As Boolean

        ' FileInfo.Exists is True only for an existing file. A directory path gives False.
        Dim FilePath_ As New System.IO.FileInfo(FilePath)

        CheckPath = FilePath_.Exists
        FilePath_ = Nothing
    End Function

    ''' <summary>
    ''' Returns Ajust + Inc - ExDef - Exp + closing stock. For example, 50 + 1000 - 100 - 600 + 200
    ''' = 550.
    ''' </summary>
    Public Function GetProfitLoss() As Double
        Dim ExDef As Double = 0, Ajust As Double = 0
        Dim Exp As Double, Inc As Double
        Dim MergeCond, DebFld, BalFld As String
        Dim SQL As VallavexTable
        Exp = 0 : Inc = 0

        BalFld = "A_Bal"
        ' Merged rows are left out of every sum. NULL counts as not merged.
        MergeCond = " AND (A_Merge=0 or A_Merge is NULL) "
        DebFld = "A_Deb"

        ' LIKE key + '.%' matches every descendant at any depth under the root row with A_Id=1,
        ' but not the root row itself.
        Exp = SUM("SELECT sum(" & BalFld & ") FROM u_Account WHERE A_Type='Expenditure' AND code='" & SqlText(Trim(GlCode)) & "'" & MergeCond & " AND T_Type='ACCOUNT' AND A_key LIKE (SELECT A_Key + '.%' FROM u_Account WHERE A_Type='Expenditure' AND A_Id=1 AND code='" & SqlText(Trim(GlCode)) & "')")
        Inc = SUM("SELECT sum(" & BalFld & ") FROM u_Account WHERE A_Type='Income' AND code='" & SqlText(Trim(GlCode)) & "'" & MergeCond & " AND T_Type='ACCOUNT' AND A_key LIKE (SELECT A_Key + '.%' FROM u_Account WHERE A_Type='Income' AND A_Id=1 AND code='" & SqlText(Trim(GlCode)) & "')")

        ExDef = SUM("SELECT sum(" & BalFld & ") FROM u_Account WHERE A_Type='Expenditure' AND code='" & SqlText(Trim(GlCode)) & "'" & MergeCond & " AND T_Type='ACCOUNT' AND A_key LIKE (SELECT A_Key + '.%' FROM u_Account WHERE A_Type='Expenditure' AND A_Id=5 AND code='" & SqlText(Trim(GlCode)) & "')")
        Ajust = SUM("SELECT sum(" & BalFld & ") FROM u_Account WHERE A_Type='Income' AND code='" & SqlText(Trim(GlCode)) & "'" & MergeCond & " AND T_Type='ACCOUNT' AND A_key LIKE (SELECT A_Key + '.%' FROM u_Account WHERE A_Type='Income' AND A_Id=4 AND code='" & SqlText(Trim(GlCode)) & "')")

        SQL = New VallavexTable

        Dim totCL As Double = 0
        ' Closing stock is the total of G_Num3 over the CLOSINGSTOCK rows in U_MDAGENERAL, and 0
        ' when there is no row.
        SQL.OpenTable("SELECT sum(G_Num3) as totCL FROM U_MDAGENERAL WHERE Code='" & SqlText(Trim(GlCode)) & "' AND t_Type='CLOSINGSTOCK'", CnnSQL)
        If SQL.Rows.Count > 0 Then
            totCL = Val(SQL.Value(0, "totCL") & "")
        End If
        SQL.Dispose()

        GetProfitLoss = Val(Ajust) + Val(Inc) - Val(ExDef) - Val(Exp) + Val(totCL)

    End Function



    ''' <summary>
    ''' Fills currBal and PreBal from GetAcTotal, which returns "current#previous" with "N" for a
    ''' missing part. A formula with "+" is summed term by term, and a term wrapped in parentheses
    ''' is subtracted.
    ''' </summary>
    Public Sub GetT_Total(ByVal TempNm As String, ByRef currBal As Double, ByRef PreBal As Double)

        ' Called first, so the balances used for the totals come after this update.
        U_AccountUpdate(GlCode, "U_Account")
        Dim MulSplit() As String
        Dim strSplit() As String
        Dim isMinus As Boolean = False
        Dim RetCurrBal, RetPreBal As Double
        Dim m, n As Integer

        If InStr(1, TempNm, "+") Then

            RetCurrBal = 0
            RetPreBal = 0
            strSplit = Split(TempNm, "+")
            For m = 0 To strSplit.Length - 1
                isMinus = False
                ' Only the "+" path handles parentheses. For example, "A+(B)" with current
                ' balances 500 and 200 gives 300.
                If InStr(1, strSplit(m), "(", CompareMethod.Text) Then
                    strSplit(m) = Replace(Replace(strSplit(m), "(", ""), ")", "")
                    isMinus = True
                End If
                MulSplit = Split(GetAcTotal(strSplit(m), "U_Account"), "#")
                If Not Trim(MulSplit(0)) = "N" Then
                    RetCurrBal = RetCurrBal + (Val(MulSplit(0)) * IIf(isMinus = True, -1, 1))
                End If
                If Not Trim(MulSplit(1)) = "N" Then
                    RetPreBal = RetPreBal + (Val(MulSplit(1)) * IIf(isMinus = True, -1, 1))
                End If
            Next m

            ' In the "+" path both outputs are always overwritten, and become 0 if every part is
            ' "N".
            currBal = RetCurrBal
            PreBal = RetPreBal
        Else
            ' A single name sets an output only when its part is not "N". Otherwise the caller's
            ' value stays, rounded to two decimals.
            MulSplit = Split(GetAcTotal(TempNm, "U_Account"), "#")
            If Not Trim(MulSplit(0)) = "N" Then
                currBal = Format(Val(MulSplit(0)), "###0.00")
            End If
            If Not Trim(MulSplit(1)) = "N" Then
                PreBal = Format(Val(MulSplit(1)), "###0.00")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Renumbers the children of every root row (A_Pkey 'R') in A_Id order, then calls CheA_Format
    ''' only after all of them are done.
    ''' </summary>
    Public Sub RePairAks(ByVal AType As String)

        Dim SQLTrans As New VallavexTable
        Dim NewKey As String
        Dim n As Integer
        NewKey = ""
        SQLTrans.OpenTable("Select A_Id,A_Pkey,A_Key from U_Account where Code='" & SqlText(GlCode) & "' and A_Type='" & SqlText(AType) & "' and A_Pkey='R' order by A_Id", CnnSQL)
        If SQLTrans.Rows.Count > 0 Then
            For n = 0 To SQLTrans.Rows.Count - 1
                RepairChF(SQLTrans.Value(n, "A_Key"), AType)
            Next n
        End If
        CheA_Format(AType)
    End Sub

    ''' <summary>
    ''' Unrepaired children of Akey get the keys Akey.0, Akey.1 and so on in A_Id order, with
    ''' A_Order n+1, and are marked A_Repair=1.
    ''' </summary>
    Private Sub RepairChF(ByVal Akey As String, ByVal AType As String)
        Dim SQLTrans As New VallavexTable
        Dim NewKey As String
        Dim n As Integer
        NewKey = ""
        SQLTrans.OpenTable("Select A_Id,A_Pkey,A_Key from U_Account where Code='" & SqlText(GlCode) & "' and A_Type='" & SqlText(AType) & "' and A_Pkey='" & SqlText(Akey) & "' and A_Repair = 0 order by A_Id", CnnSQL)
        If SQLTrans.Rows.Count > 0 Then
            For n = 0 To SQLTrans.Rows.Count - 1
                NewKey = Akey & "." & n
                ExecuteSQL("UPDATE U_Account set A_Repair=1,a_pkey='" & SqlText(Akey) & "',A_key='" & SqlText(Trim(NewKey)) & "',A_Order=" & Val(n + 1) & " where A_id=" & Val(SQLTrans.Value(n, "a_id") & "") & " and code='" & SqlText(Trim(GlCode)) & "' and a_type='" & SqlText(Trim(AType)) & "' and A_Repair = 0")
                ' Passes the child's old key, read before the UPDATE, together with its new key,
                ' so RepairCh can find rows that still point at the old one.
                RepairCh(SQLTrans.Value(n, "A_Key"), NewKey, AType)
            Next n
        End If
    End Sub

End Module
