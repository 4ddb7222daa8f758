''' <summary>
''' Builds a list of schedule rows from the account table named by TName. Rows of M_Vertical_Form
''' pick the top schedule accounts, and the balance sums under each decide whether it appears.
''' Qualifying sub-group accounts are then copied into rTemp with running S- numbers and letters.
''' Fill_Schedule walks the BAL vertical and then PL; Fill_Schedule_HBAL walks only HBAL, and also
''' handles vertical rows without a template code by matching v_Name to the account type. Both share
''' the count variable for numbering, but only the HBAL variant resets it to 1. Get_SchBalnk is the
''' fallback test when both sums are zero.
''' </summary>
Friend Class VallavexSchedule

    ''' <summary>
    ''' Rebuilds rTemp with one row per qualifying sub-schedule. FormingQry is spliced as-is after
    ''' the other WHERE conditions, and before ORDER BY where there is one, so it must be empty or a
    ''' fragment that continues the clause, for example one starting with AND. BlankAC_Flg "WOPY"
    ''' additionally drops rows whose only nonzero figure is the previous balance.
    ''' </summary>
    Public Sub Fill_Schedule(ByRef rTemp As VallavexTable, ByVal FormingQry As String, Optional ByVal BlankAC_Flg As String = "", Optional ByVal TName As String = "U_Account")

        Dim j As Integer
        Dim MSum As Double
        Dim MSumPB As Double
        Dim myRow As DataRow
        Dim SchIsBlank As Boolean
        Dim Col_Key As String = ""
        Dim i As Integer
        Dim UpVertical As String
        Dim SDID As Double
        rTemp.Clear()
        ' If adding a column throws, for example when rTemp already carries these columns from an
        ' earlier call, the exception is swallowed and filling goes on.
        Try
            rTemp.Columns.Add("ID", Type.GetType("System.Double"))
            rTemp.Columns.Add("A_ID", Type.GetType("System.Double"))
            rTemp.Columns.Add("A_Name", Type.GetType("System.String"))
            rTemp.Columns.Add("A_Type", Type.GetType("System.String"))
            rTemp.Columns.Add("A_Key", Type.GetType("System.String"))
            rTemp.Columns.Add("A_pKey", Type.GetType("System.String"))
            rTemp.Columns.Add("S_Num", Type.GetType("System.String"))
            rTemp.Columns.Add("S_Alpha", Type.GetType("System.String"))
        Catch ex As Exception
        End Try
        Dim RAccName As New VallavexTable
        Dim Rst_Sch As New VallavexTable
        Dim Rst_NSch As New VallavexTable
        Dim Rst_Item As New VallavexTable
        i = 0 : j = 0
        MSum = 0 : MSumPB = 0
        UpVertical = "BAL"
        SchIsBlank = False
        Call GetSD_ID(SDID) ' ..Schedule Heading ID is fetched i.e. Flection point of Loopings

        Do While True

            If Trim(UpVertical) = "BAL" Then  ' 'bal
                ' For the BAL pass GlVertType is appended to the type, so with GlVertType "X" the
                ' filter is v_type='BALX'; the PL pass uses the bare type. Rows come in v_id
                ' order, which fixes the order of the output rows and of their S- numbers.
                RAccName.OpenTable("SELECT * FROM M_Vertical_Form WHERE rtrim(v_type)='" & Trim(UpVertical) & GlVertType & "' AND v_name IS NOT NULL ORDER BY v_id ", CnnSQL)
            Else 'pl
                RAccName.OpenTable("SELECT * FROM M_Vertical_Form WHERE rtrim(v_type)='" & Trim(UpVertical) & "' AND v_name IS NOT NULL ORDER BY v_id ", CnnSQL)
            End If
            For i = 0 To RAccName.Rows.Count - 1

                ' Only vertical rows carrying a template code are used; appending "" turns a
                ' DBNull into an empty string, so null and blank codes are both skipped.
                If RAccName.Rows(i)("v_TempCode") & "" <> "" Then
                    'Schedule Name Searching in A/c Name
                    Rst_Sch.OpenTable("SELECT a_name,A_key,A_type FROM " & TName & " WHERE rtrim(Code)='" & Trim(GlCode) & "' AND  A_name IS NOT NULL AND A_tempCode='" & Trim(RAccName.Rows(i)("v_TempCode") & "") & "' " & FormingQry & " ", CnnSQL)
                    ' Only the first matching account serves as the schedule head, even if several
                    ' share the template code; with no match the vertical row contributes nothing.
                    If Rst_Sch.Rows.Count > 0 Then
                        ' Sums current balances (A_bal) of leaf accounts (A_group=0) of the head's
                        ' type whose key starts with the head's key, so head key "01.02" also
                        ' takes in "01.02.05"; the next call does the same for A_pbal.
                        MSum = SUM(Trim(Rst_Sch.Rows(0)("A_Type")), "SELECT sum(A_bal) As rSum FROM " & TName & " WHERE A_group=0 " & " AND A_Key Like '" & Rst_Sch.Rows(0)("A_Key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "' AND A_Type='" & Trim(Rst_Sch.Rows(0)("A_Type")) & "' " & FormingQry & " ")
                        MSumPB = SUM(Trim(Rst_Sch.Rows(0)("A_Type")), "SELECT sum(A_pbal) As rSum FROM " & TName & " WHERE A_Group=0" & " AND A_Key Like '" & Rst_Sch.Rows(0)("A_Key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_Sch.Rows(0)("A_Type")) & "' " & FormingQry & " ")
                        SchIsBlank = False
                        ' When both sums are zero, Get_SchBalnk decides whether the schedule is
                        ' still shown by looking for any nonzero balance under the head key.
                        If Val(MSum) = 0 And Val(MSumPB) = 0 Then
                            SchIsBlank = Get_SchBalnk(Rst_Sch.Rows(0)("A_Key"), Trim(Rst_Sch.Rows(0)("A_Type")), TName)
                        End If
                        If Val(MSum) <> 0 Or Val(MSumPB) <> 0 Or SchIsBlank = True Then
                            ' Candidate sub-schedules are the group accounts (a_group=1) under the
                            ' head key with A_Exp=0 and either a_format=0 or a_temp2='Forming',
                            ' taken in A_Psno order.
                            Rst_NSch.OpenTable("SELECT Id,A_Id,A_Name,A_pKey,A_Key,A_Type,a_exp FROM " & TName & " WHERE a_group=1 and (a_format=0 or a_temp2 = 'Forming') and A_Exp=0 AND A_Key LIKE '" & Rst_Sch.Rows(0)("A_Key") & "%' " & " AND  rtrim(A_Type)='" & Trim(Rst_Sch.Rows(0)("A_Type")) & "' AND rtrim(Code)='" & Trim(GlCode) & "' " & FormingQry & " ORDER BY A_Psno", CnnSQL)

                            If Rst_NSch.Rows.Count > 0 Then
                                ' Col_Key starts as the first candidate's key and afterwards
                                ' follows the last row added, so a candidate is considered only if
                                ' its parent key begins with it. Example: with Col_Key "01.02",
                                ' A_pKey "01.02.03" passes because its first five characters are
                                ' "01.02", while A_pKey "01.05" is skipped.
                                Col_Key = Rst_NSch.Rows(0)("A_Key")
                                For j = 0 To Rst_NSch.Rows.Count - 1
                                    If Mid$(Rst_NSch.Rows(j)("A_pKey"), 1, Len(Col_Key)) = Col_Key Then
                                        ' Unlike the head sum, the pattern here is key & ".%", so
                                        ' only accounts below this group with a dot separator
                                        ' count: "01.02.1" matches key "01.02", but "01.020" does
                                        ' not.
                                        MSum = SUM(Trim(Rst_NSch.Rows(j)("A_Type")), "SELECT sum(A_bal) As rSum FROM " & TName & " WHERE A_group=0 " & " AND A_Key Like '" & Rst_NSch.Rows(j)("A_key") & ".%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_NSch.Rows(j)("A_Type")) & "' " & FormingQry & " ")
                                        MSumPB = SUM(Trim(Rst_NSch.Rows(j)("A_Type")), "SELECT sum(A_pbal) As rSum FROM " & TName & " WHERE A_Group=0" & " AND A_Key Like '" & Rst_NSch.Rows(j)("A_key") & ".%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_NSch.Rows(j)("A_Type")) & "' " & FormingQry & " ")
                                        SchIsBlank = False
                                        If Val(MSum) = 0 And Val(MSumPB) = 0 Then
                                            SchIsBlank = Get_SchBalnk(Rst_NSch.Rows(j)("A_key"), Trim(Rst_NSch.Rows(j)("A_Type")), TName)
                                        End If
                                        If Val(MSum) <> 0 Or Val(MSumPB) <> 0 Or SchIsBlank = True Then
                                            ' Under WOPY a row is dropped when its current sum is
                                            ' zero and Get_SchBalnk found nothing. Given the
                                            ' enclosing test, this removes rows carried only by
                                            ' the previous balance. GoTo NextR moves to the next
                                            ' candidate without moving Col_Key.
                                            If BlankAC_Flg = "WOPY" Then
                                                If Val(MSum) = 0 And Not SchIsBlank Then GoTo NextR 'Blank a/c not to shows
                                            ElseIf BlankAC_Flg = "WPY" Then
                                                If Val(MSum) = 0 And Val(MSumPB) = 0 And Not SchIsBlank Then GoTo NextR
                                            End If

                                            myRow = rTemp.NewRow
                                            myRow("Id") = Rst_NSch.Rows(j)("Id")
                                            myRow("A_Id") = Rst_NSch.Rows(j)("A_Id")
                                            myRow("A_Name") = Rst_NSch.Rows(j)("A_Name")
                                            myRow("A_Type") = Rst_NSch.Rows(j)("A_Type")
                                            myRow("A_Key") = Rst_NSch.Rows(j)("A_Key")
                                            myRow("A_pKey") = Rst_NSch.Rows(j)("A_pKey")
                                            ' Numbering comes from the shared count, which this
                                            ' method never resets, so it continues from its
                                            ' current value; with count 3 the row gets "S-3" and
                                            ' Alpha(67) gives "S-C".
                                            myRow("S_Num") = "S-" & count
                                            myRow("S_Alpha") = "S-" & Alpha(CInt(Val(64 + count)))
                                            count = count + 1

                                            rTemp.Rows.Add(myRow)
                                            Col_Key = Rst_NSch.Rows(j)("A_Key")

                                        End If
                                    End If
' The label sits just before Next j, so a skipped candidate still advances the loop.
NextR:
                                Next j
                            End If

                        End If
                    End If

                End If
            Next i
            ' The tables are disposed at the end of each pass, and the same objects are opened
            ' again by OpenTable in the PL pass.
            RAccName.Dispose() : Rst_Sch.Dispose() : Rst_NSch.Dispose()

            ' After the BAL pass the vertical switches to PL and the loop body runs once more;
            ' after PL it exits.
            If UpVertical = "BAL" Then
                UpVertical = "PL"
            Else : Exit Do
            End If


        Loop


    End Sub

    'Only HBAL
    Public Sub Fill_Schedule_HBAL(ByRef rTemp As VallavexTable, ByVal FormingQry As String, Optional ByVal BlankAC_Flg As String = "", Optional ByVal TName As String = "U_Account")

        Dim j As Integer
        Dim MSum As Double
        Dim MSumPB As Double
        Dim myRow As DataRow
        Dim SchIsBlank As Boolean = False
        Dim Col_Key As String = ""
        Dim SuperSchPkey As String = ""
        Dim i As Integer
        Dim UpVertical As String
        ' Unlike Fill_Schedule, numbering restarts here, so the first row added gets "S-1" and
        ' "S-A".
        count = 1
        rTemp.Clear()
        Try
            rTemp.Columns.Add("ID", Type.GetType("System.Double"))
            rTemp.Columns.Add("A_ID", Type.GetType("System.Double"))
            rTemp.Columns.Add("A_Name", Type.GetType("System.String"))
            rTemp.Columns.Add("A_Type", Type.GetType("System.String"))
            rTemp.Columns.Add("A_Key", Type.GetType("System.String"))
            rTemp.Columns.Add("A_pKey", Type.GetType("System.String"))
            rTemp.Columns.Add("S_Num", Type.GetType("System.String"))
            rTemp.Columns.Add("S_Alpha", Type.GetType("System.String"))
        Catch ex As Exception
        End Try
        Dim RAccName As New VallavexTable
        Dim Rst_Sch As New VallavexTable
        Dim Rst_NSch As New VallavexTable
        i = 0 : j = 0
        MSum = 0 : MSumPB = 0
        UpVertical = "HBAL"

        ' UpVertical is fixed at HBAL, so the else branch runs and vertical rows are read with
        ' v_type='HBAL' in v_id order, without GlVertType.
        If Trim(UpVertical) = "BAL" Then  ' 'bal
            RAccName.OpenTable("SELECT * FROM M_Vertical_Form WHERE rtrim(v_type)='" & Trim(UpVertical) & GlVertType & "' AND v_name IS NOT NULL ORDER BY v_id ", CnnSQL)
        Else 'pl
            RAccName.OpenTable("SELECT * FROM M_Vertical_Form WHERE rtrim(v_type)='" & Trim(UpVertical) & "' AND v_name IS NOT NULL ORDER BY v_id ", CnnSQL)
        End If
        For i = 0 To RAccName.Rows.Count - 1
            ' A vertical row without a template code is treated as a type heading: v_Name is
            ' matched against a_type to list its group accounts directly. A row with a code
            ' instead takes the head-account path below, as in Fill_Schedule.
            If Trim(RAccName.Rows(i)("v_TempCode") & "") = "" Then
                'Schedule Name Searching in A/c Name
                Rst_NSch.OpenTable("SELECT Id,A_Id,A_Name,A_pKey,A_Key,A_Type,a_exp FROM " & TName & " WHERE A_group=1 and a_format=0 and A_Exp=0 and code='" & Trim(GlCode) & "' and T_TYPE='ACCOUNT' and a_group=1 and a_type='" & Trim(RAccName.Rows(i)("v_Name") & "") & "' order by A_Psno,A_Key", CnnSQL)
                If Rst_NSch.Rows.Count > 0 Then
                    ' SuperSchPkey plays the role of Col_Key: it starts at the first account's key
                    ' and follows each added row, so later accounts must have a parent key beneath
                    ' it.
                    SuperSchPkey = Rst_NSch.Rows(0)("A_Key")
                    Dim b As Integer
                    For b = 0 To Rst_NSch.Rows.Count - 1
                        If Mid$(Rst_NSch.Rows(b)("A_pKey"), 1, Len(SuperSchPkey)) = SuperSchPkey Then
                            ' Leaf sums here match on A_pKey rather than A_Key: a leaf counts when
                            ' its parent key starts with the group's key, so key "01.02" takes in
                            ' leaves whose A_pKey is "01.02" or "01.02.03".
                            MSum = SUM(Trim(Rst_NSch.Rows(b)("A_Type")), "SELECT sum(A_bal) As rSum FROM " & TName & " WHERE A_group=0 " & " AND A_pKey Like '" & Rst_NSch.Rows(b)("A_key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_NSch.Rows(b)("A_Type")) & "' " & FormingQry & " ")
                            MSumPB = SUM(Trim(Rst_NSch.Rows(b)("A_Type")), "SELECT sum(A_pbal) As rSum FROM " & TName & " WHERE A_Group=0" & " AND A_pKey Like '" & Rst_NSch.Rows(b)("A_key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_NSch.Rows(b)("A_Type")) & "' " & FormingQry & " ")
                            SchIsBlank = False
                            If Val(MSum) = 0 And Val(MSumPB) = 0 Then
                                SchIsBlank = Get_SchBalnk(Rst_NSch.Rows(b)("A_key"), Trim(Rst_NSch.Rows(b)("A_Type")), TName)
                            End If
                            If Val(MSum) <> 0 Or Val(MSumPB) <> 0 Or SchIsBlank = True Then
                                If BlankAC_Flg = "WOPY" Then
                                    If Val(MSum) = 0 And Not SchIsBlank Then GoTo NextR 'Blank a/c not to shows
                                ElseIf BlankAC_Flg = "WPY" Then
                                    If Val(MSum) = 0 And Val(MSumPB) = 0 And Not SchIsBlank Then GoTo NextR
                                End If


                                myRow = rTemp.NewRow
                                myRow("Id") = Rst_NSch.Rows(b)("Id")
                                myRow("A_Id") = Rst_NSch.Rows(b)("A_Id")
                                myRow("A_Name") = Rst_NSch.Rows(b)("A_Name")
                                myRow("A_Type") = Rst_NSch.Rows(b)("A_Type")
                                myRow("A_Key") = Rst_NSch.Rows(b)("A_Key")
                                myRow("A_pKey") = Rst_NSch.Rows(b)("A_pKey")
                                myRow("S_Num") = "S-" & count
                                myRow("S_Alpha") = "S-" & Alpha(CInt(Val(64 + count)))
                                count = count + 1

                                rTemp.Rows.Add(myRow)
                                SuperSchPkey = Rst_NSch.Rows(b)("A_Key")

                            End If
                        End If
NextR:
                    Next b
                End If

            Else
                'Schedule Name Searching in A/c Name
                Rst_Sch.OpenTable("SELECT a_name,A_key,A_type FROM " & TName & " WHERE rtrim(Code)='" & Trim(GlCode) & "' AND A_name IS NOT NULL AND A_tempCode='" & Trim(RAccName.Rows(i)("v_TempCode") & "") & "' " & FormingQry & " ", CnnSQL)
                ' As in Fill_Schedule, only the first account with the template code acts as the
                ' head, and its summed balances gate the whole schedule.
                If Rst_Sch.Rows.Count > 0 Then
                    MSum = SUM(Trim(Rst_Sch.Rows(0)("A_Type")), "SELECT sum(A_bal) As rSum FROM " & TName & " WHERE A_group=0 " & " AND A_Key Like '" & Rst_Sch.Rows(0)("A_Key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_Sch.Rows(0)("A_Type")) & "' " & FormingQry & " ")
                    MSumPB = SUM(Trim(Rst_Sch.Rows(0)("A_Type")), "SELECT sum(A_pbal) As rSum FROM " & TName & " WHERE A_Group=0" & " AND A_Key Like '" & Rst_Sch.Rows(0)("A_Key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_Sch.Rows(0)("A_Type")) & "' " & FormingQry & " ")
                    SchIsBlank = False
                    If Val(MSum) = 0 And Val(MSumPB) = 0 Then
                        SchIsBlank = Get_SchBalnk(Rst_Sch.Rows(0)("A_Key"), Trim(Rst_Sch.Rows(0)("A_Type")), TName)
                    End If
                    If Val(MSum) <> 0 Or Val(MSumPB) <> 0 Or SchIsBlank = True Then
                        ' Only a_format=0 groups are taken here; rows admitted in Fill_Schedule
                        ' through a_temp2='Forming' are not included.
                        Rst_NSch.OpenTable("SELECT Id,A_Id,A_Name,A_pKey,A_Key,A_Type,a_exp FROM " & TName & " WHERE A_group=1 and a_format=0 and A_Exp=0 AND A_Key LIKE '" & Rst_Sch.Rows(0)("A_Key") & "%' " & " AND  rtrim(A_Type)='" & Trim(Rst_Sch.Rows(0)("A_Type")) & "' AND rtrim(Code)='" & Trim(GlCode) & "' " & FormingQry & " ORDER BY A_Psno ", CnnSQL)
                        If Rst_NSch.Rows.Count > 0 Then
                            Col_Key = Rst_NSch.Rows(0)("A_Key")
                            For j = 0 To Rst_NSch.Rows.Count - 1
                                ' Col_Key is reset from this head's first candidate, so chaining
                                ' never carries over from a previous vertical row.
                                If Mid$(Rst_NSch.Rows(j)("A_pKey"), 1, Len(Col_Key)) = Col_Key Then
                                    MSum = SUM(Trim(Rst_NSch.Rows(j)("A_Type")), "SELECT sum(A_bal) As rSum FROM " & TName & " WHERE A_group=0 " & " AND A_pKey Like '" & Rst_NSch.Rows(j)("A_key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_NSch.Rows(j)("A_Type")) & "' " & FormingQry & " ")
                                    MSumPB = SUM(Trim(Rst_NSch.Rows(j)("A_Type")), "SELECT sum(A_pbal) As rSum FROM " & TName & " WHERE A_Group=0" & " AND A_pKey Like '" & Rst_NSch.Rows(j)("A_key") & "%' " & "AND rtrim(Code)='" & Trim(GlCode) & "'  AND A_Type='" & Trim(Rst_NSch.Rows(j)("A_Type")) & "' " & FormingQry & " ")
                                    SchIsBlank = False
                                    If Val(MSum) = 0 And Val(MSumPB) = 0 Then
                                        SchIsBlank = Get_SchBalnk(Rst_NSch.Rows(j)("A_key"), Trim(Rst_NSch.Rows(j)("A_Type")), TName)
                                    End If
                                    If Val(MSum) <> 0 Or Val(MSumPB) <> 0 Or SchIsBlank = True Then
                                        If BlankAC_Flg = "WOPY" Then
                                            If Val(MSum) = 0 And Not SchIsBlank Then GoTo NextR2 'Blank a/c not to shows
                                        ElseIf BlankAC_Flg = "WPY" Then
                                            If Val(MSum) = 0 And Val(MSumPB) = 0 And Not SchIsBlank Then GoTo NextR2
                                        End If


                                        myRow = rTemp.NewRow
                                        myRow("Id") = Rst_NSch.Rows(j)("Id")
                                        myRow("A_Id") = Rst_NSch.Rows(j)("A_Id")
                                        myRow("A_Name") = Rst_NSch.Rows(j)("A_Name")
                                        myRow("A_Type") = Rst_NSch.Rows(j)("A_Type")
                                        myRow("A_Key") = Rst_NSch.Rows(j)("A_Key")
                                        myRow("A_pKey") = Rst_NSch.Rows(j)("A_pKey")
                                        myRow("S_Num") = "S-" & count
                                        myRow("S_Alpha") = "S-" & Alpha(CInt(Val(64 + count)))
                                        count = count + 1

                                        rTemp.Rows.Add(myRow)
                                        Col_Key = Rst_NSch.Rows(j)("A_Key")

                                    End If
                                End If
' A second label is needed because a label name may appear only once per method; it sits before
' Next j so a skipped row still advances the loop.
NextR2:
                            Next j
                        End If

                    End If
                End If

            End If
        Next i
        ' Disposal happens once, after all vertical rows, since this method makes a single pass.
        RAccName.Dispose() : Rst_Sch.Dispose() : Rst_NSch.Dispose()


    End Sub


    ''' <summary>
    ''' Looks up the TRANSFER_SD row in u_misc for the current GlCode and returns its M_Id through
    ''' SID, or 0 when no row exists. Val also yields 0 when M_Id is empty or not numeric.
    ''' </summary>
    Private Sub GetSD_ID(ByRef SID As Double)
        Dim RsS As New VallavexTable
        RsS.OpenTable("SELECT M_Id,M_F1 FROM u_misc WHERE Code ='" & Trim(GlCode) & "' AND T_Type='TRANSFER_SD' ", CnnSQL)
        If RsS.Rows.Count > 0 Then
            SID = Val(RsS.Value(0, "M_Id") & "")
        Else : SID = 0
        End If
        RsS.Dispose()

    End Sub


    ''' <summary>
    ''' Maps a character code to a capital letter: 65 gives "A" and 90 gives "Z". Codes above 90
    ''' recurse on ans-90, so 155 gives "A", while 91 becomes 1, which lies below 65 and yields an
    ''' empty string, as does any code under 65. Callers pass 64 + count, so counts 1 to 26 map to A
    ''' to Z.
    ''' </summary>
    Function Alpha(ByVal ans As Integer) As String
        Dim x As String
        x = ""
        If ans >= 65 And ans <= 90 Then
            x = UCase(Chr(ans))
        ElseIf ans > 90 Then
            x = x + Alpha(ans - 90)
        End If
        Alpha = x
    End Function

    'Blank Schedule For Sub Sub For Fill_Sch
    Public Function Get_SchBalnk(ByVal Pkey As String, ByVal AType As String, Optional ByVal TName As String = "U_Account") As Boolean
        ' Returns True as soon as any row of the given type under Pkey has a nonzero current or
        ' previous balance. Rows are matched on an A_pKey prefix with no A_group filter, so group
        ' and leaf accounts both count. Returns False when none qualify or nothing matches. Unlike
        ' the sum queries, Code and A_Type are compared here without trimming.
        Dim i As Integer
        Dim Rst As New VallavexTable
        Rst.OpenTable("Select A_Bal,a_pbal from " & TName & " where Code='" & GlCode & "' and A_Type='" & AType & "' and A_pkey like '" & Pkey & "%'", CnnSQL)
        For i = 0 To Rst.Rows.Count - 1
            If Rst.Value(i, "A_Bal") <> 0 Or Rst.Value(i, "A_pBal") <> 0 Then
                Return (True)
            End If
        Next i
        Rst.Dispose()
        Return (False)
    End Function
End Class
