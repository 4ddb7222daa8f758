''' <summary>
''' Converts an older account layout held under a company code (AccGroup, AccGroup1, Accounts,
''' Accounts1, epf, Annexures and M_OldAMLink rows) into the U_Account tree, U_Stock schedules and
''' U_misc settings, then posts and reverses profit and closing stock. ConvertOldAMTreview runs the
''' passes in a fixed order, since later passes find their parents by A_OldKey among rows written by
''' earlier ones. AddGrp and AddAccount key each new row as its parent's key plus "." plus the
''' parent's descendant count. They also flag the copied source A_TrUsed=1, except for forming
''' groups. ProcessPL saves balances in A_BalPL/A_PBalPl for UndoProcessPL, and each closing-stock
''' routine pairs with an Undo routine.
''' </summary>
Module mdPL
    ''' <summary>
    ''' Set to 0 at the start of every ProcessPL run. For company statuses whose TRANSFER_PY account
    ''' differs from the TRANSFER account, it then takes that TRANSFER_PY account's A_BAL, read just
    ''' before the account is moved and zeroed. Otherwise it stays 0 after the run.
    ''' </summary>
    Public TempQuaretia As Double = 0
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a '...' SQL literal, e.g. Dr's becomes
    ''' Dr''s; appending an empty string first turns Nothing into an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value & "", "'", "''")
    End Function
    ''' <summary>
    ''' Reads one column of the current company's U_Account row found by its A_Key and A_Type
    ''' (T_Type ACCOUNT), rather than by A_ID as GetBalances does. fldName goes into the SELECT as
    ''' written, so it must be a plain column name. Only the first matched row is read; no row gives
    ''' 0, and Val also turns a null or non-numeric value into 0.
    ''' </summary>
    Public Function GetBalancesKey(ByVal fldName As String, ByVal AKey As String, ByVal AType As String) As Double
        Dim tmpTable As New VallavexTable
        tmpTable.OpenTable("SELECT " & fldName & " from U_Account where code='" & Trim(GlCode) & "' and T_Type='ACCOUNT' and A_Key='" & SqlText(Trim(AKey)) & "' and A_Type='" & SqlText(Trim(AType)) & "'", CnnSQL)
        If tmpTable.Rows.Count > 0 Then
            GetBalancesKey = Val(tmpTable.Value(0, fldName) & "")
        Else
            GetBalancesKey = 0
        End If
    End Function
    ''' <summary>
    ''' Runs the whole in-place conversion for GlCode: every step gets GlCode as both the new and
    ''' the old code, so source and converted rows live under the same company code. The order
    ''' matters. The group pass creates the U_Account rows whose A_OldKey the forming and merge
    ''' passes look up as parents. The stock passes resolve AID2 against that tree. SetPLSetting
    ''' comes after all of them because it copies balances out of converted rows and then deletes
    ''' those rows.
    ''' </summary>
    Public Sub ConvertOldAMTreview()
        ' Link rows with TransFlg=1 are handled first, so their groups take the lower child
        ' positions and are marked used before the TransFlg=0 rows run. Transfer_GrAcc reads these
        ' rows through CnnMDB, not CnnSQL.
        Dim sqlstr As String = "SELECT * from M_OldAMLink where TransFlg=1"
        Transfer_GrAcc(sqlstr, "1")
        sqlstr = "SELECT * from M_OldAMLink where TransFlg=0"
        Transfer_GrAcc(sqlstr, "2")
        Transfer_Forming(GlCode, GlCode)
        ' Forming sub-groups are added after the forming accounts, so under each forming group
        ' they are numbered after those accounts.
        Transfer_Forming_Grps(GlCode, GlCode)
        Transfer_Merge(GlCode, GlCode)
        Transfer_IncDec(GlCode, GlCode)
        Transfer_RawMat(GlCode, GlCode)
        Transfer_Trading(GlCode, GlCode)
        SetPLSetting(GlCode, GlCode)
        ' Overrides the A_pDeb value of every row of the code, which AddAccount wrote from
        ' A_prevtype and AddGrp never writes. Assets and Expenditure rows get 1, and Income and
        ' Liabilities rows get 0, whatever they held before.
        ExecuteSQL("UPDATE U_Account set a_pdeb=1 where code='" & GlCode & "' and (A_type='Assets' or A_Type='Expenditure')", CnnSQL)
        ExecuteSQL("UPDATE U_Account set a_pdeb=0 where code='" & GlCode & "' and (A_type='Income' or A_Type='Liabilities')", CnnSQL)
        ' In Visual Basic each variable in a Dim list with As New gets its own instance, so these
        ' are two separate tables.
        Dim tmptable1, tmptable2 As New VallavexTable
        ' Links each capital partner row to a top-level (a_group=0) Liabilities account with the
        ' same name, compared case-insensitively by upper-casing both sides. ProcessPL later reads
        ' and posts that partner's balance through p_aid and t_type. Partners with no matching
        ' account keep their existing p_aid and t_type.
        tmptable1.OpenTable("SELECT p_name,sno from u_capital where code='" & GlCode & "'", CnnSQL)
        If tmptable1.Rows.Count > 0 Then
            For i As Integer = 0 To tmptable1.Rows.Count - 1
                tmptable2.OpenTable("SELECT a_id from u_account where a_type='Liabilities' and a_group=0 and code='" & GlCode & "' and upper(a_name)='" & SqlText(tmptable1.Value(i, "p_name").ToString.ToUpper) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    ' When several accounts share the name only the first one found is linked; sno
                    ' identifies the partner row within the code.
                    ExecuteSQL("UPDATE u_capital set t_type='Liabilities',p_aid=" & Val(tmptable2.Value(0, "a_id") & "") & " where code='" & GlCode & "' and sno=" & Val(tmptable1.Value(i, "sno") & ""))
                End If
            Next
        End If
        tmptable1.Clear()
        tmptable2.Clear()
        tmptable1 = Nothing
        tmptable2 = Nothing
    End Sub
    ''' <summary>
    ''' Turns the old profit, depreciation and closing-stock settings in Annexures (gno_profit,
    ''' gno_dep and gno_clstk hold old keys) into the new layout. The converted profit row has its
    ''' balances copied into the account named by U_misc's TRANSFER row and is then deleted. The
    ''' depreciation row is handled the same way against TRANSFER2. The closing-stock row is only
    ''' recorded as a TRANSFER_SD setting. Nothing happens when Annexures has no row for OldCode,
    ''' and each part is skipped when its converted row or its U_misc row is missing.
    ''' </summary>
    Private Sub SetPLSetting(ByVal NewCode As String, ByVal OldCode As String)
        Dim OldAMName As String
        Dim TransferType As String
        Dim TmpTable1 As New VallavexTable
        Dim TmpTable2 As New VallavexTable
        Dim Tmptable3 As New VallavexTable
        TransferType = ""
        TmpTable1.OpenTable("SELECT gno_profit,gno_clstk,gno_dep from Annexures where code='" & OldCode & "'", CnnSQL)
        If TmpTable1.Rows.Count > 0 Then
            OldAMName = Trim(TmpTable1.Value(0, "gno_profit") & "")
            ' InStr returns the 1-based position or 0, so any key containing the word qualifies.
            ' Liabilities is tested first, so a key containing both words gets type 1. A key
            ' containing neither leaves TransferType empty, which takes the negating Else branch
            ' below just like type 2.
            If InStr(OldAMName, "Liabilities") <> 0 Then
                TransferType = "1"
            ElseIf InStr(OldAMName, "Assets") <> 0 Then
                TransferType = "2"
            End If
            ' The converted profit row is the one whose A_OldKey equals gno_profit; only the first
            ' such row's balances are copied.
            TmpTable2.OpenTable("SELECT * from U_Account where code='" & NewCode & "' and a_OldKey='" & SqlText(OldAMName) & "'", CnnSQL)
            If TmpTable2.Rows.Count > 0 Then
                Tmptable3.OpenTable("SELECT * from U_misc where code='" & NewCode & "' AND (T_Type='TRANSFER')", CnnSQL)
                ' Only the first TRANSFER row is used: M_ID gives the target A_ID and M_F1 its
                ' A_Type.
                If Tmptable3.Rows.Count > 0 Then
                    If TransferType = "1" Then
                        ' Type 1 copies the current and previous balances unchanged; besides the
                        ' two balances, only a_merge=0 is forced on the target.
                        ExecuteSQL("UPDATE U_Account Set a_merge=0,A_Bal=" & Val(TmpTable2.Value(0, "A_Bal") & "") & ", a_pbal=" & Val(TmpTable2.Value(0, "A_pBal") & "") & " where code='" & NewCode & "' and a_id=" & Val(Tmptable3.Value(0, "M_ID")) & " and a_type='" & SqlText(Tmptable3.Value(0, "M_F1") & "") & "'", CnnSQL)
                    Else
                        ' Any other type copies both balances with the sign flipped, e.g. an A_Bal
                        ' of 2500 lands on the target as -2500.
                        ExecuteSQL("UPDATE U_Account Set a_merge=0,A_Bal=" & Val(TmpTable2.Value(0, "A_Bal") & "") * -1 & ", a_pbal=" & Val(TmpTable2.Value(0, "A_pBal") & "") * -1 & " where code='" & NewCode & "' and a_id=" & Val(Tmptable3.Value(0, "M_ID")) & " and a_type='" & SqlText(Tmptable3.Value(0, "M_F1") & "") & "'", CnnSQL)
                    End If
                    ' Removes every converted row carrying the profit key, so its balance now
                    ' exists only on the target. This happens only when the target setting exists;
                    ' otherwise the converted row is kept.
                    ExecuteSQL("DELETE from U_Account where code='" & NewCode & "' and a_OldKey='" & SqlText(OldAMName) & "'")
                End If
            End If
            TmpTable2.Clear()
            ' The same table object is reopened with the depreciation key after Clear has emptied
            ' the profit result.
            OldAMName = Trim(TmpTable1.Value(0, "gno_dep") & "")
            TmpTable2.OpenTable("SELECT * from U_Account where code='" & NewCode & "' and a_OldKey='" & SqlText(OldAMName) & "'", CnnSQL)
            If TmpTable2.Rows.Count > 0 Then
                ' The depreciation balance goes to the TRANSFER2 target, which is always searched
                ' as an Expenditure account, and it is copied without any sign change.
                Tmptable3.OpenTable("SELECT * from U_misc where code='" & NewCode & "' AND (T_Type='TRANSFER2')", CnnSQL)
                If Tmptable3.Rows.Count > 0 Then
                    ExecuteSQL("UPDATE U_Account Set a_merge=0,A_Bal=" & Val(TmpTable2.Value(0, "A_Bal") & "") & ", a_pbal=" & Val(TmpTable2.Value(0, "A_pBal") & "") & " where code='" & NewCode & "' and a_id=" & Val(Tmptable3.Value(0, "M_ID")) & " and a_type='Expenditure'", CnnSQL)
                    ExecuteSQL("DELETE from U_Account where code='" & NewCode & "' and a_OldKey='" & SqlText(OldAMName) & "'")
                End If
            End If
            TmpTable2.Clear()
            ' Closing stock is not moved. Its converted row stays, and for the two company
            ' statuses only its A_ID is stored as the TRANSFER_SD setting.
            TmpTable2.OpenTable("SELECT * from U_Account where code='" & NewCode & "' and a_OldKey='" & SqlText(Trim(TmpTable1.Value(0, "gno_clstk") & "")) & "'", CnnSQL)
            If TmpTable2.Rows.Count > 0 Then
                If GlStatus = "Private Limited Company" Or GlStatus = "Public Limited Company" Then
                    ' Deleting before inserting keeps exactly one TRANSFER_SD row per code even
                    ' when this runs again.
                    ExecuteSQL("DELETE FROM U_misc  WHERE Code='" & Trim(NewCode) & "' AND (T_Type='TRANSFER_SD') ")
                    ExecuteSQL("INSERT INTO u_Misc (code,t_type,M_Id,M_F1) VALUES('" & Trim(NewCode) & "','TRANSFER_SD'," & Val(TmpTable2.Value(0, "A_ID")) & ",'Assets') ")
                End If
            End If
        End If
        Tmptable3 = Nothing
        TmpTable2 = Nothing
        TmpTable1 = Nothing
    End Sub
    Private Sub AddAccount_Stock(ByVal Newcode As String, ByVal oldCode As String, ByVal GName As String, ByVal GType As String, ByVal PrntID As Integer, ByVal Stype As String, ByRef SID As Double, ByVal A_Oldkey As String)

        Dim FSave As New clsSave
        Dim tmpAtype As String = ""
        FSave.TableName = "U_Stock"
        FSave.AddNew()

        Select Case GType
            Case "A"
                FSave.Fields("AType") = "'Assets'"
                ' Field values are handed over as SQL literal text: text is wrapped in quotes
                ' here, while numbers are passed bare.
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Assets"
            Case "E"
                FSave.Fields("AType") = "'Expenditure'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Expenditure"
            Case "I"
                FSave.Fields("AType") = "'Income'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Income"
            Case "L"
                FSave.Fields("AType") = "'Liabilities'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Liabilities"

        End Select
        Dim tmpTable As New VallavexTable
        ' S_ID numbering restarts for each combination of S_Type, parent AID, AType and code. With
        ' headers 1 and 2 already present the new one gets 3, and with none ISNULL gives 1. The
        ' aggregate always yields a row, so SID is replaced on every call.
        tmpTable.OpenTable("SELECT Isnull(max(S_Id)+1,1) As rMax FROM U_Stock WHERE S_Type='" & Stype & "' and AId=" & Val(PrntID) & " AND AType='" & Trim(tmpAtype) & "' AND rtrim(code)='" & Trim(Newcode) & "' ", CnnSQL)
        If tmpTable.Rows.Count > 0 Then
            SID = Val(tmpTable.Value(0, "rMax"))
            FSave.Fields("S_ID") = "" & Val(SID) & ""
        End If
        tmpTable = Nothing
        ' GetAC_ID searches under GlCode, whatever Newcode is passed here.
        FSave.Fields("AID2") = Val(GetAC_ID(Val(PrntID), tmpAtype, GName))
        FSave.Fields("S_Type") = "'" & Stype & "'"
        FSave.Fields("Code") = "'" & Trim(Newcode) & "'"
        FSave.Fields("S_Name") = "'" & SqlText(GName) & "'"
        FSave.Save(CnnSQL)
    End Sub
    ''' <summary>
    ''' Resolves a stock header's linked account in two lookups. First it reads the parent's a_key
    ''' from its A_ID and type. Then it takes the first row of the same type whose a_pkey is that
    ''' key and whose a_name contains gname anywhere (LIKE '%...%'). Both lookups are limited to
    ''' GlCode, and if either finds nothing the result stays 0.
    ''' </summary>
    Private Function GetAC_ID(ByVal PAID As Double, ByVal PType As String, ByVal gname As String) As Double
        GetAC_ID = 0
        Dim tmpTable As New VallavexTable
        Dim tmpTable2 As New VallavexTable
        tmpTable.OpenTable("SELECT a_key from u_account where code='" & GlCode & "' and a_id=" & Val(PAID) & " and a_type='" & SqlText(PType) & "'", CnnSQL)
        If tmpTable.Rows.Count > 0 Then
            tmpTable2.OpenTable("SELECT a_id from u_account where code='" & GlCode & "' and a_pkey='" & SqlText(Trim(tmpTable.Value(0, "a_key") & "")) & "' and a_type='" & SqlText(PType) & "' and a_name like '%" & SqlText(gname) & "%'", CnnSQL)
            If tmpTable2.Rows.Count > 0 Then
                GetAC_ID = Val(tmpTable2.Value(0, "A_ID") & "")
            End If
        End If
    End Function
    ''' <summary>
    ''' Adds one U_StockDetail row under header SID: Amt1 goes to D_CurBal, Amt2 to D_PreBal, and
    ''' Dtype labels the section (Opening, Closing, Purchases and so on). D_ID is max+1 within the
    ''' S_Type, SID and code, regardless of parent account or type. Headers that share an S_ID under
    ''' different parents therefore share one detail numbering. The first detail of a header gets 1.
    ''' </summary>
    Private Sub AddAccount_StockDetails(ByVal Newcode As String, ByVal oldCode As String, ByVal GName As String, ByVal GType As String, ByVal PrntID As Integer, ByVal Stype As String, ByVal SID As Double, ByVal Amt1 As Double, ByVal Amt2 As Double, ByVal Dtype As String)
        Dim FSave As New clsSave
        FSave.TableName = "U_StockDetail"
        FSave.AddNew()
        Dim tmpAtype As String
        Dim tmpTable As New VallavexTable
        tmpTable.OpenTable("SELECT IsNull(max(D_Id)+1,1) As rMax FROM U_StockDetail WHERE S_Type='" & Stype & "' and SId = " & Val(SID) & "  AND rtrim(code)='" & Trim(Newcode) & "' ", CnnSQL)
        If tmpTable.Rows.Count > 0 Then
            FSave.Fields("D_ID") = "" & Val(tmpTable.Value(0, "rMax")) & ""
        End If
        tmpTable = Nothing
        Select Case GType
            Case "A"
                FSave.Fields("AType") = "'Assets'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Assets"
            Case "E"
                FSave.Fields("AType") = "'Expenditure'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Expenditure"
            Case "I"
                FSave.Fields("AType") = "'Income'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Income"
            Case "L"
                FSave.Fields("AType") = "'Liabilities'"
                FSave.Fields("AID") = "" & Val(PrntID) & ""
                tmpAtype = "Liabilities"
        End Select
        FSave.Fields("SID") = "" & Val(SID) & ""
        FSave.Fields("S_Type") = "'" & Stype & "'"
        FSave.Fields("DType") = "'" & Dtype & "'"
        FSave.Fields("D_CurBal") = "" & Val(Amt1) & ""
        FSave.Fields("D_PreBal") = "" & Val(Amt2) & ""
        FSave.Fields("Code") = "'" & Trim(Newcode) & "'"
        FSave.Fields("D_Name") = "'" & SqlText(GName) & "'"
        FSave.Save(CnnSQL)
    End Sub
    ''' <summary>
    ''' Converts the old INC1/INC2 schedule into AcStock stock rows under Income account 3. Each
    ''' INC1 row becomes a header. INC2 rows whose Text1 equals the header's Text1 become Opening
    ''' details, and those matching the header's Text2 become Closing details. Opening rows of (100,
    ''' 80) and (50, 40) give S_opBal1 150 and S_ClBal1 120; the closing amount1 and amount2 sums go
    ''' to S_opBal2 and S_ClBal2 the same way.
    ''' </summary>
    Private Sub Transfer_IncDec(ByVal NewCode As String, ByVal OldCode As String)
        Dim SID As Double
        Dim Op_Balance1, CI_Balance1 As Double
        Dim tmpTable1, tmptable2 As New VallavexTable
        Dim Op_Balance2, CI_Balance2 As Double
        Dim tmptable4 As New VallavexTable
        tmpTable1.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='INC1'", CnnSQL)
        If tmpTable1.Rows.Count > 0 Then
            ' Existing AcStock rows of the code are removed only when at least one INC1 row
            ' exists, so a rerun replaces them instead of adding copies; with no INC1 rows the
            ' earlier rows stay. The deletes use GlCode while the inserts use NewCode, which are
            ' the same value when called from ConvertOldAMTreview.
            ExecuteSQL("DELETE from U_Stock where code='" & GlCode & "' and S_Type='AcStock'")
            ExecuteSQL("DELETE from U_StockDetail where code='" & GlCode & "' and S_Type='AcStock'")
            For I As Integer = 0 To tmpTable1.Rows.Count - 1
                ' The totals are reset for each header, so sums never carry over from the previous
                ' one.
                Op_Balance1 = 0
                CI_Balance1 = 0
                Op_Balance2 = 0
                CI_Balance2 = 0
                ' SID comes back from AddAccount_Stock holding the new header's S_ID and is passed
                ' on to every detail and to the totals update below.
                AddAccount_Stock(NewCode, OldCode, Trim(tmpTable1.Value(I, "name") & ""), "I", 3, "AcStock", SID, Trim(tmpTable1.Value(I, "letter") & "") & "\" & Trim(tmpTable1.Value(I, "name")))
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='INC2' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "Text1"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Op_Balance1 = Op_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        CI_Balance1 = CI_Balance1 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "I", 3, "AcStock", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Opening")
                    Next
                End If
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='INC2' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "Text2"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Op_Balance2 = Op_Balance2 + Val(tmptable2.Value(J, "amount1") & "")
                        CI_Balance2 = CI_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "I", 3, "AcStock", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Closing")
                    Next
                End If
                ' Totals are written only after all of the header's details have been added, and
                ' the header is matched by code, S_id and type.
                ExecuteSQL("UPDATE U_Stock Set S_opBal1=" & Val(Op_Balance1) & ",S_ClBal1=" & Val(CI_Balance1) & ", S_opBal2=" & Val(Op_Balance2) & ",S_ClBal2=" & Val(CI_Balance2) & " where code='" & NewCode & "' and S_id=" & Val(SID) & " and S_type='AcStock'", CnnSQL)
            Next
        End If
        tmptable2 = Nothing
        tmpTable1 = Nothing
        tmptable4 = Nothing
    End Sub
    ''' <summary>
    ''' Converts the RAW1/RAW2 schedule into Material stock rows under Expenditure account 2. RAW2
    ''' rows are matched to a header in three sections: its Text1 gives Opening, its Text2 gives
    ''' Closing and its remark gives Purchases. The amount1 and amount2 sums of those sections go to
    ''' S_opBal1/S_ClBal1, S_opBal2/S_ClBal2 and S_PurBal1/S_PurBal2 in turn.
    ''' </summary>
    Private Sub Transfer_RawMat(ByVal NewCode As String, ByVal OldCode As String)
        Dim SID As Double
        Dim Op_Balance1, CI_Balance1 As Double
        Dim tmpTable1, tmptable2 As New VallavexTable
        Dim Op_Balance2, CI_Balance2 As Double
        Dim Pr_Balance1, Pr_Balance2 As Double
        Dim tmptable4 As New VallavexTable
        tmpTable1.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='RAW1'", CnnSQL)
        If tmpTable1.Rows.Count > 0 Then
            ' As in Transfer_IncDec, earlier Material rows are cleared only when RAW1 rows exist.
            ExecuteSQL("DELETE from U_Stock where code='" & GlCode & "' and S_Type='Material'")
            ExecuteSQL("DELETE from U_StockDetail where code='" & GlCode & "' and S_Type='Material'")
            For I As Integer = 0 To tmpTable1.Rows.Count - 1
                Op_Balance1 = 0
                CI_Balance1 = 0
                Op_Balance2 = 0
                CI_Balance2 = 0
                Pr_Balance1 = 0
                Pr_Balance2 = 0
                ' Material headers share Expenditure account 2 with Trading headers, but their
                ' S_IDs are numbered separately because S_Type is part of the count.
                AddAccount_Stock(NewCode, OldCode, Trim(tmpTable1.Value(I, "name") & ""), "E", 2, "Material", SID, Trim(tmpTable1.Value(I, "letter") & "") & "\" & Trim(tmpTable1.Value(I, "name")))
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='RAW2' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "Text1"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Op_Balance1 = Op_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        CI_Balance1 = CI_Balance1 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Material", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Opening")
                    Next
                End If
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='RAW2' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "Text2"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Op_Balance2 = Op_Balance2 + Val(tmptable2.Value(J, "amount1") & "")
                        CI_Balance2 = CI_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Material", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Closing")
                    Next
                End If
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='RAW2' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "remark"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Pr_Balance1 = Pr_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        Pr_Balance2 = Pr_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Material", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Purchases")
                    Next
                End If
                ExecuteSQL("UPDATE U_Stock Set S_opBal1=" & Val(Op_Balance1) & ",S_ClBal1=" & Val(CI_Balance1) & ", S_opBal2=" & Val(Op_Balance2) & ",S_ClBal2=" & Val(CI_Balance2) & " , S_PurBal1=" & Val(Pr_Balance1) & ",S_PurBal2=" & Val(Pr_Balance2) & " where code='" & NewCode & "' and S_id=" & Val(SID) & " and S_type='Material'", CnnSQL)
            Next
        End If
        tmptable2 = Nothing
        tmpTable1 = Nothing
        tmptable4 = Nothing
    End Sub
    ''' <summary>
    ''' Converts the TRADE1/TRADE2 schedule into Trading stock rows under Expenditure account 2.
    ''' TRADE2 rows carry a section code in Text2 and a header link in Text1. O rows matching the
    ''' header's Text1 are Opening, P rows matching its Text2 are Purchase, PE rows matching its
    ''' remark are PurchaseExp, and S rows matching its letter are Sales. Closing rows are reached
    ''' indirectly through TRADECL rows that carry the header's name.
    ''' </summary>
    Private Sub Transfer_Trading(ByVal NewCode As String, ByVal OldCode As String)
        Dim SID As Double
        Dim Op_Balance1, CI_Balance1 As Double
        Dim tmpTable1, tmptable2 As New VallavexTable
        Dim Op_Balance2, CI_Balance2 As Double
        Dim tmptable4 As New VallavexTable
        Dim Pu_Balance1, Pu_Balance2, Sa_Balance1, Sa_Balance2, Pe_Balance1, Pe_Balance2 As Double
        tmpTable1.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADE1'", CnnSQL)
        If tmpTable1.Rows.Count > 0 Then
            ' Earlier Trading rows are cleared only when TRADE1 rows exist.
            ExecuteSQL("DELETE from U_Stock where code='" & GlCode & "' and S_Type='Trading'")
            ExecuteSQL("DELETE from U_StockDetail where code='" & GlCode & "' and S_Type='Trading'")
            For I As Integer = 0 To tmpTable1.Rows.Count - 1
                Op_Balance1 = 0
                CI_Balance1 = 0
                Op_Balance2 = 0
                CI_Balance2 = 0
                Pu_Balance1 = 0
                Pu_Balance2 = 0
                Sa_Balance1 = 0
                Sa_Balance2 = 0
                Pe_Balance1 = 0
                Pe_Balance2 = 0
                AddAccount_Stock(NewCode, OldCode, Trim(tmpTable1.Value(I, "name") & ""), "E", 2, "Trading", SID, Trim(tmpTable1.Value(I, "letter") & "") & "\" & Trim(tmpTable1.Value(I, "name")))
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADE2' and Text2='O' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "Text1"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Op_Balance1 = Op_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        CI_Balance1 = CI_Balance1 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Trading", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Opening")
                    Next
                End If
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADE2' and Text2='P' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "Text2"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Pu_Balance1 = Pu_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        Pu_Balance2 = Pu_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Trading", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Purchase")
                    Next
                End If
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADE2' and Text2='PE' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "remark"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Pe_Balance1 = Pe_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        Pe_Balance2 = Pe_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Trading", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "PurchaseExp")
                    Next
                End If
                tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADE2' and Text2='S' and Text1='" & SqlText(Trim(tmpTable1.Value(I, "letter"))) & "'", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        Sa_Balance1 = Sa_Balance1 + Val(tmptable2.Value(J, "amount1") & "")
                        Sa_Balance2 = Sa_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                        AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Trading", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Sales")
                    Next
                End If
                ' Closing lines are found in two steps: every TRADECL row with this header's name
                ' supplies a Text1 key, and all C rows with that key are added. Several TRADECL
                ' rows therefore add up into one pair of closing totals.
                tmptable4.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADECL' and Name='" & SqlText(Trim(tmpTable1.Value(I, "name"))) & "'", CnnSQL)
                If tmptable4.Rows.Count > 0 Then
                    For L As Integer = 0 To tmptable4.Rows.Count - 1
                        tmptable2.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='TRADE2' and Text2='C' and Text1='" & SqlText(Trim(tmptable4.Value(L, "Text1"))) & "'", CnnSQL)
                        If tmptable2.Rows.Count > 0 Then
                            For J As Integer = 0 To tmptable2.Rows.Count - 1
                                Op_Balance2 = Op_Balance2 + Val(tmptable2.Value(J, "amount1") & "")
                                CI_Balance2 = CI_Balance2 + Val(tmptable2.Value(J, "amount2") & "")
                                AddAccount_StockDetails(NewCode, OldCode, Trim(tmptable2.Value(J, "name") & ""), "E", 2, "Trading", SID, Val(tmptable2.Value(J, "amount1") & ""), Val(tmptable2.Value(J, "amount2") & ""), "Closing")
                            Next
                        End If
                    Next
                End If
                ' Opening totals go to S_opBal1/S_ClBal1 and closing totals to S_opBal2/S_ClBal2.
                ' Purchase, sales and purchase-expense totals each go to their own pair of
                ' columns.
                ExecuteSQL("UPDATE U_Stock Set S_opBal1=" & Val(Op_Balance1) & ",S_ClBal1=" & Val(CI_Balance1) & ", S_opBal2=" & Val(Op_Balance2) & ",S_ClBal2=" & Val(CI_Balance2) & " , S_PurBal1=" & Val(Pu_Balance1) & ",S_PurBal2=" & Val(Pu_Balance2) & " , S_SalBal1=" & Val(Sa_Balance1) & ",S_SalBal2=" & Val(Sa_Balance2) & ", S_PurExpBal1=" & Val(Pe_Balance1) & ",S_PurExpBal2=" & Val(Pe_Balance2) & "  where code='" & NewCode & "' and S_id=" & Val(SID) & " and S_type='Trading'", CnnSQL)
            Next
        End If
        tmptable2 = Nothing
        tmpTable1 = Nothing
        tmptable4 = Nothing
    End Sub
    ''' <summary>
    ''' Copies the accounts of forming groups (AccGroup rows with flag1 = 1) from Accounts1 into
    ''' U_Account. Each group must already have a converted row, found by an A_OldKey equal to its
    ''' G_key. Its accounts are appended beneath that row with Formatflg 1. Groups with no accounts
    ''' or no converted row are skipped, and only the first converted row with the key is used.
    ''' </summary>
    Private Sub Transfer_Forming(ByVal NewCode As String, ByVal OldCode As String)
        Dim tmpTable1 As New VallavexTable
        Dim tmpTable2 As New VallavexTable
        Dim tmpTable4 As New VallavexTable
        Dim a_key, a_order As String
        Dim GC_Count As Integer

        tmpTable1.OpenTable("SELECT g_name,G_key FROM AccGroup WHERE code = '" & OldCode & "' AND flag1 = 1", CnnSQL)
        If tmpTable1.Rows.Count > 0 Then
            For I As Integer = 0 To tmpTable1.Rows.Count - 1
                tmpTable2.OpenTable("SELECT * from Accounts1 where code = '" & OldCode & "' and a_relative = '" & SqlText(Trim(tmpTable1.Value(I, "G_key"))) & "'", CnnSQL)
                If tmpTable2.Rows.Count > 0 Then
                    tmpTable4.OpenTable("SELECT * from U_Account where code='" & NewCode & "' and A_OldKey='" & SqlText(Trim(tmpTable1.Value(I, "G_key"))) & "'", CnnSQL)
                    If tmpTable4.Rows.Count > 0 Then
                        For J As Integer = 0 To tmpTable2.Rows.Count - 1
                            GC_Count = GetChildCount(NewCode, tmpTable4.Value(0, "A_ID") & "", tmpTable4.Value(0, "A_Type") & "")
                            a_key = tmpTable4.Value(0, "a_key") + "." & Val(GC_Count)
                            a_order = (Val(GC_Count) + 1)
                            ' The source AC_type gives the type letter, and A_type and A_prevtype
                            ' are taken as the current and previous debit flags. AGroup 0 makes a
                            ' leaf row, and the last argument gives an empty A_Desc.
                            AddAccount(NewCode, OldCode, a_key, tmpTable4.Value(0, "a_key"), a_order, Trim(tmpTable2.Value(J, "A_name") & ""), Trim(tmpTable2.Value(J, "A_Key") & ""), Trim(tmpTable2.Value(J, "AC_type") & ""), tmpTable2.Value(J, "A_type"), Val(tmpTable2.Value(J, "A_balance") & ""), Val(tmpTable2.Value(J, "A_prevbal") & ""), tmpTable2.Value(J, "A_prevtype"), 0, Trim(tmpTable2.Value(J, "a_relative") & ""), 1, 0, Val(tmpTable2.Value(J, "less") & ""), Val(tmpTable2.Value(J, "preless") & ""), Val(tmpTable2.Value(J, "more") & ""), Val(tmpTable2.Value(J, "premore") & ""), "")

                        Next
                        ' The group row gets A_Format=1 and a_exp=0 only after all its accounts
                        ' have been added.
                        ExecuteSQL("UPDATE U_Account Set A_Format=1,a_exp=0 where code='" & NewCode & "' and A_OldKey='" & SqlText(Trim(tmpTable1.Value(I, "G_key"))) & "'", CnnSQL)
                    End If
                End If
            Next
        End If

        tmpTable2 = Nothing
        tmpTable1 = Nothing
        tmpTable4 = Nothing
    End Sub
    ''' <summary>
    ''' Does for forming sub-groups, held in AccGroup1, what Transfer_Forming does for forming
    ''' accounts: each is added under the converted forming group through AddGrp as a group row
    ''' (AGroup 1). FormingFlg 1S makes AddGrp fill the new sub-group from Accounts1 instead of
    ''' Accounts, and leaves AccGroup's A_TrUsed untouched. The literals 0.0 and "" fill AddGrp's
    ''' ByRef id and type slots, so the new row's id is not returned here.
    ''' </summary>
    Private Sub Transfer_Forming_Grps(ByVal NewCode As String, ByVal OldCode As String)
        Dim tmpTable1 As New VallavexTable
        Dim tmpTable2 As New VallavexTable
        Dim tmpTable4 As New VallavexTable
        Dim a_key, a_order As String
        Dim GC_Count As Integer

        tmpTable1.OpenTable("SELECT g_name,G_key FROM AccGroup WHERE code = '" & OldCode & "' AND flag1 = 1", CnnSQL)
        If tmpTable1.Rows.Count > 0 Then
            For I As Integer = 0 To tmpTable1.Rows.Count - 1
                tmpTable2.OpenTable("SELECT * from AccGroup1 where code = '" & OldCode & "' and a_relative = '" & SqlText(Trim(tmpTable1.Value(I, "G_key"))) & "'", CnnSQL)
                If tmpTable2.Rows.Count > 0 Then
                    tmpTable4.OpenTable("SELECT * from U_Account where code='" & NewCode & "' and A_OldKey='" & SqlText(Trim(tmpTable1.Value(I, "G_key"))) & "'", CnnSQL)
                    If tmpTable4.Rows.Count > 0 Then
                        For J As Integer = 0 To tmpTable2.Rows.Count - 1
                            GC_Count = GetChildCount(NewCode, tmpTable4.Value(0, "A_ID") & "", tmpTable4.Value(0, "A_Type") & "")
                            a_key = tmpTable4.Value(0, "a_key") + "." & Val(GC_Count)
                            a_order = (Val(GC_Count) + 1)
                            ' ExpFlag is False, so every forming sub-group is written with A_Exp
                            ' 0.
                            AddGrp(NewCode, OldCode, a_key, tmpTable4.Value(0, "a_key"), a_order, Trim(tmpTable2.Value(J, "G_name") & ""), Trim(tmpTable2.Value(J, "G_Key") & ""), Trim(tmpTable2.Value(J, "G_type") & ""), False, tmpTable2.Value(J, "DebtFlag") & "", Val(tmpTable2.Value(J, "amount") & ""), Val(tmpTable2.Value(J, "preamount") & ""), 1, Trim(tmpTable2.Value(J, "a_relative") & ""), 0.0, "", 1S, "")
                        Next
                        ExecuteSQL("UPDATE U_Account Set A_Format=1,a_exp=0 where code='" & NewCode & "' and A_OldKey='" & SqlText(Trim(tmpTable1.Value(I, "G_key"))) & "'", CnnSQL)
                    End If
                End If
            Next
        End If
        tmpTable2 = Nothing
        tmpTable1 = Nothing
        tmpTable4 = Nothing
    End Sub
    ''' <summary>
    ''' Brings in the old merged accounts held as epf ACC rows, in letter order. Each is hung under
    ''' the converted row whose A_OldKey equals its letter; rows with no such row are skipped. The
    ''' old key is letter\name, text1 gives the type letter, flag1 and flag2 give the debit flags,
    ''' and amount1 and amount2 give the balances. Mergeflg 1 keeps these accounts out of
    ''' ProcessPL's income and expenditure sums.
    ''' </summary>
    Private Sub Transfer_Merge(ByVal NewCode As String, ByVal OldCode As String)
        Dim tmpTable1 As New VallavexTable
        Dim tmpTable2 As New VallavexTable
        Dim tmpTable4 As New VallavexTable
        Dim tmpTable5 As New VallavexTable
        Dim a_key, a_order As String
        Dim GC_Count As Integer
        tmpTable1.OpenTable("SELECT * from epf where code = '" & OldCode & "' and type='ACC' order by letter", CnnSQL)
        If tmpTable1.Rows.Count > 0 Then
            For i As Integer = 0 To tmpTable1.Rows.Count - 1
                tmpTable5.OpenTable("SELECT * from U_Account where code='" & NewCode & "' and A_OldKey='" & SqlText(Trim(tmpTable1.Value(i, "letter"))) & "'", CnnSQL)
                If tmpTable5.Rows.Count > 0 Then
                    GC_Count = GetChildCount(NewCode, tmpTable5.Value(0, "A_ID") & "", tmpTable5.Value(0, "A_Type") & "")
                    a_key = tmpTable5.Value(0, "a_key") + "." & Val(GC_Count)
                    a_order = (Val(GC_Count) + 1)
                    AddAccount(NewCode, OldCode, a_key, tmpTable5.Value(0, "a_key"), a_order, Trim(tmpTable1.Value(i, "name") & ""), Trim(tmpTable1.Value(i, "letter") & "") & "\" & Trim(tmpTable1.Value(i, "name") & ""), Trim(tmpTable1.Value(i, "text1") & ""), tmpTable1.Value(i, "flag1"), Val(tmpTable1.Value(i, "amount1") & ""), Val(tmpTable1.Value(i, "amount2") & ""), tmpTable1.Value(i, "flag2"), 0, Trim(tmpTable1.Value(i, "letter") & ""), 0, 1, 0, 0, 0, 0, "")
                End If
            Next
        End If
        tmpTable4 = Nothing
        tmpTable2 = Nothing
        tmpTable1 = Nothing
        tmpTable5 = Nothing
    End Sub
    ''' <summary>
    ''' Counts the rows of a type whose A_Key starts with the parent's key plus a dot, which is
    ''' every descendant at any depth. The subquery must find at most one parent row for the code,
    ''' type and id. With none it yields NULL, LIKE NULL matches nothing and the count is 0, so the
    ''' first child of key K becomes K.0. Callers use the count as the next key suffix and, plus
    ''' one, as the next order.
    ''' </summary>
    Private Function GetChildCount(ByVal NewCode As String, ByVal AID As Double, ByVal AType As String) As Double
        Dim tmptable As New VallavexTable
        tmptable.OpenTable("SELECT COUNT(*) AS dCount FROM U_Account WHERE code='" & NewCode & "' and A_Type = '" & SqlText(AType) & "' and A_Key like (SELECT A_Key + '.%' from U_Account where code='" & NewCode & "' and A_Type='" & SqlText(AType) & "' and A_ID=" & Val(AID) & ")", CnnSQL)
        If tmptable.Rows.Count > 0 Then
            GetChildCount = Val(tmptable.Value(0, "dCount") & "")
        Else
            GetChildCount = 0
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the AccGroup row with the given G_Key has A_TrUsed equal to 1,
    ''' meaning it has already been copied. A value of 0, or no such row at all, gives False,
    ''' because a Function that never assigns its result returns the type's default.
    ''' </summary>
    Private Function CheckGrpExists(ByVal GRelative As String, ByVal OldCode As String) As Boolean
        Dim TmpTable As New VallavexTable
        TmpTable.OpenTable("SELECT A_TrUsed from AccGroup where code='" & OldCode & "' and G_Key='" & SqlText(GRelative) & "'", CnnSQL)
        If TmpTable.Rows.Count > 0 Then
            If TmpTable.Value(0, "A_TrUsed") = 1 Then
                CheckGrpExists = True
            Else
                CheckGrpExists = False
            End If
        Else
            TmpTable = Nothing
        End If
    End Function
    ''' <summary>
    ''' Converts one set of M_OldAMLink rows. Each row names one or more old group keys in OldAMKey,
    ''' separated by semicolons, and a target U_Account row by a_key, A_ID and A_Type. Unused groups
    ''' whose parent is a listed key are copied under the target with AddGrp, which brings their
    ''' accounts along. CheckGrpChild then copies two further levels of sub-groups. When no such
    ''' child groups exist, the accounts of the listed keys are attached directly to the target,
    ''' provided the target is a group row.
    ''' </summary>
    Private Sub Transfer_GrAcc(ByVal sqlstr As String, ByVal flg As String)
        Dim GCh_Count As Double
        Dim NewPRelative As String
        Dim ChildParent As Integer
        Dim ParentKey As String
        Dim PrntID As Double
        Dim tmptable1 As New VallavexTable
        Dim tmptable2 As New VallavexTable
        tmptable1.OpenTable(sqlstr, CnnMDB)
        Dim relServer, relServer2 As String
        Dim Arr() As String
        Dim Rel_Flg As Boolean
        Dim tmptable4, tmpTable5 As VallavexTable
        Dim newparentID As String
        relServer = ""
        relServer2 = ""
        Dim TmpRel As String = ""
        newparentID = ""
        If tmptable1.Rows.Count > 0 Then
            For I As Integer = 0 To tmptable1.Rows.Count - 1
                relServer = ""
                relServer2 = ""
                ' A semicolon list builds an OR chain that fits after the first "g_relative =" in
                ' the queries below. For example, A1;A2 gives 'A1' or g_relative = 'A2', so the
                ' WHERE becomes (g_relative = 'A1' or g_relative = 'A2'). Later queries swap the
                ' column name in the chain with Replace.
                If InStr((tmptable1.Value(I, "OldAMKey") & ""), ";", CompareMethod.Text) Then
                    Arr = Split(tmptable1.Value(I, "OldAMKey") & "", ";")
                    For J As Integer = 0 To Arr.Length - 1
                        relServer = relServer & IIf(relServer <> "", " or g_relative = ", "") & "'" & SqlText(Arr(J)) & "'"
                        ' relServer2 is built from the same parts and holds the same text. It is
                        ' the copy used for the A_TrUsed update and handed to AddGrpChild.
                        relServer2 = relServer2 & IIf(relServer2 <> "", " or g_relative = ", "") & "'" & SqlText(Arr(J)) & "'"
                    Next
                Else
                    relServer = "'" & SqlText(tmptable1.Value(I, "OldAMKey") & "") & "'"
                    relServer2 = "'" & SqlText(tmptable1.Value(I, "OldAMKey") & "") & "'"
                End If
                ' Only groups not yet copied (A_TrUsed=0) are taken, and in G_Num order, which
                ' sets their order under the target.
                tmptable2.OpenTable("Select * from AccGroup where A_TrUsed=0 and code='" & GlCode & "' and (g_relative = " & relServer & ") Order By G_Num", CnnSQL)
                If tmptable2.Rows.Count > 0 Then
                    For J As Integer = 0 To tmptable2.Rows.Count - 1
                        ' A group's G_Relative is one of the listed keys. When that parent group
                        ' is already marked used in AccGroup, the group is left out of this pass.
                        Rel_Flg = CheckGrpExists(tmptable2.Value(J, "G_Relative") & "", GlCode)
                        If Rel_Flg = False Then
                            ParentKey = tmptable1.Value(I, "a_key")
                            ' The count is read again for each group because every AddGrp call
                            ' adds rows below the target, including the accounts it brings. If
                            ' target 4 gains group 4.0 with three accounts, 4.0.0 to 4.0.2, the
                            ' count becomes 4 and the next group becomes 4.4.
                            GCh_Count = GetChildCount(GlCode, tmptable1.Value(I, "A_ID") & "", tmptable1.Value(I, "A_Type") & "")
                            NewPRelative = tmptable1.Value(I, "a_key") + "." & Val(GCh_Count)
                            ChildParent = Val(GCh_Count) + 1
                            ' PrntID and newparentID are passed ByRef and come back holding the
                            ' A_ID and type that AddGrp gave the new group. CheckGrpChild needs
                            ' them to count that group's rows.
                            AddGrp(GlCode, GlCode, NewPRelative, ParentKey, ChildParent, Trim(tmptable2.Value(J, "G_name") & ""), Trim(tmptable2.Value(J, "G_Key") & ""), Trim(tmptable2.Value(J, "G_type") & ""), tmptable2.Value(J, "Expanded"), tmptable2.Value(J, "DebtFlag"), Val(tmptable2.Value(J, "amount") & ""), Val(tmptable2.Value(J, "preamount") & ""), 1, Trim(tmptable2.Value(J, "g_relative") & ""), PrntID, newparentID, 0S, Trim(tmptable2.Value(J, "u_desc") & ""))
                            CheckGrpChild(tmptable2.Value(J, "G_key") & "", GlCode, GlCode, NewPRelative, PrntID, newparentID)
                        End If
                    Next
                Else
                    tmptable4 = New VallavexTable
                    tmpTable5 = New VallavexTable
                    Dim wasexpand As Boolean = False
                    ' With no child groups, the listed groups themselves are read only for their
                    ' Expanded flag, and the loop keeps the value of the last one.
                    tmptable2.OpenTable("Select * from AccGroup where A_TrUsed=0 and code='" & GlCode & "' and (G_key = " & Replace(relServer, "g_relative", "G_key") & ") Order By G_Num", CnnSQL)
                    If tmptable2.Rows.Count > 0 Then
                        For J As Integer = 0 To tmptable2.Rows.Count - 1
                            wasexpand = tmptable2.Value(J, "Expanded")
                        Next
                    End If
                    ' Unused accounts whose parent is one of the listed keys are moved only when
                    ' the target row is a group (a_group = 1). Otherwise nothing is written for
                    ' this link.
                    tmpTable5.OpenTable("SELECT * from Accounts where A_TrUsed=0 and code='" & GlCode & "' and (a_relative=" & Replace(relServer2, "g_relative", "a_relative") & ")", CnnSQL)
                    If tmpTable5.Rows.Count > 0 Then
                        tmptable4.OpenTable("Select * from u_account where a_group = 1 and code='" & GlCode & "' and a_key = '" & SqlText(tmptable1.Value(I, "A_key") & "") & "' and a_type = '" & SqlText(Trim(tmptable1.Value(I, "A_Type") & "")) & "'", CnnSQL)
                        If tmptable4.Rows.Count > 0 Then
                            ' The listed groups are marked used before their accounts are moved,
                            ' so later passes do not copy them as groups.
                            ExecuteSQL("UPDATE AccGroup Set A_TrUsed=1 where (g_key=" & Replace(relServer2, "g_relative", "g_key") & ") and code='" & GlCode & "'")
                            ' relServer2 always begins with a quote, so AddGrpChild treats it as a
                            ' ready-made OR chain rather than a single key.
                            AddGrpChild(GlCode, GlCode, relServer2, Trim(tmptable1.Value(I, "A_Key") & ""), Val(tmptable1.Value(I, "A_ID") & ""), Trim(tmptable1.Value(I, "A_Type") & ""), wasexpand)
                        End If
                    End If
                    tmpTable5 = Nothing
                End If
            Next
        End If
        tmptable2 = Nothing
        tmptable1 = Nothing
    End Sub
    ''' <summary>
    ''' Copies the unused sub-groups of ParentGrp under the new row ParentKey. Each goes through
    ''' AddGrp, which also copies its accounts, and CheckGrpChild2 then copies the next level.
    ''' AddGrp receives PrntID and PrntTYPE ByRef and overwrites them with the id and type of the
    ''' sub-group it just wrote, which CheckGrpChild2 needs. xPrntID and xPrntTYPE keep the parent's
    ''' own id and type, so each later sibling is still counted under the right parent.
    ''' </summary>
    Private Sub CheckGrpChild(ByVal ParentGrp As String, ByVal NewCode As String, ByVal OldCode As String, ByVal ParentKey As String, ByVal PrntID As Double, ByVal PrntTYPE As String)
        Dim tmptable2 As New VallavexTable
        Dim GCh_Count As Double
        Dim NewPRelative As String
        Dim ChildParent As Integer
        Dim xParentKey As String
        Dim xPrntID As Double
        Dim xPrntTYPE As String
        tmptable2.OpenTable("SELECT * from AccGroup where A_TrUsed=0 and code='" & OldCode & "' and g_relative='" & SqlText(ParentGrp) & "'", CnnSQL)
        If tmptable2.Rows.Count > 0 Then
            xParentKey = ParentKey : xPrntID = PrntID : xPrntTYPE = PrntTYPE
            For J As Integer = 0 To tmptable2.Rows.Count - 1
                GCh_Count = GetChildCount(NewCode, xPrntID, xPrntTYPE)
                ' ParentKey is never reassigned. Under 4.0 holding accounts 4.0.0 to 4.0.2, the
                ' first sibling becomes 4.0.3. If that sibling brings two accounts, the count
                ' rises to 6 and the next sibling becomes 4.0.6.
                NewPRelative = ParentKey & "." & Val(GCh_Count)
                ChildParent = Val(GCh_Count) + 1
                AddGrp(NewCode, OldCode, NewPRelative, xParentKey, ChildParent, Trim(tmptable2.Value(J, "G_name") & ""), Trim(tmptable2.Value(J, "G_Key") & ""), Trim(tmptable2.Value(J, "G_type") & ""), tmptable2.Value(J, "Expanded"), tmptable2.Value(J, "DebtFlag"), Val(tmptable2.Value(J, "amount") & ""), Val(tmptable2.Value(J, "preamount") & ""), 1, Trim(tmptable2.Value(J, "g_relative") & ""), PrntID, PrntTYPE, 0S, Trim(tmptable2.Value(J, "u_desc") & ""))
                CheckGrpChild2(tmptable2.Value(J, "G_key") & "", NewCode, OldCode, NewPRelative, PrntID, PrntTYPE)
            Next
        End If
        tmptable2 = Nothing
    End Sub
    ''' <summary>
    ''' Copies the unused sub-groups of ParentGrp one level below the rows CheckGrpChild made, each
    ''' with its accounts through AddGrp, and goes no deeper. AddGrp's ByRef id and type slots get
    ''' the literals 0.0 and an empty string. PrntID and PrntTYPE therefore stay on the parent for
    ''' every sibling's count.
    ''' </summary>
    Private Sub CheckGrpChild2(ByVal ParentGrp As String, ByVal NewCode As String, ByVal OldCode As String, ByVal ParentKey As String, ByVal PrntID As Double, ByVal PrntTYPE As String)
        Dim tmptable2 As New VallavexTable
        Dim GCh_Count As Double
        Dim NewPRelative As String
        Dim ChildParent As Integer
        Dim xParentKey As String
        tmptable2.OpenTable("SELECT * from AccGroup where A_TrUsed=0 and code='" & OldCode & "' and g_relative='" & SqlText(ParentGrp) & "'", CnnSQL)
        If tmptable2.Rows.Count > 0 Then
            xParentKey = ParentKey
            For J As Integer = 0 To tmptable2.Rows.Count - 1
                GCh_Count = GetChildCount(NewCode, PrntID, PrntTYPE)
                NewPRelative = ParentKey & "." & Val(GCh_Count)
                ChildParent = Val(GCh_Count) + 1
                AddGrp(NewCode, OldCode, NewPRelative, xParentKey, ChildParent, Trim(tmptable2.Value(J, "G_name") & ""), Trim(tmptable2.Value(J, "G_Key") & ""), Trim(tmptable2.Value(J, "G_type") & ""), tmptable2.Value(J, "Expanded"), tmptable2.Value(J, "DebtFlag"), Val(tmptable2.Value(J, "amount") & ""), Val(tmptable2.Value(J, "preamount") & ""), 1, Trim(tmptable2.Value(J, "g_relative") & ""), 0.0, "", 0S, Trim(tmptable2.Value(J, "u_desc") & ""))
            Next
        End If
        tmptable2 = Nothing
    End Sub
    ''' <summary>
    ''' Returns the highest value of fldname plus one among rows of the given T_Type, narrowed by
    ''' cond, which must start with a space and "and". There is no code filter, so numbering runs
    ''' across every company code in the table: if the largest Income A_ID anywhere is 41, the next
    ''' is 42. The Else branch covers a result with no row.
    ''' </summary>
    Private Function GetMax(ByVal fldname As String, ByVal tblname As String, ByVal d_type As String, Optional ByVal cond As String = "") As Double
        Dim tempTable As New VallavexTable
        tempTable.OpenTable("SELECT max(" & fldname & ") as DMAX from " & tblname & " where T_Type='" & d_type & "'" & cond, CnnSQL)
        If tempTable.Rows.Count > 0 Then
            GetMax = Val(tempTable.Value(0, "DMAX")) + 1
        Else
            GetMax = 1
        End If
    End Function
    Private Sub AddGrp(ByVal Newcode As String, ByVal oldCode As String, ByVal A_Key As String, ByVal A_pkey As String, ByVal A_order As Integer, ByVal GName As String, ByVal GKey As String, ByVal GType As String, ByVal ExpFlag As Boolean, ByVal DebtFlag As Boolean, ByVal A_Bal As Double, ByVal A_pBal As Double, ByVal AGroup As Short, ByVal GRelative As String, Optional ByRef PrntID As Double = 0, Optional ByRef PrntType As String = "", Optional ByRef FormingFlg As Short = 0, Optional ByVal A_Desc As String = "")

        Dim FSave As New clsSave
        FSave.TableName = "U_Account"
        FSave.AddNew()
        FSave.Fields("A_Key") = "'" & SqlText(Trim(A_Key)) & "'"
        FSave.Fields("A_Order") = "" & A_order & ""
        FSave.Fields("A_pKey") = "'" & SqlText(Trim(A_pkey)) & "'"
        FSave.Fields("T_Type") = "'ACCOUNT'"
        FSave.Fields("Code") = "'" & Trim(Newcode) & "'"
        FSave.Fields("A_Name") = "'" & SqlText(GName) & "'"
        FSave.Fields("A_OldKey") = "'" & SqlText(Trim(GKey)) & "'"
        FSave.Fields("A_OldRelative") = "'" & SqlText(Trim(GRelative)) & "'"
        Select Case GType
            Case "A"
                FSave.Fields("A_Type") = "'Assets'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Assets' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Assets"
            Case "E"
                FSave.Fields("A_Type") = "'Expenditure'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Expenditure' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Expenditure"
            Case "L"
                FSave.Fields("A_Type") = "'Liabilities'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Liabilities' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Liabilities"
            Case "I"
                FSave.Fields("A_Type") = "'Income'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Income' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Income"
        End Select
        FSave.Fields("A_Desc") = "'" & SqlText(Trim(A_Desc)) & "'"
        FSave.Fields("A_Exp") = "" & IIf(ExpFlag = False, 0, 1)
        FSave.Fields("A_Deb") = "" & IIf(DebtFlag = False, 0, 1)
        FSave.Fields("A_Bal") = "" & Val(A_Bal) & ""
        FSave.Fields("A_pBal") = "" & Val(A_pBal) & ""
        FSave.Fields("A_Group") = "" & Val(AGroup) & ""
        FSave.Fields("A_ledger") = 0
        FSave.Fields("A_format") = FormingFlg
        FSave.Save(CnnSQL)

        If FormingFlg = 1 Then
            AddGrp_FormingChild(Newcode, oldCode, GKey, A_Key, PrntID, PrntType)
        Else
            ExecuteSQL("UPDATE AccGroup Set A_TrUsed=1 where code='" & oldCode & "' and G_key='" & SqlText(GKey) & "'", CnnSQL)
            ' AddGrpChild treats any GKey containing a quote as a ready-made SQL list, so such a
            ' key is passed already quoted and escaped. Dr's is passed as 'Dr''s' and used as
            ' a_relative='Dr''s'. A key without a quote is passed raw and escaped there.
            AddGrpChild(Newcode, oldCode, If(InStr(1, GKey, "'") <> 0, "'" & SqlText(GKey) & "'", GKey), A_Key, PrntID, PrntType, ExpFlag)
        End If
    End Sub
    ''' <summary>
    ''' Appends every Accounts1 row whose a_relative is GKey under the new forming row A_pKey,
    ''' recounting that row's descendants (PrntID, PrntType) for each key and order. Unlike
    ''' AddGrpChild, it does not filter on A_TrUsed and does not touch the parent's A_Exp. Accounts
    ''' are written with AGroup 0, Formatflg 0 and no A_Desc.
    ''' </summary>
    Private Sub AddGrp_FormingChild(ByVal Newcode As String, ByVal oldCode As String, ByVal GKey As String, ByVal A_pKey As String, ByVal PrntID As Double, ByVal PrntType As String)
        Dim tmpTable As New VallavexTable
        Dim TotalChilds As Double, NewKey As String, AID As Double, AType As String
        Dim A_order As Integer
        tmpTable.OpenTable("SELECT * from Accounts1 where code = '" & oldCode & "' and a_relative = '" & SqlText(GKey) & "'", CnnSQL)
        If tmpTable.Rows.Count > 0 Then
            AID = PrntID : AType = PrntType
            For I As Integer = 0 To tmpTable.Rows.Count - 1
                TotalChilds = GetChildCount(Newcode, AID, AType)
                NewKey = A_pKey & "." & Val(TotalChilds)
                A_order = Val(TotalChilds) + 1
                AddAccount(Newcode, oldCode, NewKey, A_pKey, A_order, Trim(tmpTable.Value(I, "A_name") & ""), Trim(tmpTable.Value(I, "A_Key") & ""), Trim(tmpTable.Value(I, "AC_type") & ""), tmpTable.Value(I, "A_type"), Val(tmpTable.Value(I, "A_balance") & ""), Val(tmpTable.Value(I, "A_prevbal") & ""), tmpTable.Value(I, "A_prevtype"), 0, Trim(tmpTable.Value(I, "a_relative") & ""), 0, 0, Val(tmpTable.Value(I, "less") & ""), Val(tmpTable.Value(I, "preless") & ""), Val(tmpTable.Value(I, "more") & ""), Val(tmpTable.Value(I, "premore") & ""))
            Next
        End If
        tmpTable = Nothing
    End Sub

    ''' <summary>
    ''' Appends unused Accounts rows to the new group row A_pKey. GKey is either one raw key,
    ''' escaped here, or a ready-made quoted OR chain naming g_relative, which Replace turns into
    ''' a_relative. After the accounts are added, the group's A_Exp is set from expflg; with no
    ''' accounts nothing is written.
    ''' </summary>
    Private Sub AddGrpChild(ByVal Newcode As String, ByVal oldCode As String, ByVal GKey As String, ByVal A_pKey As String, ByVal PrntID As Double, ByVal PrntType As String, ByVal expflg As Boolean)
        Dim tmpTable As New VallavexTable
        Dim TotalChilds As Double, NewKey As String, AID As Double, AType As String
        Dim A_order As Integer
        If InStr(1, GKey, "'") <> 0 Then
            tmpTable.OpenTable("SELECT * from Accounts where A_TrUsed=0 and code='" & oldCode & "' and (a_relative=" & Replace(GKey, "g_relative", "a_relative") & ")", CnnSQL)
        Else
            tmpTable.OpenTable("SELECT * from Accounts where A_TrUsed=0 and code='" & oldCode & "' and (a_relative='" & SqlText(GKey) & "')", CnnSQL)
        End If
        If tmpTable.Rows.Count > 0 Then
            AID = PrntID : AType = PrntType
            For I As Integer = 0 To tmpTable.Rows.Count - 1
                TotalChilds = GetChildCount(Newcode, AID, AType)
                NewKey = A_pKey & "." & Val(TotalChilds)
                A_order = Val(TotalChilds) + 1
                ' The source A_Address column becomes the account's A_Desc, while the account's
                ' own A_Key is kept in A_OldKey.
                AddAccount(Newcode, oldCode, NewKey, A_pKey, A_order, Trim(tmpTable.Value(I, "A_name") & ""), Trim(tmpTable.Value(I, "A_Key") & ""), Trim(tmpTable.Value(I, "AC_type") & ""), tmpTable.Value(I, "A_type"), Val(tmpTable.Value(I, "A_balance") & ""), Val(tmpTable.Value(I, "A_prevbal") & ""), tmpTable.Value(I, "A_prevtype"), 0, Trim(tmpTable.Value(I, "a_relative") & ""), 0, 0, Val(tmpTable.Value(I, "less") & ""), Val(tmpTable.Value(I, "preless") & ""), Val(tmpTable.Value(I, "more") & ""), Val(tmpTable.Value(I, "premore") & ""), Trim(tmpTable.Value(I, "A_Address") & ""))
            Next
            ' The group is found by the AID and AType captured before the loop. AddAccount keeps
            ' its new ids local, so these still name the parent.
            ExecuteSQL("UPDATE U_Account Set A_Exp=" & IIf(expflg = True, 1, 0) & " where code='" & Newcode & "' and a_type='" & SqlText(Trim(AType)) & "' and a_id=" & Val(AID), CnnSQL)
        End If
        tmpTable = Nothing
    End Sub
    Private Sub AddAccount(ByVal Newcode As String, ByVal oldCode As String, ByVal A_Key As String, ByVal A_pkey As String, ByVal A_order As Integer, ByVal GName As String, ByVal GKey As String, ByVal GType As String, ByVal DebtFlag As Boolean, ByVal A_Bal As Double, ByVal A_pBal As Double, ByVal prevDebtFlag As Boolean, ByVal AGroup As Short, ByVal GRelative As String, Optional ByVal Formatflg As Short = 0, Optional ByVal Mergeflg As Short = 0, Optional ByVal less As Double = 0, Optional ByVal preless As Double = 0, Optional ByVal more As Double = 0, Optional ByVal premore As Double = 0, Optional ByVal A_Desc As String = "")
        Dim PrntID As Double
        Dim PrntType As String
        Dim FSave As New clsSave
        FSave.TableName = "U_Account"
        FSave.AddNew()
        FSave.Fields("A_Key") = "'" & SqlText(Trim(A_Key)) & "'"
        FSave.Fields("A_Order") = "" & A_order & ""
        FSave.Fields("A_pKey") = "'" & SqlText(Trim(A_pkey)) & "'"
        FSave.Fields("T_Type") = "'ACCOUNT'"
        FSave.Fields("Code") = "'" & Trim(Newcode) & "'"
        FSave.Fields("A_Name") = "'" & SqlText(GName) & "'"
        FSave.Fields("A_OldKey") = "'" & SqlText(Trim(GKey)) & "'"
        FSave.Fields("A_OldRelative") = "'" & SqlText(Trim(GRelative)) & "'"
        Select Case GType
            Case "A"
                FSave.Fields("A_Type") = "'Assets'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Assets' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Assets"
            Case "E"
                FSave.Fields("A_Type") = "'Expenditure'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Expenditure' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Expenditure"
            Case "I"
                FSave.Fields("A_Type") = "'Income'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Income' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Income"
            Case "L"
                FSave.Fields("A_Type") = "'Liabilities'"
                PrntID = GetMax("A_ID", "U_Account", "ACCOUNT", " and A_Type='Liabilities' ")
                FSave.Fields("A_ID") = "" & Val(PrntID) & ""
                PrntType = "Liabilities"
        End Select
        FSave.Fields("A_Exp") = 0
        FSave.Fields("A_pDeb") = "" & IIf(prevDebtFlag = False, 0, 1)
        FSave.Fields("A_Deb") = "" & IIf(DebtFlag = False, 0, 1)
        FSave.Fields("A_Bal") = "" & Val(A_Bal) & ""
        FSave.Fields("A_pBal") = "" & Val(A_pBal) & ""
        FSave.Fields("A_Group") = "" & Val(AGroup) & ""
        FSave.Fields("A_ledger") = 0
        FSave.Fields("A_format") = Formatflg
        FSave.Fields("A_merge") = Mergeflg
        FSave.Fields("A_Desc") = "'" & SqlText(Trim(A_Desc)) & "'"
        FSave.Fields("A_ImportName") = "'" & SqlText(Trim(GName)) & "'"
        FSave.Fields("A_C1") = "" & Val(more) & ""
        FSave.Fields("A_P1") = "" & Val(premore) & ""
        FSave.Fields("A_C3") = "" & Val(less) & ""
        FSave.Fields("A_P3") = "" & Val(preless) & ""
        FSave.Save(CnnSQL)
        ' The key is marked used in both Accounts and Accounts1, whichever table it came from, so
        ' the A_TrUsed=0 filters in later passes skip it. Every source row of the code with that
        ' A_key is marked, not just the one copied.
        ExecuteSQL("UPDATE Accounts Set A_TrUsed=1 where code='" & oldCode & "' and A_key='" & SqlText(GKey) & "'", CnnSQL)
        ExecuteSQL("UPDATE Accounts1 Set A_TrUsed=1 where code='" & oldCode & "' and A_key='" & SqlText(GKey) & "'", CnnSQL)
    End Sub
    ''' <summary>
    ''' Works out the current and previous profit for the company code (GlpCode when Prev is True),
    ''' splits it across the U_Capital rows and posts each share onto that partner's account. Profit
    ''' is Income minus Expenditure, each summed over A_Bal (or A_pBal) of non-merged leaf ACCOUNT
    ''' rows in the table named by Temp_Account. U_misc's TRANSFER row names the receiving account,
    ''' whose type decides the sign. CurPl2, PrePl2, tranID2 and tranType2 hand these values back.
    ''' Pre-profit balances are returned in arr_cap and arr_capPre.
    ''' </summary>
    Public Sub ProcessPL(ByRef arr_cap As Double(), ByRef arr_capPre As Double(), Optional ByRef tranID2 As Double = 0, Optional ByRef tranType2 As String = "", Optional ByRef CurPl2 As Double = 0, Optional ByRef PrePl2 As Double = 0, Optional ByVal Prev As Boolean = False)
        Dim Prev_Profit As Double
        TempQuaretia = 0
        Dim UsaveObj As clsSave
        Dim CurPl, Exp As Double
        Dim Tran2 As Boolean
        Dim Sql_Str As String
        Dim Inc As Double = 0
        Exp = 0
        CurPl = 0
        Dim PLSchedule As VallavexSchedule
        Dim PrevPL As Double = 0
        Dim ADiff, PL As Double
        Dim New_BalCode As String
        Dim Transfer_Table, UpTable, tmpTable3 As VallavexTable
        Dim Temp_Code As String
        Dim ACFlag As Boolean
        Dim Temp_TranID As Double = 0
        Dim Temp_TranType As String = ""
        Dim Temp_transfer1 As Double
        Dim Temp_transfer2 As String
        Dim tempsum, tempPsum As Double
        Temp_Code = GlCode
        Temp_transfer1 = 0
        Temp_transfer2 = ""
        Transfer_Table = New VallavexTable
        PLSchedule = New VallavexSchedule
        Sql_Str = ""
        If Prev = True Then
            Temp_Code = GlpCode
        End If
        ' Only leaf rows (A_group=0) that are not marked merged are summed; group rows and merged
        ' accounts are left out.
        Inc = SUM("Income", "SELECT sum(A_Bal) As rSum FROM " & Temp_Account & " WHERE rtrim(code)='" & Trim(Temp_Code) & "' AND (A_Merge=0 or A_Merge is NULL) AND T_Type='ACCOUNT' AND A_group=0 AND A_Type='Income' " & Sql_Str)
        Exp = SUM("Expenditure", "SELECT sum(A_Bal) As rSum  FROM " & Temp_Account & " WHERE rtrim(code)='" & Trim(Temp_Code) & "' AND (A_Merge=0 or A_Merge is NULL) AND T_Type='ACCOUNT' AND A_group=0 AND A_Type='Expenditure' " & Sql_Str)
        CurPl = Inc - Exp
        Inc = SUM("Income", "SELECT sum(A_pBal) As rSum  FROM " & Temp_Account & " WHERE rtrim(code)='" & Trim(Temp_Code) & "' AND (A_Merge=0 or A_Merge is NULL) AND T_Type='ACCOUNT' AND A_group=0 AND A_Type='Income' " & Sql_Str)
        Exp = SUM("Expenditure", "SELECT sum(A_pBal) As rSum  FROM " & Temp_Account & " WHERE rtrim(code)='" & Trim(Temp_Code) & "' AND (A_Merge=0 or A_Merge is NULL) AND T_Type='ACCOUNT' AND A_group=0 AND A_Type='Expenditure' " & Sql_Str)
        PrevPL = Inc - Exp
        New_BalCode = ""
        UpTable = New VallavexTable
        Tran2 = False

        Transfer_Table.OpenTable("SELECT * FROM u_misc WHERE Code='" & Trim(Temp_Code) & "' AND T_Type='TRANSFER'", CnnSQL)
        If Transfer_Table.Rows.Count > 0 Then
            ' Only the first TRANSFER row counts. Without one, Temp_TranType stays empty, no sign
            ' flip happens and New_BalCode stays empty.
            Temp_TranID = Transfer_Table.Rows(0).Item("M_Id")
            Temp_TranType = Transfer_Table.Rows(0).Item("M_F1")
            tranID2 = Temp_TranID
            tranType2 = Temp_TranType

            ' For the two company statuses, the partner list is the transfer account itself, and
            ' U_Capital is emptied first so it is rebuilt from that account. For other statuses,
            ' the partners are the leaf accounts anywhere below the transfer account, found
            ' through its key prefix.
            If GlStatus = "Private Limited Company" Or GlStatus = "Public Limited Company" Then
                New_BalCode = "SELECT * FROM " & Temp_Account & " WHERE a_group=0 and Code='" & Trim(Temp_Code) & "' AND A_Type='" & SqlText(Trim(Temp_TranType)) & "' AND A_ID = " & Temp_TranID & "  "
                ExecuteSQL("delete from U_Capital where code='" & Trim(Temp_Code) & "'")
            Else
                New_BalCode = "SELECT * FROM  dbo." & Temp_Account & " WHERE A_Group=0 and (T_Type = 'ACCOUNT') AND (A_Type = '" & SqlText(Trim(Temp_TranType)) & "') AND (CODE = '" & Trim(Temp_Code) & "') AND (A_Key LIKE (SELECT a_key + '.%' FROM " & Temp_Account & " WHERE code = '" & Trim(Temp_Code) & "' AND a_id = " & Val(Temp_TranID) & " AND a_type = '" & SqlText(Trim(Temp_TranType)) & "'))"
            End If
        End If
        ' Liabilities and Income targets receive the profit as it is. For Assets and Expenditure
        ' targets both figures are negated, so income 5000 against expenditure 3000 posts -2000.
        If Temp_TranType = "Liabilities" Or Temp_TranType = "Income" Then
        ElseIf Temp_TranType = "Assets" Or Temp_TranType = "Expenditure" Then
            CurPl = Val(CurPl) * -1
            PrevPL = Val(PrevPL) * -1
        End If
        PrePl2 = PrevPL
        CurPl2 = CurPl
        UpTable.OpenTable("SELECT * from U_Capital where code='" & Trim(Temp_Code) & "' ", CnnSQL)
        ' Existing U_Capital rows are kept with their shares; only an empty table is seeded.
        If UpTable.Rows.Count > 0 Then
            Tran2 = True
        End If
        UsaveObj = New clsSave
        UsaveObj.TableName = "U_Capital"
        If Tran2 = False Then
            UpTable.OpenTable(New_BalCode, CnnSQL)
            If UpTable.Rows.Count > 0 Then
                ' Shares are equal, and the last row's share is computed as 100 minus the others.
                ' With 3 partners the first two get 33.333… and the last gets 100 minus their sum.
                Dim CalPercent As Double = 100 / UpTable.Rows.Count
                For I As Integer = 0 To UpTable.Rows.Count - 1
                    If I = UpTable.Rows.Count - 1 Then CalPercent = 100 - (CalPercent * (UpTable.Rows.Count - 1))
                    UsaveObj.AddNew()
                    UsaveObj.Fields("Code") = "'" & Trim(Temp_Code) & "'"
                    ' sno numbers the partners from 1 in query order. p_clbal starts from the
                    ' account balance, and the other money columns start at 0.
                    UsaveObj.Fields("sno") = Val(I + 1)
                    UsaveObj.Fields("p_Name") = "'" & SqlText(LTrim(UpTable.Value(I, "A_Name") & "")) & "'"
                    UsaveObj.Fields("p_aid") = Val(UpTable.Value(I, "A_ID") & "")
                    UsaveObj.Fields("p_share") = Val(CalPercent)
                    UsaveObj.Fields("p_clbal") = Val(UpTable.Value(I, "A_BAl") & "")
                    UsaveObj.Fields("T_Type") = "'" & SqlText(Trim(UpTable.Value(I, "A_Type") & "")) & "'"
                    UsaveObj.Fields("p_credit") = "0"
                    UsaveObj.Fields("p_debit") = "0"
                    UsaveObj.Fields("P_REMUNERATION") = "0"
                    UsaveObj.Fields("P_INTEREST") = "0"
                    UsaveObj.Fields("P_Profit") = "0"
                    UsaveObj.Save(CnnSQL)
                Next
            End If
        End If
        UsaveObj = Nothing
        ' Rounded to two decimals through Format and Val, e.g. 1234.567 becomes 1234.57, so it can
        ' be compared with the stored p_profit sum.
        CurPl = Val(Format(CurPl, "###0.00"))
        ADiff = 0
        PL = 0
        tmpTable3 = New VallavexTable
        ACFlag = False
        UpTable.OpenTable("SELECT * from U_Capital where code='" & Trim(Temp_Code) & "'", CnnSQL)
        If UpTable.Rows.Count > 0 Then
            tmpTable3.OpenTable("SELECT sum(p_profit) as [PPP] from U_Capital where code='" & Trim(Temp_Code) & "'", CnnSQL)
            If tmpTable3.Rows.Count > 0 Then
                ' When the stored profits already add up to this profit, the existing split is
                ' kept for every row instead of being recomputed from p_share.
                If CurPl = Val(Format(tmpTable3.Value(0, "PPP"), "###0.00")) Then
                    ACFlag = True
                End If
            End If
            ' The arrays are rebuilt to exactly one slot per capital row, in the order the rows
            ' are read.
            ReDim arr_cap(0)
            ReDim arr_capPre(0)
            For J As Integer = 0 To UpTable.Rows.Count - 1
                ReDim Preserve arr_cap(J)
                ReDim Preserve arr_capPre(J)
                ' Balances are read before the update below, so arr_cap and arr_capPre hold the
                ' pre-profit figures.
                arr_cap(J) = GetBalances("A_Bal", Val(UpTable.Value(J, "P_aid") & ""), Trim(UpTable.Value(J, "T_Type") & ""), Prev, Temp_Account)
                arr_capPre(J) = GetBalances("A_pBal", Val(UpTable.Value(J, "P_aid") & ""), Trim(UpTable.Value(J, "T_Type")), Prev, Temp_Account)
                ' Every share but the last is rounded to two decimals, and the last row takes the
                ' remainder, so the parts add up to CurPl exactly. For example, 100.00 over three
                ' equal shares gives 33.33, 33.33 and 33.34.
                If J = UpTable.Rows.Count - 1 Then
                    PL = Val(CurPl) - Val(ADiff)
                Else
                    PL = Val(Format(((Val(CurPl) * Val(UpTable.Value(J, "p_share") & "")) / 100), "###0.00"))
                    ADiff = ADiff + PL
                End If
                ' ACFlag overrides both branches above, so the stored p_profit is written back
                ' unchanged.
                If ACFlag = True Then PL = Val(UpTable.Value(J, "p_profit") & "")
                ExecuteSQL("UPDATE U_Capital set p_profit=" & Format(Val(PL), "###0.00") & " where sno=" & Val(UpTable.Value(J, "sno") & "") & " and code='" & Trim(Temp_Code) & "'")
                ' The closing balance is rebuilt from the row as read before the loop: opening +
                ' remuneration + interest + credit - debit + this share.
                ExecuteSQL("UPDATE U_Capital set P_ClBal=" & Val(UpTable.Value(J, "p_opbal") & "") + Val(UpTable.Value(J, "P_REMUNERATION") & "") + Val(UpTable.Value(J, "P_INTEREST") & "") + Val(UpTable.Value(J, "P_credit") & "") - Val(UpTable.Value(J, "P_debit") & "") + Val(PL) & " where sno=" & Val(UpTable.Value(J, "sno") & "") & " and code='" & Trim(Temp_Code) & "'")

                ' In the SQL UPDATE the right-hand sides read the values the row had before this
                ' statement. A_BalPl and A_PBalPl therefore keep the pre-profit balances that
                ' UndoProcessPL puts back. A_BalPL_T is set to 1 here and back to 0 by
                ' UndoProcessPL.
                ExecuteSQL("UPDATE " & Temp_Account & " SET  A_Bal =" & Val(arr_cap(J)) + Val(PL) & " , A_pBal =" & Val(arr_capPre(J)) + Val(Prev_Profit) & ",A_BalPl=a_bal,A_PBalPl=a_pbal,A_BalPL_T=1 WHERE Code='" & Trim(Temp_Code) & "' AND A_Type='" & SqlText(Trim(UpTable.Value(J, "T_Type") & "")) & "' AND A_ID = " & Val(UpTable.Value(J, "p_aid") & "") & " ")

                If GlStatus = "Private Limited Company" Or GlStatus = "Public Limited Company" Then
                    ' For company statuses, when U_misc also names a TRANSFER_PY account different
                    ' from the TRANSFER account, that account's balance is added to the transfer
                    ' account and the TRANSFER_PY account is set to 0. Its earlier A_Bal is kept
                    ' in A_BalPL. This block runs once per capital row.
                    Transfer_Table.OpenTable("SELECT * FROM u_misc WHERE Code='" & Trim(Temp_Code) & "' AND T_Type='TRANSFER_PY'", CnnSQL)
                    If Transfer_Table.Rows.Count > 0 Then
                        Temp_transfer1 = Transfer_Table.Rows(0).Item("M_Id")
                        Temp_transfer2 = Transfer_Table.Rows(0).Item("M_F1")
                        If Temp_transfer1 <> Temp_TranID Or Temp_transfer2 <> Temp_TranType Then
                            tempsum = GetBalances("A_BAL", Temp_transfer1, Temp_transfer2, False, Temp_Account)
                            TempQuaretia = tempsum

                            tempPsum = GetBalances("A_BAL", Temp_TranID, Temp_TranType, False, Temp_Account)
                            ' The moved amount is negated when the two accounts differ in type.
                            ' For example, 800 on a Liabilities TRANSFER_PY added to an Assets
                            ' transfer account holding 200 gives -600.
                            If Temp_transfer2 <> Temp_TranType Then tempsum = tempsum * -1

                            ExecuteSQL("UPDATE " & Temp_Account & " SET  A_Bal =" & tempsum + tempPsum & ",A_BalPL_T=1 Where Code='" & Trim(Temp_Code) & "' AND A_Type='" & SqlText(Temp_TranType) & "' AND A_ID = " & Temp_TranID & " ")
                            ExecuteSQL("UPDATE " & Temp_Account & " SET  A_Bal =0, A_BalPL=a_bal,A_BalPL_T=1 Where Code='" & Trim(Temp_Code) & "' AND A_Type='" & SqlText(Temp_transfer2) & "' AND A_ID = " & Temp_transfer1 & " ")
                        End If
                    End If
                End If
            Next J
        End If
        UpTable = Nothing
    End Sub
    ''' <summary>
    ''' Builds the closing-stock block under the Income account with A_Id 1 from U_MDAGENERAL's
    ''' CLOSINGSTOCK rows. It adds a group row named Closing Stock after that account's last child,
    ''' plus one leaf per stock line, or one summed leaf when U_Setting's S_CL is set. A Closing
    ''' Stock group from an earlier run is deleted together with its leaves first. Nothing is done
    ''' without CLOSINGSTOCK rows or without the Income account.
    ''' </summary>
    Public Sub ProcessPL_ClosingAcc(Optional ByVal Prev As Boolean = False)
        Dim CS_Table As New VallavexTable
        Dim Temp_Code As String = GlCode
        If Prev = True Then
            Temp_Code = GlpCode
        End If
        Dim Catindex, catindex_pre As Double
        Dim A_Desc, A_ImportName As String
        CS_Table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
        If CS_Table.Rows.Count <= 0 Then
            CS_Table.Dispose()
            Exit Sub
        End If
        Dim CurClosing_table, tmptable3 As New VallavexTable
        Dim cstmpTable As New VallavexTable
        Dim cs_flag As Boolean = False
        cstmpTable.OpenTable("SELECT S_CL from U_Setting where code='" & Temp_Code & "'", CnnSQL)
        If cstmpTable.Rows.Count > 0 Then
            ' S_CL is read as a Boolean. With no U_Setting row it stays False, so each stock line
            ' gets its own leaf.
            cs_flag = cstmpTable.Value(0, "S_CL")
        End If
        cstmpTable.Dispose()
        Catindex = 0
        catindex_pre = 0
        A_Desc = ""
        A_ImportName = ""

        ' Worked keys: if the Income account's key is 3 and its children's highest order is 4,
        ' rMax is 5. The group then gets key 3.4 and order 5, and its leaves get 3.4.0, 3.4.1 and
        ' so on, with orders 1, 2 and onward.
        CS_Table.OpenTable("SELECT a_key from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and A_Id=1", CnnSQL)
        If CS_Table.Rows.Count > 0 Then
            Catindex = GetMax("A_ID", Temp_Account, "ACCOUNT", " and A_Type='Income' ")
            CurClosing_table.OpenTable("SELECT  IsNull(max(a_order)+1,1) As rMax from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'", CnnSQL)
            If CurClosing_table.Rows.Count > 0 Then
                catindex_pre = Val(CurClosing_table.Value(0, "rMax") & "")
            End If
            CurClosing_table.Clear()
            A_Desc = CS_Table.Value(0, "a_key").ToString.Trim & "." & (catindex_pre - 1)
            If Val(catindex_pre) = 0 Then
                Exit Sub
            End If
            ' An earlier Closing Stock group under the same parent is found by name, and its key
            ' is kept in A_ImportName so its leaves can be removed after the new group is written.
            tmptable3.OpenTable("SELECT a_key from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and a_name='Closing Stock' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'", CnnSQL)
            If tmptable3.Rows.Count > 0 Then
                A_ImportName = tmptable3.Value(0, "a_key").ToString.Trim
                ExecuteSQL("DELETE from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and a_name='Closing Stock' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'")
            End If
            tmptable3.Clear()
            ' The group row is written with A_Group 1 and zero balances. Its A_Exp is 0 when S_CL
            ' is set and 1 otherwise. The variable A_Desc carries the new key, which goes into the
            ' A_Key column.
            ExecuteSQL("INSERT INTO " & Temp_Account & "(code,T_type,A_Id,A_Name,A_pKey,A_Key,A_Path,A_Exp,A_Group,A_Desc,A_Bal,A_pBal,A_Deb,A_pDeb,A_Type,A_Order,A_ImportName,a_format,A_MERGE) values(" & "'" & Temp_Code & "'," & "'" & "ACCOUNT" & "'," & "" & Catindex & "," & "'" & "Closing Stock" & "'," & "'" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'," & "'" & SqlText(A_Desc) & "'," & "'" & "" & "'," & "" & IIf(cs_flag = True, "0", "1") & "," & "" & "1" & "," & "'" & "" & "'," & "" & "0" & "," & "" & "0" & "," & "" & "0" & "," & "" & "0" & "," & "'" & "Income" & "'," & "" & catindex_pre & "," & "'" & "" & "',0,0)")

            ' With S_CL set, one summed row labelled Closing Stock replaces the individual lines.
            If cs_flag = True Then
                CurClosing_table.OpenTable("SELECT sum(g_num3) as g_num3,sum(g_num4) as g_num4,'Closing Stock' as g_text1 FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
            Else
                CurClosing_table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
            End If
            If CurClosing_table.Rows.Count > 0 Then
                If A_ImportName.Trim <> "" Then
                    ' Removes the leaves of the earlier Closing Stock group, found through the key
                    ' kept in A_ImportName before that group was deleted.
                    ExecuteSQL("DELETE from " & Temp_Account & " where a_group=0 and code='" & Temp_Code & "' and a_type='Income' and a_pkey='" & SqlText(A_ImportName) & "'")
                End If
                For i As Integer = 0 To CurClosing_table.Rows.Count - 1
                    ' A fresh id is taken for each leaf because each insert raises the highest
                    ' Income A_ID.
                    Catindex = GetMax("A_ID", Temp_Account, "ACCOUNT", " and A_Type='Income'")
                    ' Each leaf takes g_text1 as its name, g_num3 as A_Bal and g_num4 as A_pBal,
                    ' with key A_Desc.i and order i + 1.
                    ExecuteSQL("INSERT INTO " & Temp_Account & "(code,T_type,A_Id,A_Name,A_pKey,A_Key,A_Path,A_Exp,A_Group,A_Desc,A_Bal,A_pBal,A_Deb,A_pDeb,A_Type,A_Order,A_ImportName,a_format,A_MERGE) values('" & Temp_Code & "','ACCOUNT'," & Catindex & ",'" & SqlText(Trim(CurClosing_table.Value(i, "g_text1") & "")) & "','" & SqlText(A_Desc) & "','" & SqlText(A_Desc & "." & i) & "','',0,0,''," & Val(CurClosing_table.Value(i, "g_num3") & "") & "," & Val(CurClosing_table.Value(i, "g_num4") & "") & ",0,0,'Income'," & i + 1 & ",'',0,0)")
                Next
            End If
        End If
        tmptable3.Dispose()
        CurClosing_table.Dispose()
        CS_Table.Dispose()

    End Sub
    ''' <summary>
    ''' Adds the closing-stock lines as leaves under the account named by U_misc's TRANSFER_CL row
    ''' (M_Id, with its type in M_F1) instead of under Income. Each leaf is tagged a_tempcode 'INV'
    ''' and written with A_Deb and A_pDeb set to 1. The tag lets earlier INV leaves under that
    ''' account be removed first, and lets UndoPL_ClosingAcc_Inv find them. Nothing is done without
    ''' CLOSINGSTOCK rows, a TRANSFER_CL row or the target account.
    ''' </summary>
    Public Sub ProcessPL_ClosingAcc_Inv(Optional ByVal Prev As Boolean = False)
        Dim CS_Table As New VallavexTable
        Dim Temp_Code As String = GlCode
        If Prev = True Then
            Temp_Code = GlpCode
        End If
        Dim Catindex, catindex_pre As Double
        Dim A_ImportName As String
        CS_Table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
        If CS_Table.Rows.Count <= 0 Then
            CS_Table.Dispose()
            Exit Sub
        End If
        Dim tmptable3, CurClosing_table As New VallavexTable
        Catindex = 0
        catindex_pre = 0
        A_ImportName = ""
        tmptable3.OpenTable("SELECT M_Id,M_F1 FROM u_misc WHERE Code ='" & Trim(Temp_Code) & "' AND T_Type='TRANSFER_CL' ", CnnSQL)
        If tmptable3.Rows.Count > 0 Then
            Dim i_type As String = Trim(tmptable3.Value(0, "M_F1") & "")
            CS_Table.OpenTable("SELECT a_key from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and A_Id=" & Val(tmptable3.Value(0, "M_Id") & "") & "", CnnSQL)
            If CS_Table.Rows.Count > 0 Then
                ' a_exp is set to 0 here and set back to 1 at the end only when exactly one stock
                ' line is added.
                ExecuteSQL("UPDATE " & Temp_Account & " set a_exp=0 where code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and A_Id=" & Val(tmptable3.Value(0, "M_Id") & "") & "")
                CurClosing_table.OpenTable("SELECT  IsNull(max(a_order)+1,1) As rMax from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'", CnnSQL)
                If CurClosing_table.Rows.Count > 0 Then
                    catindex_pre = Val(CurClosing_table.Value(0, "rMax") & "")
                End If
                CurClosing_table.Clear()
                A_ImportName = CS_Table.Value(0, "a_key").ToString.Trim
                If Val(catindex_pre) = 0 Then
                    Exit Sub
                End If

                CurClosing_table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
                If CurClosing_table.Rows.Count > 0 Then
                    ' pick closing stock object and its children
                    ExecuteSQL("DELETE from " & Temp_Account & " where a_tempcode = 'INV' and a_group=0 and code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and a_pkey='" & SqlText(A_ImportName) & "'")
                    For i As Integer = 0 To CurClosing_table.Rows.Count - 1
                        Catindex = GetMax("A_ID", Temp_Account, "ACCOUNT", " and A_Type='" & SqlText(i_type) & "'")
                        ' Leaves take consecutive keys and orders after the target's last child.
                        ' With key 1.2 and highest order 3, they become 1.2.3 with order 4, then
                        ' 1.2.4 with order 5, and so on.
                        ExecuteSQL("INSERT INTO " & Temp_Account & "(code,a_tempcode,T_type,A_Id,A_Name,A_pKey,A_Key,A_Path,A_Exp,A_Group,A_Desc,A_Bal,A_pBal,A_Deb,A_pDeb,A_Type,A_Order,A_ImportName,a_format,A_MERGE) values('" & Temp_Code & "','INV','ACCOUNT'," & Catindex & ",'" & SqlText(Trim(CurClosing_table.Value(i, "g_text1") & "")) & "','" & SqlText(A_ImportName) & "','" & SqlText(A_ImportName & "." & (catindex_pre - 1)) & "','',0,0,''," & Val(CurClosing_table.Value(i, "g_num3") & "") & "," & Val(CurClosing_table.Value(i, "g_num4") & "") & ",1,1,'" & SqlText(i_type) & "'," & catindex_pre & ",'',0,0)")
                        catindex_pre = catindex_pre + 1

                    Next
                    If CurClosing_table.Rows.Count = 1 Then
                        ExecuteSQL("UPDATE " & Temp_Account & " set a_exp=1 where code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and A_Id=" & Val(tmptable3.Value(0, "M_Id") & "") & "")
                    End If
                End If
            End If
        End If
        CS_Table.Dispose()
        CurClosing_table.Dispose()
        tmptable3.Dispose()

    End Sub
    ''' <summary>
    ''' Reverses ProcessPL: each capital row's account gets A_Bal and A_pBal back from A_BalPL and
    ''' A_PBalPl, which are then zeroed along with A_BalPl_T. It must follow a ProcessPL on the same
    ''' code, because the saved columns hold the pre-profit figures only until this runs. For
    ''' company statuses, a TRANSFER_PY account that differs from the TRANSFER account also gets its
    ''' A_Bal back from a_balpl.
    ''' </summary>
    Public Sub UndoProcessPL(ByVal arr_cap As Double(), ByVal arr_capPre As Double(), ByVal AType As String, Optional ByVal Prev As Boolean = False)
        Dim Transfer_Table, UpTable As New VallavexTable
        Dim Temp_Code As String = GlCode
        If Prev = True Then
            Temp_Code = GlpCode
        End If
        UpTable.OpenTable("SELECT * from U_Capital where code='" & Trim(Temp_Code) & "'", CnnSQL)
        If UpTable.Rows.Count > 0 Then
            For J As Integer = 0 To UpTable.Rows.Count - 1
                ExecuteSQL("UPDATE " & Temp_Account & " SET  A_Bal =A_BalPL, A_pBal =A_PBalPl, A_BalPl=" & 0 & ",A_pBalPl=" & 0 & ",A_BalPl_T=0 WHERE Code='" & Trim(Temp_Code) & "' AND A_Type='" & SqlText(Trim(UpTable.Value(J, "T_Type") & "")) & "' AND A_ID = " & Val(UpTable.Value(J, "p_aid") & "") & " ")
            Next
        End If
        UpTable = Nothing
        Dim Temp_TranID, Temp_transfer1 As Double
        Dim Temp_TranType, Temp_transfer2 As String
        Temp_TranID = 0
        Temp_TranType = ""
        Temp_transfer1 = 0
        Temp_transfer2 = ""
        If GlStatus = "Private Limited Company" Or GlStatus = "Public Limited Company" Then
            Transfer_Table.OpenTable("SELECT * FROM u_misc WHERE Code='" & Trim(Temp_Code) & "' AND T_Type='TRANSFER_PY'", CnnSQL)
            If Transfer_Table.Rows.Count > 0 Then
                Temp_TranID = Transfer_Table.Rows(0).Item("M_Id")
                Temp_TranType = Transfer_Table.Rows(0).Item("M_F1")
                Transfer_Table.OpenTable("SELECT * FROM u_misc WHERE Code='" & Trim(Temp_Code) & "' AND T_Type='TRANSFER'", CnnSQL)
                If Transfer_Table.Rows.Count > 0 Then
                    Temp_transfer1 = Transfer_Table.Rows(0).Item("M_Id")
                    Temp_transfer2 = Transfer_Table.Rows(0).Item("M_F1")
                End If
                ' The TRANSFER_PY account is restored only when it differs from the TRANSFER one,
                ' the same condition under which ProcessPL moved it.
                If Temp_TranID <> Temp_transfer1 Or Temp_TranType <> Temp_transfer2 Then
                    ExecuteSQL("UPDATE " & Temp_Account & " SET  A_Bal =a_balpl,A_BalPl=0 ,A_BalPl_T=0 Where Code='" & Trim(Temp_Code) & "' AND A_Type='" & SqlText(Temp_TranType) & "' AND A_ID = " & Temp_TranID & " ")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Removes what ProcessPL_ClosingAcc added under the Income account with A_Id 1: first the
    ''' Closing Stock group, then its leaves, found by the group's key. Nothing happens without
    ''' CLOSINGSTOCK rows or without such a group.
    ''' </summary>
    Public Sub UndoPL_ClosingAcc(Optional ByVal Prev As Boolean = False)
        Dim CS_Table As New VallavexTable
        Dim Temp_Code As String = GlCode
        If Prev = True Then
            Temp_Code = GlpCode
        End If
        Dim A_ImportName As String
        CS_Table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
        If CS_Table.Rows.Count <= 0 Then
            CS_Table.Dispose()
            Exit Sub
        End If
        Dim CurClosing_table As New VallavexTable
        A_ImportName = ""
        CS_Table.OpenTable("SELECT a_key from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and A_Id=1", CnnSQL)
        If CS_Table.Rows.Count > 0 Then
            CurClosing_table.OpenTable("SELECT a_key from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and a_name='Closing Stock' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'", CnnSQL)
            If CurClosing_table.Rows.Count > 0 Then
                A_ImportName = CurClosing_table.Value(0, "a_key").ToString.Trim
                ExecuteSQL("DELETE from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='Income' and a_name='Closing Stock' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "'")
                If A_ImportName.Trim <> "" Then
                    ExecuteSQL("DELETE from " & Temp_Account & " where a_group=0 and code='" & Temp_Code & "' and a_type='Income' and a_pkey='" & SqlText(A_ImportName) & "'")
                End If
            End If
            CurClosing_table.Clear()
        End If
        CS_Table.Dispose()

    End Sub
    ''' <summary>
    ''' Removes the INV-tagged leaves that ProcessPL_ClosingAcc_Inv added under the TRANSFER_CL
    ''' account, with one delete per CLOSINGSTOCK line matched by name. The target's a_exp is left
    ''' as it is.
    ''' </summary>
    Public Sub UndoPL_ClosingAcc_Inv(Optional ByVal Prev As Boolean = False)
        Dim CS_Table As New VallavexTable
        Dim Temp_Code As String = GlCode
        If Prev = True Then
            Temp_Code = GlpCode
        End If
        Dim A_ImportName, i_type As String
        CS_Table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
        If CS_Table.Rows.Count <= 0 Then
            CS_Table.Dispose()
            Exit Sub
        End If
        Dim CurClosing_table, tmptable3 As New VallavexTable
        A_ImportName = ""
        tmptable3.OpenTable("SELECT M_Id,M_F1 FROM u_misc WHERE Code ='" & Trim(Temp_Code) & "' AND T_Type='TRANSFER_CL' ", CnnSQL)
        If tmptable3.Rows.Count > 0 Then
            i_type = Trim(tmptable3.Value(0, "M_F1") & "")

            CS_Table.OpenTable("SELECT a_key from " & Temp_Account & " where code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and A_Id=" & Val(tmptable3.Value(0, "M_Id") & "") & "", CnnSQL)
            If CS_Table.Rows.Count > 0 Then

                CurClosing_table.OpenTable("SELECT * FROM U_MDAGENERAL WHERE Code='" & Trim(Temp_Code) & "' AND t_Type='CLOSINGSTOCK' order by G_TEXT1 ; ", CnnSQL)
                If CurClosing_table.Rows.Count > 0 Then
                    ' pick closing stock object and its children
                    For i As Integer = 0 To CurClosing_table.Rows.Count - 1
                        ' Each delete is limited to INV leaves under the target whose name equals
                        ' one current stock line, so INV leaves named after lines no longer
                        ' present stay.
                        ExecuteSQL("DELETE from " & Temp_Account & " where a_tempcode = 'INV' and a_group=0 and code='" & Temp_Code & "' and a_type='" & SqlText(i_type) & "' and a_pkey='" & SqlText(CS_Table.Value(0, "a_key").ToString.Trim) & "' and a_name='" & SqlText(CurClosing_table.Value(i, "G_TEXT1").ToString.Trim) & "'")
                    Next
                End If

            End If
        End If
        CS_Table.Dispose()
        CurClosing_table.Dispose()
        tmptable3.Dispose()
    End Sub
    ''' <summary>
    ''' Reads one column of the ACCOUNT row with the given A_ID and A_Type from table TName, under
    ''' GlpCode when Prev is True and GlCode otherwise. fldName and TName go into the SQL as
    ''' written. Only the first row is read, and no row or a non-numeric value gives 0.
    ''' </summary>
    Public Function GetBalances(ByVal fldName As String, ByVal AID As Double, ByVal AType As String, Optional ByVal Prev As Boolean = False, Optional ByVal TName As String = "U_Account") As Double
        Dim tmpTable As New VallavexTable
        If Prev = True Then
            tmpTable.OpenTable("SELECT " & fldName & " from " & TName & " where code='" & Trim(GlpCode) & "' and T_Type='ACCOUNT' and A_ID=" & Val(AID) & " and A_Type='" & SqlText(Trim(AType)) & "'", CnnSQL)
        Else
            tmpTable.OpenTable("SELECT " & fldName & " from " & TName & " where code='" & Trim(GlCode) & "' and T_Type='ACCOUNT' and A_ID=" & Val(AID) & " and A_Type='" & SqlText(Trim(AType)) & "'", CnnSQL)
        End If
        If tmpTable.Rows.Count > 0 Then
            GetBalances = Val(tmpTable.Value(0, fldName) & "")
        Else
            GetBalances = 0
        End If
    End Function

End Module
