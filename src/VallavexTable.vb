' Holds account-tree rows and ledger rows in one ODBC-loaded DataTable and edits the tree in
' memory. Each node's A_Key is a dotted path, and A_pKey is that path without its last segment.
' Delete, move, indent, outdent and paste all work by rewriting the key prefixes of a node's whole
' subtree and resetting A_Order. They also rely on TreeNode.Name being equal to A_Key. Sort()
' rebuilds the rows in A_type, A_pKey, A_Order order and drops rows marked deleted. The delete
' methods call it before renumbering siblings. NodeCopy stores the source that a later NodePaste
' on the same instance reads.
Imports System.Data.Odbc
Friend Class VallavexTable
    Inherits DataTable
    Dim dAdp As OdbcDataAdapter = New OdbcDataAdapter
    Private dSET As DataSet = New DataSet
    ''' <summary>
    ''' One command object is reused by every OpenTable call on this instance.
    ''' </summary>
    Dim dCom As OdbcCommand = New OdbcCommand
    Dim dReader As OdbcDataReader
    ''' <summary>
    ''' Copy buffer set by NodeCopy and read by NodePaste and AddRoW. An empty value makes NodePaste
    ''' do nothing.
    ''' </summary>
    Private sourceKey As String
    Private sourceType As String
    ''' <summary>
    ''' Direction for Shift: Right makes the node a child of its previous sibling, and Left makes it
    ''' a sibling of its parent.
    ''' </summary>
    Enum rShift
        Left = 1
        Right
    End Enum

    ''' <summary>
    ''' Direction for NodeReplace, which swaps a node with the sibling above (Up) or below (Down).
    ''' </summary>
    Enum rMove
        Up = 1
        Down
    End Enum

    ''' <summary>
    ''' Runs the query and replaces this table's rows with the result. If ExecuteReader throws,
    ''' Clear is never reached and the earlier rows stay.
    ''' </summary>
    Public Sub OpenTable(ByVal Qry As String, ByVal CNN As OdbcConnection)
        Dim errFund As Boolean = False
' The retry jumps back here with errFund already set, so there is at most one retry.
tryagain:
        dCom.CommandText = Qry
        dCom.Connection = CNN
        dCom.CommandTimeout = 360
        Try
            dReader = dCom.ExecuteReader
            ' Clear runs only after the reader opened. Load then fills the table from the reader
            ' and adds any columns the table does not have yet.
            Clear()
            Load(dReader)
            dReader.Close()
        Catch ex As Exception
            ' Only this exact driver message triggers a retry, after reopening the connection.
            ' Every other exception is caught and ignored.
            If Not errFund And ex.Message = "ERROR [HY000] [Microsoft][ODBC SQL Server Driver]Connection is busy with results for another hstmt" Then
                errFund = True
                CNN.Close()
                CNN.Open()
                GoTo tryagain
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the raw cell by column index, including DBNull and Boolean values.
    ''' </summary>
    Public Function Value(ByVal row As Integer, ByVal col As Integer) As Object
        Return Rows(row).Item(col)
    End Function

    ''' <summary>
    ''' Turns Booleans into 1 or 0 and any value whose text is empty (DBNull included) into "".
    ''' Other values come back unchanged. Callers can therefore compare cells to strings without
    ''' null checks.
    ''' </summary>
    Public Function Value(ByVal row As Integer, ByVal ColName As String) As Object
        If Rows(row).Item(ColName).GetType.Name = "Boolean" Then
            If Rows(row).Item(ColName) = "True" Then Return 1
            If Rows(row).Item(ColName) = False Then Return 0
        End If
        If Rows(row).Item(ColName).ToString = "" Then Return ""
        Return Rows(row).Item(ColName)
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a '...' SQL literal.
    ''' </summary>
    Private Function SqlText(ByVal text As String) As String
        Return Replace(text, "'", "''")
    End Function

    ''' <summary>
    ''' Renumbers the children of cKey in the database in alphabetical order of A_Name. Child i gets
    ''' key cKey.i and A_Order i+1, and each child's whole subtree is re-keyed with it. Only the
    ''' database is changed; this table's rows are not touched.
    ''' </summary>
    Public Sub SortAccount(ByVal cKey As String, ByVal AType As String)
        Dim sourceTable As New VallavexTable
        Dim sKey As String = ""
        Dim Check_Key As String = ""
        Dim Sup_Key As String = ""
        ' Children are read for the current code and type only, and every UPDATE below keeps the
        ' same filter.
        sourceTable.OpenTable("SELECT A_key,A_Id FROM U_Account WHERE  A_pKey = '" & SqlText(cKey) & "' AND rtrim(code)='" & SqlText(Trim(GlCode)) & "'  AND A_Type='" & SqlText(AType) & "'  ORDER BY A_Name", CnnSQL)
        Dim i As Integer
        If sourceTable.Rows.Count > 0 Then
            For i = 0 To sourceTable.Rows.Count - 1
                sKey = cKey & "." & i
                Check_Key = sourceTable.Rows(i)("A_Key")
                ' New keys are written with a "$" prefix so they cannot match a later child's LIKE
                ' test. Example: with R.1 Bank and R.0 Cash, R.1 becomes $R.0 first. The later
                ' 'R.0.%' match then finds only Cash's subtree, which becomes $R.1.
                ExecuteSQL("UPDATE U_Account SET  A_Key     =   replace(A_Key,'" & SqlText(Check_Key) & "','$" & SqlText(sKey) & "')  WHERE (A_key LIKE '" & SqlText(Check_Key) & ".%' or a_key = '" & SqlText(Check_Key) & "') AND rtrim(code)='" & SqlText(Trim(GlCode)) & "' AND A_Type='" & SqlText(AType) & "'")
                ExecuteSQL("UPDATE U_Account SET A_Order=" & (i + 1) & " WHERE A_Id =" & sourceTable.Rows(i)("A_Id") & " AND rtrim(code)='" & SqlText(Trim(GlCode)) & "' AND A_Type='" & SqlText(AType) & "'")
            Next
            ' Second pass: every parked "$" key has the marker removed and its A_pKey recomputed
            ' from the final key.
            sourceTable.OpenTable("SELECT A_Id, a_Key FROM U_Account WHERE A_Key LIKE '$%' AND rtrim(code)='" & SqlText(Trim(GlCode)) & "'  AND A_Type='" & SqlText(AType) & "'  ", CnnSQL)
            For i = 0 To sourceTable.Rows.Count - 1
                sKey = Replace(sourceTable.Rows(i)("A_Key"), "$", "")
                ExecuteSQL("UPDATE U_Account SET  A_pKey    =   '" & SqlText(A_PKey(sKey)) & "' ," & _
                           " A_Key     =   '" & SqlText(sKey) & "' " & _
                           " WHERE A_Id =" & sourceTable.Rows(i)("A_Id") & " AND rtrim(code)='" & SqlText(Trim(GlCode)) & "' AND A_Type='" & SqlText(AType) & "'")
            Next
        End If
        sourceTable.Dispose()
        sourceTable = Nothing
    End Sub

    ''' <summary>
    ''' Computes the maximum of rField over the rows of one type. No matching rows gives ""
    ''' (DBNull.ToString), and a Compute error gives "0". Both count as 0 under Val.
    ''' </summary>
    Public Function Max(ByVal rField As String, ByVal AType As String) As String
        Dim rMax As String
        Try
            rMax = Compute("Max(" & rField & ")", rField & " Is Not NULL AND A_Type='" & AType & "' ").ToString
        Catch ex As Exception
            rMax = "0"
        End Try
        Return rMax
    End Function

    ''' <summary>
    ''' Counts rows whose field matches CompareValue ignoring case and surrounding spaces. A_Type
    ''' must match after trimming, but its case must match exactly.
    ''' </summary>
    Public Function CountField(ByVal FieldName As String, ByVal CompareValue As String, ByVal AType As String) As Double
        Dim i As Integer = 0
        CountField = 0
        For i = 0 To Rows.Count - 1
            If UCase(Trim(CStr(Me.Value(i, FieldName)))) = UCase(Trim(CompareValue)) And Trim(CStr(Me.Value(i, "A_Type"))) = Trim(AType) Then
                CountField += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the index of the first row whose field equals CompareValue, compared trimmed and
    ''' case-insensitively.
    ''' </summary>
    Public Function Find(ByVal FieldName As String, ByVal CompareValue As String, ByVal rDataType As String) As Integer
        Dim i As Integer = 0

        For i = 0 To Rows.Count - 1
            ' A blank CompareValue always ends in -1: either a blank cell is hit here or the loop
            ' runs out.
            If UCase(Trim(CStr(Me.Value(i, FieldName)))) = "" And UCase(Trim(CompareValue)) = "" Then
                Return -1
            End If
            If UCase(Trim(CStr(Me.Value(i, FieldName)))) = UCase(Trim(CompareValue)) Then
                Return i
            End If
        Next
        ' After a completed For loop, i equals Rows.Count, so falling through the loop returns -1.
        If i = Rows.Count Then Return -1 'Item Not FOund
    End Function

    ''' <summary>
    ''' Linear search for the row with this exact key and type. Returns -1 if there is none.
    ''' </summary>
    Public Function Find(ByVal cKey As String, ByVal AType As String) As Integer
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            If Value(i, "A_Type") = AType And Value(i, "A_Key") = cKey Then Return i
        Next
        Return -1 'Item Not FOund
    End Function

    ''' <summary>
    ''' Returns the index of the first row with this key, whatever its type.
    ''' </summary>
    Public Function FindiTAX(ByVal cKey As String) As Integer
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            If Value(i, "A_Key") = cKey Then FindiTAX = i : Exit For
        Next
    End Function

    ''' <summary>
    ''' Returns the index of the first row whose ID and CmbName both match.
    ''' </summary>
    Public Function Find(ByVal CmbID As Double, ByVal CmbName As String) As Integer
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            If Value(i, "ID") = CmbID And Value(i, "CmbName") = CmbName Then Return i
        Next
    End Function

    ''' <summary>
    ''' Marks deleted every ledger row of one type that belongs to account rId. The following Sort
    ''' then removes those rows from the collection.
    ''' </summary>
    Public Sub DeleteRows(ByVal rId As Double, ByVal AType As String)
        Dim fl_Delete As Boolean = False
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            If i = Rows.Count Then Exit For
            If Trim(CStr(Rows(i).Item("T_type"))) = AType And Val(Rows(i).Item("L_AccId")) = rId Then
                ' Accepted first, a row added in this session is only marked deleted and keeps its
                ' index, as the other rows do.
                Rows(i).AcceptChanges() : Rows(i).Delete()
                fl_Delete = True
            End If
        Next
        ' Sort leaves out deleted rows because Select returns only current rows. The ledger comes
        ' back ordered by type, account and line.
        If fl_Delete Then Sort("T_Type,L_AccID,L_Id")
    End Sub

    ''' <summary>
    ''' Deletes the node CurrentKey (or its whole subtree when it is a group) for one type. Each
    ''' later sibling then moves up one slot, taking the key of the sibling before it.
    ''' </summary>
    Public Sub DeleteNode(ByVal CurrentKey As String, ByVal AType As String)
        Dim fl_Delete As Boolean = False
        Dim i As Integer
        Dim sKey As String = ""
        Dim Sup_Key As String = ""
        Dim Check_Key As String = ""
        Dim get_Order As Double = 0
        ' "R" is the root and is never deleted.
        If CurrentKey = "R" Then Exit Sub
        Sup_Key = CurrentKey
        For i = 0 To Val(Rows.Count) - 1
            If i = Val(Rows.Count) Then Exit For
            ' A row matches when its key is CurrentKey itself or starts with CurrentKey followed
            ' by a dot. The dot keeps R.1 from matching R.10.
            If Rows(i).Item("A_key") = CurrentKey And Rows(i).Item("A_Type") = Trim(AType) Then
                Check_Key = Rows(i).Item("A_key")
            ElseIf Mid(Rows(i).Item("A_key"), 1, Len(CurrentKey & ".")) = CurrentKey & "." And Rows(i).Item("A_Type") = Trim(AType) Then
                Check_Key = Mid(Rows(i).Item("A_key"), 1, Len(CurrentKey))
            End If
            If Rows(i).Item("A_Type") = Trim(AType) And CurrentKey = Check_Key Then
                If Rows(i).Item("A_key") = CurrentKey Then get_Order = CDbl(Rows(i).Item("A_order"))
                If fl_Delete = False Then
                    ' If the first matching row is not a group, only that row is deleted and the
                    ' scan stops.
                    If Rows(i).Item("a_group") = 0 Then Rows(i).Delete() : fl_Delete = True : Check_Key = "" : Exit For
                End If
                Rows(i).AcceptChanges() : Rows(i).Delete()
                fl_Delete = True
                ' Check_Key is reset after each deletion so the next row has to match on its own
                ' before it is deleted.
                Check_Key = ""
            End If
        Next
        ' Sort drops the deleted rows and orders siblings by A_Order, so the shifts below happen
        ' in sibling order.
        Sort()
        For i = 0 To Rows.Count - 1
            If i = Val(Rows.Count) Then Exit For
            ' Each later sibling under the same parent takes the previous key. Example: deleting
            ' R.1 from R.0 to R.3 renames R.2 to R.1, then R.3 to R.2, and lowers each A_Order by
            ' one.
            If Val(Rows(i).Item("A_Order")) > get_Order And Rows(i).Item("A_Type") = Trim(AType) And Trim(Rows(i).Item("A_pKey")) = Trim(A_PKey(Sup_Key)) Then
                sKey = CurrentKey
                CurrentKey = Rows(i).Item("A_key")
                ReplaceKey(CurrentKey, sKey, AType)
            End If
        Next
        Sort()
    End Sub

    ''' <summary>
    ''' Like DeleteNode, but deletes only rows whose A_Name equals Name, and it always marks rows
    ''' deleted instead of stopping at a non-group row.
    ''' </summary>
    Public Sub DeleteNode_2(ByVal CurrentKey As String, ByVal AType As String, ByVal Name As String)
        Dim i As Integer
        Dim sKey As String = ""
        Dim Sup_Key As String = ""
        Dim Check_Key As String = ""
        Dim get_Order As Double = 0
        If CurrentKey = "R" Then Exit Sub
        Sup_Key = CurrentKey
        For i = 0 To Rows.Count - 1
            ' This prefix has no trailing dot, so it matches any key that begins with CurrentKey's
            ' characters.
            Check_Key = Mid(Rows(i).Item("A_key"), 1, Len(CurrentKey))
            If Rows(i).Item("A_Type") = Trim(AType) And CurrentKey = Check_Key And Rows(i).Item("A_Name") = Trim(Name) Then
                If Rows(i).Item("A_key") = CurrentKey Then get_Order = CDbl(Rows(i).Item("A_order"))
                Rows(i).AcceptChanges() : Rows(i).Delete()
            End If
        Next
        Sort()
        For i = 0 To Rows.Count - 1
            If Val(Rows(i).Item("A_Order")) > get_Order And Rows(i).Item("A_Type") = Trim(AType) And Trim(Rows(i).Item("A_pKey")) = Trim(A_PKey(Sup_Key)) Then
                sKey = CurrentKey
                CurrentKey = Rows(i).Item("A_key")
                ReplaceKey(CurrentKey, sKey, AType)
            End If
        Next
        Sort()
    End Sub

    ''' <summary>
    ''' Re-keys the subtree of CurrentKey to newKey within one type and recomputes each A_pKey.
    ''' Example: R.2.0 becomes R.1.0 with parent R.1.
    ''' </summary>
    Private Sub ReplaceKey(ByVal CurrentKey As String, ByVal newKey As String, ByVal AType As String)
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            If (Trim(CurrentKey & ".") = Mid(Trim(Rows(i).Item("a_key")), 1, Len(CurrentKey & ".")) Or Trim(CurrentKey) = Trim(Rows(i).Item("A_key"))) And Rows(i).Item("A_type") = AType Then
                With Rows(i)
                    .BeginEdit()
                    .Item("A_Key") = Replace(.Item("A_Key"), CurrentKey, newKey)
                    .Item("A_pKey") = A_PKey(Trim(CStr(.Item("A_Key"))))
                    ' Only the subtree's top row has a key equal to newKey. Its A_Order drops by
                    ' one because the callers move nodes up one slot.
                    If newKey = Trim(.Item("A_Key")) Then
                        .Item("A_Order") = Val(.Item("A_Order")) - 1
                    End If
                    .EndEdit()
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swaps a node with its neighbour sibling by exchanging the keys of both subtrees and swapping
    ''' their A_Order values. The moved node is then marked FOCUS. The root and an edge node at the
    ''' end it would leave are left alone.
    ''' </summary>
    Public Sub NodeReplace(ByRef rNode As TreeNode, ByVal e As VallavexTable.rMove, ByVal AType As String)
        Dim i As Integer
        Dim NewKey As String
        Dim Order_First As Double
        Dim FocusIndexNext As Integer
        Dim FocusIndexPRev As Integer
        Dim Order_NExt As Double = 0
        Dim Key_Next As String = ""
        Dim Key_Prev As String = ""
        If rNode.Name = "R" Then Exit Sub
        If e = rMove.Down Then
            If rNode.Name = rNode.Parent.LastNode.Name Then Exit Sub
            Key_Next = rNode.NextNode.Name
            Key_Prev = rNode.Name
        ElseIf e = VallavexTable.rMove.Up Then
            If rNode.Name = rNode.Parent.FirstNode.Name Then Exit Sub
            Key_Next = rNode.PrevNode.Name
            Key_Prev = rNode.Name
        End If
        ' Pass 1 parks the neighbour's subtree under a "$" prefix. Without it, pass 2 would create
        ' keys identical to the neighbour's. The pass also records the neighbour's order and row
        ' index.
        For i = 0 To Rows.Count - 1
            If Value(i, "A_Type") = AType And (Mid(Value(i, "A_Key"), 1, Len(Key_Next) + 1) = Key_Next & "." Or Value(i, "A_Key") = Key_Next) Then
                If Rows(i).Item("A_Key") = Key_Next Then
                    Order_NExt = CDbl(Rows(i).Item("A_Order"))
                    FocusIndexNext = i
                End If
                Rows(i).BeginEdit()
                Rows(i).Item("A_Key") = "$" & Rows(i).Item("A_Key")
                Rows(i).EndEdit()
            End If
        Next
        ' Pass 2 re-keys the moving subtree by putting Key_Next in front of the suffix that
        ' follows Key_Prev.
        For i = 0 To Rows.Count - 1
            If Value(i, "A_Type") = AType And (Mid(Value(i, "A_Key"), 1, Len(Key_Prev) + 1) = Key_Prev & "." Or Value(i, "A_Key") = Key_Prev) Then
                Rows(i).BeginEdit()
                If Rows(i).Item("A_Key") = Key_Prev Then
                    Order_First = CDbl(Rows(i).Item("A_Order"))
                    FocusIndexPRev = i
                End If
                ' Example moving R.0.2 up: Mid("R.0.2.5", 6) is ".5", so the key becomes R.0.1.5.
                NewKey = Key_Next & Mid(Rows(i).Item("A_Key"), Len(Key_Prev) + 1)
                Rows(i).Item("A_Key") = NewKey
                Rows(i).Item("A_pKey") = A_PKey(NewKey)
                Rows(i).EndEdit()
            End If
        Next
        ' Pass 3 strips "$" and Key_Next (Len+2 characters) and puts Key_Prev in front. Example:
        ' $R.0.1.3 becomes R.0.2.3.
        For i = 0 To Rows.Count - 1
            If Value(i, "A_Type") = AType And (Mid(Value(i, "A_Key"), 1, Len(Key_Next) + 2) = Trim("$" & Key_Next) & "." Or Value(i, "A_Key") = Trim("$" & Key_Next)) Then
                Rows(i).BeginEdit()
                NewKey = Key_Prev & Mid(Rows(i).Item("A_Key"), Len(Key_Next) + 2)
                Rows(i).Item("A_Key") = NewKey
                Rows(i).Item("A_pKey") = A_PKey(NewKey)
                Rows(i).EndEdit()
            End If
        Next
        ' Clearing focus first leaves the moved node as the only row marked FOCUS. The two A_Order
        ' values are then exchanged.
        FocusBalnk()
        Rows(FocusIndexPRev).BeginEdit()
        Rows(FocusIndexPRev).Item("A_Order") = (Order_NExt)
        Rows(FocusIndexPRev).Item("A_Focus") = "FOCUS"
        Rows(FocusIndexPRev).EndEdit()
        Rows(FocusIndexNext).BeginEdit()
        Rows(FocusIndexNext).Item("A_Order") = (Order_First)
        Rows(FocusIndexNext).EndEdit()
    End Sub

    ''' <summary>
    ''' Blanks A_Focus on every row, including rows of other types.
    ''' </summary>
    Public Sub FocusBalnk()
        Dim i As Integer
        For i = 0 To Rows.Count - 1
            Rows(i).BeginEdit()
            Rows(i).Item("A_Focus") = ""
            Rows(i).EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' Records what to paste. NodePaste reads these values later on the same instance.
    ''' </summary>
    Public Sub NodeCopy(ByVal Source_Key As String, ByVal aType As String)
        sourceKey = Source_Key
        sourceType = aType
    End Sub

    ''' <summary>
    ''' Appends copies of the stored source subtree as the new last child of TargetNode, under type
    ''' aType. Ledger lines of non-group accounts are copied into rsLedger.
    ''' </summary>
    Public Sub NodePaste(ByVal TargetNode As TreeNode, ByVal aType As String, ByRef rsLedger As VallavexTable, Optional ByVal rMerge As Boolean = False)
        Dim NewKey As String
        Dim Key_last As String = ""
        Dim PKey As String
        Dim Fl_copy As Boolean = True
        If sourceKey = "" Or sourceType = "" Then Exit Sub
        Dim i As Integer
        Dim Order As Double
        ' The loop bound is fixed at the start, so rows appended by AddRoW during the loop are not
        ' scanned again.
        For i = 0 To Rows.Count - 1
            If (Trim(Rows(i).Item("A_Key") & "") = sourceKey Or Mid(Trim(Rows(i).Item("A_Key") & ""), 1, Len(sourceKey & ".")) = sourceKey & ".") And Trim(Rows(i).Item("A_Type")) = sourceType Then
                ' The first matching row in table order becomes the new child. Example: with
                ' target R.0 holding 3 children, it gets key R.0.3 and A_Order 4.
                If Fl_copy = True Then
                    Fl_copy = False
                    PKey = TargetNode.Name
                    NewKey = TargetNode.Name & "." & Val(TargetNode.GetNodeCount(False))
                    Key_last = NewKey
                    Order = TargetNode.Nodes.Count + 1
                Else
                    ' Later rows swap the source prefix for the new key and keep their own
                    ' A_Order. Example: R.2.1 becomes R.0.3.1.
                    PKey = Replace(Rows(i).Item("A_pKey"), sourceKey, Key_last)
                    NewKey = Replace(Rows(i).Item("A_Key"), sourceKey, Key_last)
                    Order = Val(Value(i, "A_Order"))
                End If
                ' Once any copied row has A_Merge set, rMerge stays True for all remaining rows.
                If Not rMerge And Not IsDBNull(Value(i, "A_Merge")) Then rMerge = CType(Value(i, "A_Merge"), Boolean)
                AddRoW(i, Order, PKey, NewKey, aType, rsLedger, rMerge)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one account row that copies the source row at index row, with new keys, order, type
    ''' and a new A_Id, and appends it to this table.
    ''' </summary>
    Private Sub AddRoW(ByVal row As Integer, ByVal rOrder As Double, ByVal pKey As String, ByVal cKey As String, ByVal aType As String, ByRef rsLedger As VallavexTable, Optional ByVal rMerge As Boolean = False)
        Dim newAccRow As DataRow = NewRow()
        newAccRow.Item("Code") = GlCode
        newAccRow.Item("T_Type") = "ACCOUNT"
        newAccRow.Item("A_Type") = aType
        newAccRow.Item("A_Order") = rOrder
        newAccRow.Item("A_pKey") = pKey
        newAccRow.Item("A_Key") = cKey
        ' The Id is recomputed on each call, and each new row is added before the next call, so
        ' pasted Ids keep rising. Example: no rows of the type gives 0+1 = 1.
        newAccRow.Item("A_Id") = Val(Max("A_id", aType)) + 1
        newAccRow.Item("A_Name") = Me.Rows(row).Item("A_Name")
        newAccRow.Item("A_Path") = ""
        newAccRow.Item("A_Exp") = True
        newAccRow.Item("A_Group") = Me.Rows(row).Item("A_Group")
        newAccRow.Item("A_Desc") = Me.Rows(row).Item("A_Desc")
        ' When the target type is on the other side of the source row's debit/credit flag, both
        ' balances are negated and the flag is flipped. Example: a 500 credit pasted into Assets
        ' becomes -500 with A_Deb True.
        If (aType = "Assets" Or aType = "Expenditure") And Me.Rows(row).Item("A_Deb") = False Then
            newAccRow.Item("A_Bal") = ValR(Me.Rows(row).Item("A_Bal") & "") * -1
            newAccRow.Item("A_pBal") = ValR(Me.Rows(row).Item("A_pBal") & "") * -1
            newAccRow.Item("A_Deb") = True
            newAccRow.Item("A_pDeb") = True
        ElseIf (aType = "Liabilities" Or aType = "Income") And Me.Rows(row).Item("A_Deb") = True Then
            newAccRow.Item("A_Bal") = ValR(Me.Rows(row).Item("A_Bal") & "") * -1
            newAccRow.Item("A_pBal") = ValR(Me.Rows(row).Item("A_pBal") & "") * -1
            newAccRow.Item("A_Deb") = False
            newAccRow.Item("A_pDeb") = False
        Else
            newAccRow.Item("A_Bal") = ValR(Me.Rows(row).Item("A_Bal") & "")
            newAccRow.Item("A_pBal") = ValR(Me.Rows(row).Item("A_pBal") & "")
            newAccRow.Item("A_Deb") = Me.Rows(row).Item("A_Deb")
            newAccRow.Item("A_pDeb") = Me.Rows(row).Item("A_Deb")
        End If

        newAccRow.Item("A_ImportName") = Me.Rows(row).Item("A_ImportName")
        newAccRow.Item("A_Tempcode") = Me.Rows(row).Item("A_Tempcode")
        ' Non-group rows get A_Tempcode "SD" or "" depending on SundryMoveFlag. Group rows keep
        ' the source value.
        If SundryMoveFlag And Val(Me.Rows(row).Item("A_Group")) = 0 Then
            newAccRow.Item("A_Tempcode") = "SD"
        ElseIf Not SundryMoveFlag And Val(Me.Rows(row).Item("A_Group")) = 0 Then
            newAccRow.Item("A_Tempcode") = ""
        End If
        If rMerge Then newAccRow.Item("A_Merge") = rMerge
        Rows.Add(newAccRow)
        ' Ledger lines are looked up under sourceType, the type stored by NodeCopy.
        If Me.Rows(row).Item("A_Group") = False Then Add_Ledger(rsLedger, Val(Me.Rows(row).Item("A_Id")), sourceType, Val(newAccRow.Item("A_Id")), aType)
    End Sub

    ''' <summary>
    ''' Appends to rsLedger a copy of each ledger line of the old account, re-pointed to the new
    ''' type and account Id.
    ''' </summary>
    Private Sub Add_Ledger(ByRef rsLedger As VallavexTable, ByVal OldId As Double, ByVal oldType As String, ByVal newId As Double, ByVal newType As String)
        Dim i As Integer
        Dim c As Double = 0
        Dim NewRow As DataRow
        For i = 0 To rsLedger.Rows.Count - 1
            If Trim(rsLedger.Rows(i).Item("T_Type")) = oldType And Val(rsLedger.Rows(i).Item("L_AccId")) = OldId Then
                c += 1
                NewRow = rsLedger.NewRow
                NewRow.Item("T_Type") = newType
                NewRow.Item("L_AccId") = newId
                ' Copies are numbered 1, 2, 3 in scan order and do not keep the old L_Id.
                NewRow.Item("L_Id") = Val(c)
                NewRow.Item("Code") = rsLedger.Rows(i).Item("Code")
                NewRow.Item("L_Particular") = rsLedger.Rows(i).Item("L_Particular")
                NewRow.Item("L_Dr") = rsLedger.Rows(i).Item("L_Dr")
                NewRow.Item("L_Cr") = rsLedger.Rows(i).Item("L_Cr")
                rsLedger.Rows.Add(NewRow)
                NewRow = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swaps every column value except column 0 between two rows, so each row keeps its own first
    ''' column.
    ''' </summary>
    Private Sub SwapRow(ByVal Tro As Integer, ByVal Sro As Integer)
        Dim ColIndex As Integer
        Dim temp As Object = Nothing
        For ColIndex = 1 To Columns.Count - 1
            With Rows(Sro)
                .BeginEdit()
                temp = .Item(ColIndex)
                .Item(ColIndex) = Rows(Tro).Item(ColIndex)
                .EndEdit()
            End With
            With Rows(Tro)
                .BeginEdit()
                .Item(ColIndex) = temp
                .EndEdit()
            End With
        Next
    End Sub

    ''' <summary>
    ''' Indents (Right) or outdents (Left) a node by re-keying its subtree. It uses the TreeNode
    ''' positions from before the change, and the tree itself is not modified here.
    ''' </summary>
    Public Sub Shift(ByVal rNode As TreeNode, ByVal e As VallavexTable.rShift, ByVal AType As String)
        Dim i As Integer
        Dim NewKey As String
        Dim ReplaceFrom As String
        Dim ReplaceTo As String
        FocusBalnk()
        If rNode.Name = "R" Then Exit Sub
        ReplaceFrom = ""
        ReplaceTo = ""
        ' Right: the node becomes the last child of its previous sibling. The first child has no
        ' previous sibling, so it cannot move right.
        If e = rShift.Right Then
            If rNode.Name = rNode.Parent.FirstNode.Name Then Exit Sub
            For i = 0 To Rows.Count - 1
                If Value(i, "A_Type") = AType And (Mid(Value(i, "A_Key"), 1, Len(rNode.Name & ".")) = rNode.Name & "." Or Value(i, "A_Key") = rNode.Name) Then
                    ' New key = previous sibling + "." + its current child count. Example:
                    ' indenting R.0.1 when R.0.0 has two children gives R.0.0.2 with A_Order 3.
                    ReplaceFrom = rNode.PrevNode.Name & "." & rNode.PrevNode.Nodes.Count
                    Rows(i).BeginEdit()
                    If Value(i, "A_Key") = rNode.Name Then
                        Rows(i).Item("A_Order") = rNode.PrevNode.Nodes.Count + 1
                        Rows(i).Item("A_Focus") = "FOCUS"
                    End If
                    NewKey = Replace(Rows(i).Item("A_Key"), rNode.Name, ReplaceFrom)
                    Rows(i).Item("A_Key") = NewKey
                    Rows(i).Item("A_pKey") = A_PKey(NewKey)
                    Rows(i).EndEdit()
                End If
            Next
            ' Later siblings move up one slot in ascending order, and each fills the key freed
            ' just before it. Example: R.0.2 becomes R.0.1 with order 2.
            If Not rNode.Parent.LastNode.Name = rNode.Name Then
                For i = rNode.NextNode.Index To rNode.Parent.Nodes.Count - 1
                    ReplaceFrom = rNode.Parent.Nodes(i).Name
                    ReplaceTo = rNode.Parent.Name & "." & (i - 1)
                    For ii As Integer = 0 To Rows.Count - 1
                        If Value(ii, "A_Type") = AType And (ReplaceFrom & "." = Mid(Rows(ii).Item("A_key"), 1, Len(ReplaceFrom & ".")) Or ReplaceFrom = Rows(ii).Item("A_key")) Then
                            Rows(ii).BeginEdit()
                            If ReplaceFrom = Rows(ii).Item("A_key") Then Rows(ii).Item("A_Order") = i
                            NewKey = Replace(Rows(ii).Item("A_key"), ReplaceFrom, ReplaceTo)
                            Rows(ii).Item("A_key") = NewKey
                            Rows(ii).Item("A_pKey") = A_PKey(NewKey)
                            Rows(ii).EndEdit()
                        End If
                    Next
                Next
            End If
        ElseIf e = rShift.Left Then
            ' Left: children of the root cannot move further out.
            If rNode.Parent.Name = "R" Then Exit Sub
            If Not rNode.Parent.Parent.LastNode.Name = rNode.Parent.Name Then
                ' Siblings after the parent move down one slot, starting from the last, so no key
                ' collides. Example: R.3 becomes R.4, then R.2 becomes R.3.
                For i = rNode.Parent.Parent.Nodes.Count - 1 To rNode.Parent.NextNode.Index Step -1
                    ReplaceFrom = rNode.Parent.Parent.Nodes(i).Name
                    ReplaceTo = rNode.Parent.Parent.Name & "." & (i + 1)
                    For ii As Integer = 0 To Rows.Count - 1
                        If Value(ii, "A_Type") = AType And (ReplaceFrom & "." = Mid(Rows(ii).Item("A_key"), 1, Len(ReplaceFrom & ".")) Or ReplaceFrom = Rows(ii).Item("A_key")) Then
                            Rows(ii).BeginEdit()
                            If ReplaceFrom = Rows(ii).Item("A_key") Then Rows(ii).Item("A_Order") = i + 2
                            NewKey = Replace(Rows(ii).Item("A_key"), ReplaceFrom, ReplaceTo)
                            Rows(ii).Item("A_key") = NewKey
                            Rows(ii).Item("A_pKey") = A_PKey(NewKey)
                            Rows(ii).EndEdit()
                        End If
                    Next
                Next
            End If
            ' The node takes the slot freed right after its parent. Example: R.1.4 under R.1
            ' becomes R.2 with A_Order 3.
            ReplaceFrom = rNode.Name
            ReplaceTo = rNode.Parent.Parent.Name & "." & (rNode.Parent.Index + 1)
            For i = 0 To Rows.Count - 1
                If Value(i, "A_Type") = AType And (ReplaceFrom & "." = Mid(Rows(i).Item("A_key"), 1, Len(ReplaceFrom & ".")) Or ReplaceFrom = Rows(i).Item("A_key")) Then
                    Rows(i).BeginEdit()
                    If ReplaceFrom = Rows(i).Item("A_key") Then
                        Rows(i).Item("A_Order") = rNode.Parent.Index + 2
                        Rows(i).Item("A_Focus") = "FOCUS"
                    End If
                    NewKey = Replace(Rows(i).Item("A_key"), ReplaceFrom, ReplaceTo)
                    Rows(i).Item("A_key") = NewKey
                    Rows(i).Item("A_pKey") = A_PKey(NewKey)
                    Rows(i).EndEdit()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the key up to its last dot. Example: "R.0.12" gives "R.0". A key with no dot gives
    ''' "".
    ''' </summary>
    Public Function A_PKey(ByVal cKey As String) As String
        Dim i As Integer
        Dim Last_NoDot As Integer = 0
        For i = 0 To cKey.Length - 1
            If cKey(i) = "." Then Last_NoDot = i
        Next
        Return Mid(cKey, 1, Last_NoDot)
    End Function

    ''' <summary>
    ''' Rebuilds the table with only current rows whose Id is not null, in OrderFields order.
    ''' ImportRow keeps each row's state.
    ''' </summary>
    Public Sub Sort(ByVal OrderFields As String)
        Dim rRows() As DataRow
        Dim sourceTable As New DataTable
        sourceTable = Copy()
        Clear()
        rRows = sourceTable.Select("Id Is NOT NULL", OrderFields)
        Dim i As Integer
        For i = 0 To rRows.Length - 1
            ImportRow(rRows(i))
        Next
        sourceTable.Dispose()
    End Sub

    ''' <summary>
    ''' Same rebuild, ordered by A_type, A_pKey and A_Order. Rows marked deleted or lacking A_Id are
    ''' dropped.
    ''' </summary>
    Public Sub Sort()
        Dim rRows() As DataRow
        Dim sourceTable As New DataTable
        sourceTable = Copy()
        Clear()
        rRows = sourceTable.Select("A_Id Is NOT NULL", " A_type,A_pKey,A_Order")
        Dim i As Integer
        For i = 0 To rRows.Length - 1
            ImportRow(rRows(i))
        Next
        sourceTable.Dispose()
    End Sub

    ''' <summary>
    ''' Stores a tree node's expanded state in A_Exp, matched on A_key. With flagNew it uses A_ExpN,
    ''' matched on A_keyN. Only the first match is updated.
    ''' </summary>
    Public Sub TreeNodeUpdate(ByVal rExpand As Boolean, ByVal rName As String, _
    ByVal AType As String, Optional ByVal flagNew As Boolean = False)
        Dim i As Integer
        If rName = "R" Then Exit Sub
        For i = 0 To Rows.Count - 1
            If Value(i, "A_Type") = AType Then
                If flagNew = False Then
                    If Rows(i).Item("A_key") = rName Then
                        Rows(i).BeginEdit()
                        Rows(i).Item("A_Exp") = rExpand
                        Rows(i).EndEdit()
                        Exit Sub
                    End If
                Else
                    If Rows(i).Item("A_keyN") = rName Then
                        Rows(i).BeginEdit()
                        Rows(i).Item("A_ExpN") = rExpand
                        Rows(i).EndEdit()
                        Exit Sub
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub InitializeComponent()
        CType(Me, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, ComponentModel.ISupportInitialize).EndInit()
    End Sub


End Class
