' Appends fixed-asset annexure rows to dTable from the U_fassets_IT records that match the current
' GlCode and the requested type. A temporary account set is filled at the start and dropped at the
' end. For type "G", the profit-and-loss and closing adjustments are applied first so the schedule
' table can be built. The schedule number of its "Fixed Assets" line is read, and then those
' adjustments are undone. Each asset row then gets formatted amount columns, raw numeric columns,
' running totals, a report title, a remark and a schedule reference.
Imports System.Runtime.InteropServices.Marshal
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Module mdAnnReport

    ''' <summary>
    ''' T_Type picks which U_fassets_IT rows are read and which remark type is looked up: "I" maps
    ''' to ANN_IT and any other value to ANN_FT. Only "G" derives the schedule number from the
    ''' computed schedule.
    ''' </summary>
    Private Sub FillReport(Optional ByVal T_Type As String = "I")
        ' This fills Temp_Account, which Fill_Schedule reads in the "G" branch. Drop_TempAccount
        ' at the end of the method releases it, so the two calls must stay paired.
        Call Fill_Temp_Account("", True)
        Dim a As DataRow
        Dim s_val As String = ""

        Dim B() As String
        Dim _PlAmt() As Double
        Dim _PlPartCode() As Double
        Dim _PlSno As Double
        Dim _PlType As String
        Dim _Pamt As Double
        Dim _PamtInv As Double

        If T_Type = "G" Then
            Dim RStmp As New VallavexTable
            Dim r_sch As New VallavexSchedule

            ReDim _PlAmt(-1)
            ReDim _PlPartCode(-1)
            _PlSno = 0
            _PlType = ""
            ' The closing and P&L postings must be in place before the schedule is filled so its
            ' balances include them. The calls below reverse them in the opposite order.
            Call ProcessPL_ClosingAcc(False)
            Call ProcessPL_ClosingAcc_Inv(False)

            _Pamt = 0
            _PamtInv = 0
            Call ProcessPL(_PlAmt, _PlPartCode, _PlSno, _PlType, _Pamt, _PamtInv, False)


            Dim xi As Integer = -1
            count = 1
            If GlBSType = False Then
                Call r_sch.Fill_Schedule(RStmp, "", "", Temp_Account)
            Else
                Call r_sch.Fill_Schedule_HBAL(RStmp, "", "", Temp_Account)
            End If

            ' When no "Fixed Assets" line exists, Find gives -1 and s_val stays empty, so the
            ' schedule caption becomes just "Schedule No. - ". GLSch chooses the alphabetic
            ' schedule label instead of the numeric one.
            xi = RStmp.Find("A_Name", "Fixed Assets", "")
            If Not xi = -1 Then
                If GLSch = False Then
                    s_val = Trim(RStmp.Rows(xi)("S_num") & "")
                Else
                    s_val = Trim(RStmp.Rows(xi)("S_Alpha") & "")
                End If
            End If
            If xi = -1 Then
                B = Split("S-1", "-")
            Else
                B = Split(s_val, "-")
            End If
            Call UndoProcessPL(_PlAmt, _PlPartCode, _PlType, False)
            Call UndoPL_ClosingAcc(False)
            Call UndoPL_ClosingAcc_Inv(False)
            r_sch = Nothing
        End If

        Dim RsTemp As New VallavexTable
        Dim RoDepFix As Boolean = False
        ' RoDepFix switches every displayed amount from rN.Amount to rN.OnlyNumber formatting. It
        ' stays False when the settings row is missing.
        RsTemp.OpenTable("SELECT RoDepFixAnn FROM U_Setting WHERE Code='" & Replace(Trim(GlCode), "'", "''") & "'", CnnSQL)
        If RsTemp.Rows.Count > 0 Then
            RoDepFix = RsTemp.Value(0, "RoDepFixAnn")
        End If
        RsTemp.Dispose()

        Dim RsSch As New VallavexTable
        Dim RsTemp2 As New VallavexTable
        Dim Rs As New VallavexTable

        Rs.OpenTable("SELECT * FROM U_fassets_IT WHERE t_type = '" & Replace(T_Type, "'", "''") & "' and Code='" & Replace(Trim(GlCode), "'", "''") & "' and f_name is not null and f_name <> '' order by p_sno", CnnSQL)
        If Rs.Rows.Count > 0 Then
            flg = True
            tot_f2 = 0
            tot_f3 = 0
            tot_f4 = 0
            tot_f5 = 0
            tot_f6 = 0
            tot_f7 = 0
            tot_f9 = 0
            For i As Integer = 0 To Rs.Rows.Count - 1
                a = dTable.NewRow
                a("N4") = 2
                a("F1") = Trim(Rs.Value(i, "f_name") & "")
                a("F10") = Trim(Rs.Value(i, "descrptn") & "")
                ' F columns hold formatted text and N columns hold raw values. Each total is built
                ' by passing the formatted F text through ValR rather than from the N value.
                a("F2") = FormatN(Val(Rs.Value(i, "f_opbal") & ""), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N2") = Val(Rs.Value(i, "f_opbal") & "")
                tot_f2 = tot_f2 + ValR(a("F2"))
                a("F3") = FormatN(Val(Rs.Value(i, "f_PUR1") & ""), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N3") = Val(Rs.Value(i, "f_PUR1") & "")
                tot_f3 = tot_f3 + ValR(a("F3"))
                a("F4") = FormatN(Val(Rs.Value(i, "f_PUR2") & ""), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N4") = Val(Rs.Value(i, "f_PUR2") & "")
                tot_f4 = tot_f4 + ValR(a("F4"))
                ' The gross block is the opening balance plus both purchase columns, for example
                ' 1000 + 200 + 300 = 1500.
                a("F9") = FormatN(Val(Val(Rs.Value(i, "f_opbal") & "") + Val(Rs.Value(i, "f_PUR1") & "") + Val(Rs.Value(i, "f_PUR2") & "")), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N9") = Val(Rs.Value(i, "f_opbal") & "") + Val(Rs.Value(i, "f_PUR1") & "") + Val(Rs.Value(i, "f_PUR2") & "")
                tot_f9 = tot_f9 + ValR(a("F9"))
                a("F5") = FormatN(Val(Rs.Value(i, "f_sales") & ""), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N5") = FormatN(Val(Rs.Value(i, "f_sales") & ""), rN.Amount, True, rF.Indian)
                tot_f5 = tot_f5 + ValR(a("F5"))
                a("F6") = FormatN(Val(Rs.Value(i, "f_dep") & ""), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N6") = Val(Rs.Value(i, "f_dep") & "")
                tot_f6 = tot_f6 + ValR(a("F6"))


                a("F7") = FormatN(Val(Rs.Value(i, "f_clbal") & ""), IIf(RoDepFix = False, rN.Amount, rN.OnlyNumber), True, rF.Indian)
                a("N7") = Val(Rs.Value(i, "f_clbal") & "")
                tot_f7 = tot_f7 + ValR(a("F7"))

                ' The rate is shown with no decimals plus a percent sign, so 15 becomes "15%".
                a("F8") = Format(Val(Rs.Value(i, "f_deprate") & ""), "###0") & "%"
                a("N8") = Val(Rs.Value(i, "f_deprate") & "")

                ' Limited companies get the "Property, Plant & Equipment" title only when the
                ' first four characters of the assessment year are 2017 or later and the flag is
                ' 1. Every other status needs only the flag.
                If GlStatus = "Private Limited Company" Or GlStatus = "Public Limited Company" Then
                    If Mid(GLAss_Yr, 1, 4) >= 2017 And GLPrnProPlant_FixAss = 1 Then
                        a("F99") = UCase("Property, Plant & Equipment")
                    Else
                        a("F99") = UCase("Fixed Asset Annexure ")
                    End If
                Else
                    If GLPrnProPlant_FixAss = 1 Then
                        a("F99") = UCase("Property, Plant & Equipment")
                    Else
                        a("F99") = UCase("Fixed Asset Annexure ")
                    End If
                End If
                a("F100") = "ANN_IT"

                ' This query does not depend on the current asset row, so every row receives the
                ' same remark. f98 is set only when a remark exists.
                RsTemp2.OpenTable("SELECT A_Rem FROM U_Ann_Remark WHERE Code='" & Replace(Trim(GlCode), "'", "''") & "' AND A_type='" & IIf(T_Type = "I", "ANN_IT", "ANN_FT") & "'", CnnSQL)
                If RsTemp2.Rows.Count > 0 Then
                    a("f98") = RsTemp2.Value(0, "A_rem") & ""
                End If

                RsSch.OpenTable("SELECT U_A3CD.sch, U_A3CD.S_no FROM U_A3CD INNER JOIN U_Ann_Heading ON U_A3CD.S_no = U_Ann_Heading.CD_SNO WHERE U_A3CD.Code='" & Replace(Trim(GlCode), "'", "''") & "' and U_Ann_Heading.Code='" & Replace(Trim(GlCode), "'", "''") & "' AND A_type='Ann_IT'", CnnSQL)

                ' "G" rows use the schedule label derived above. Other types take sch from the
                ' first joined U_A3CD row, skipping null, blank or "0" values.
                If T_Type = "G" Then
                    a("f96") = "Schedule No. - " & Trim(s_val)
                Else
                    If RsSch.Rows.Count > 0 Then
                        If Not IsDBNull(RsSch.Value(0, "sch")) Then
                            If Not Trim(RsSch.Value(0, "sch")) = "" And Not Trim(RsSch.Value(0, "sch")) = "0" Then
                                a("f97") = RsSch.Value(0, "sch")
                            End If
                        End If
                    Else
                    End If
                End If

                dTable.Rows.Add(a)
            Next
        End If
        ' This runs whether or not any asset rows were found, releasing the temporary accounts
        ' filled at the start.
        Drop_TempAccount()
    End Sub
End Module
