' Builds the signature footer for an annual report subreport and provides the database lookups and
' updates around it: client header text, settings, tax and audit dates, and account totals.
' FillSubReport_Footer2 fills the footer templates from ClsInfo by text replacement, writes one
' row into dTable_F2 according to the footer type, and binds that table to the named subreport.
' Every query here is filtered by the current GlCode except U_AccountUpdate, which takes its code
' as a parameter. GetAcTotal sums a_tempbal and A_pTempBal, which U_AccountUpdate fills from a_bal
' and a_pbal, so its totals reflect the last run of that update.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine

Partial Module mdAnnReport


    ''' <summary>
    ''' Footer_Type picks the layout: "1" puts footers 1_1 and 1_2 in F41 and F43, "2" fills all
    ''' three columns from footer 2, and "3" puts footer 3 in F41 alone. Any other value adds no
    ''' row, but the table is still bound to the subreport.
    ''' </summary>
    Public Sub FillSubReport_Footer2(ByVal SubReportName As String, ByVal Footer_Type As String, ByVal Sign_Date As String)
        Dim eRow As DataRow
        Dim S_Footer1_1, S_Footer1_2, S_Footer2_1, S_Footer2_2, S_Footer2_3, S_Footer3 As String
        Dim Ci As String
        Dim CD As String
        SubReport_F2 = Nothing
        SubReport_F2 = New ReportDocument
        SubReport_F2 = Report.OpenSubreport(SubReportName)
        Dim ObjClsInfo As New ClsInfo
        S_Footer1_1 = "" : S_Footer1_2 = "" : S_Footer2_1 = "" : S_Footer2_2 = "" : S_Footer2_3 = ""
        S_Footer3 = ""
        S_Footer1_1 = ObjClsInfo.FOOTER_1_1
        S_Footer1_2 = ObjClsInfo.FOOTER_1_2
        S_Footer2_1 = ObjClsInfo.FOOTER_2_1
        S_Footer2_2 = ObjClsInfo.FOOTER_2_2
        S_Footer2_3 = ObjClsInfo.FOOTER_2_3
        S_Footer3 = ObjClsInfo.FOOTER_3
        S_Footer1_1 = Replace(S_Footer1_1, "CA_NAME", " " & ObjClsInfo.CA_Firm_Name)
        S_Footer1_1 = Replace(S_Footer1_1, "CA_FIRM", " " & ObjClsInfo.CA_Name)
        S_Footer1_1 = Replace(S_Footer1_1, "CA_STATUS", " " & ObjClsInfo.CA_Status)
        ' When GLPrnSD is set, it is placed before the CA name, or before the status when the name
        ' is blank, followed by two \par breaks. Replace changes every occurrence of that text in
        ' the footer. When the status is blank, nothing changes, because Replace returns the text
        ' unchanged for an empty search string.
        If GLPrnSD <> "" Then
            If ObjClsInfo.CA_Name <> "" Then
                S_Footer1_1 = Replace(S_Footer1_1, ObjClsInfo.CA_Name, "   " & GLPrnSD & "\par \par " & ObjClsInfo.CA_Name)
            Else
                S_Footer1_1 = Replace(S_Footer1_1, ObjClsInfo.CA_Status, "   " & GLPrnSD & "\par \par " & ObjClsInfo.CA_Status)
            End If
        End If
        ' All three paths produce the same text except one case: the membership flag is set, the
        ' CA name is not blank, and CA_Name_MEM is a nonzero number. Otherwise CA_MEMNO becomes
        ' "place, date", the SIGN_DATE and "SIGN_PLACE," markers are removed, and " , " becomes "
        ' Date : ".
        If ObjClsInfo.CA_Name_MEMFlg = False Then
            S_Footer1_1 = Replace(S_Footer1_1, "CA_MEMNO", " " & ObjClsInfo.Sign_Place & ", " & Sign_Date)
            S_Footer1_1 = Replace(S_Footer1_1, "SIGN_DATE", "")
            S_Footer1_1 = Replace(S_Footer1_1, "SIGN_PLACE,", "")
            S_Footer1_1 = Replace(S_Footer1_1, " , ", " Date : ")
        Else
            If ObjClsInfo.CA_Name.Trim.Length = 0 Then
                S_Footer1_1 = Replace(S_Footer1_1, "CA_MEMNO", " " & ObjClsInfo.Sign_Place & ", " & Sign_Date)
                S_Footer1_1 = Replace(S_Footer1_1, "SIGN_DATE", "")
                S_Footer1_1 = Replace(S_Footer1_1, "SIGN_PLACE,", "")
                S_Footer1_1 = Replace(S_Footer1_1, " , ", " Date : ")
            Else
                ' Val reads only a leading number, so a membership text such as "ABC" counts as 0
                ' and falls back to the place-and-date form. With "12345", the marker becomes "
                ' M.No - 12345", then a \par and the FRN line, and the date and place fill their
                ' own markers.
                If Val(ObjClsInfo.CA_Name_MEM) <> 0 Then
                    S_Footer1_1 = Replace(S_Footer1_1, "CA_MEMNO", " M.No - " & ObjClsInfo.CA_Name_MEM & "\par FRN. No - " & ObjClsInfo.CA_Firm_RegNo & "")
                    S_Footer1_1 = Replace(S_Footer1_1, "SIGN_DATE", " " & Sign_Date)
                    S_Footer1_1 = Replace(S_Footer1_1, "SIGN_PLACE", " " & ObjClsInfo.Sign_Place & "\par ")
                    S_Footer1_1 = Replace(S_Footer1_1, " , ", " Date : ")
                Else
                    S_Footer1_1 = Replace(S_Footer1_1, "CA_MEMNO", " " & ObjClsInfo.Sign_Place & ", " & Sign_Date)
                    S_Footer1_1 = Replace(S_Footer1_1, "SIGN_DATE", "")
                    S_Footer1_1 = Replace(S_Footer1_1, "SIGN_PLACE,", "")
                    S_Footer1_1 = Replace(S_Footer1_1, " , ", " Date : ")
                End If
            End If
        End If
        S_Footer1_1 = Replace(S_Footer1_1, "Chartered Accountant", " Chartered Accountant")

        S_Footer1_2 = Replace(S_Footer1_2, "Company_Name", " " & ObjClsInfo.CompanyName)
        Ci = ObjClsInfo.C_Sign1
        CD = ObjClsInfo.C_Desg1
        Dim CFF As String = ""
        ' CFF holds the GLPrnSD prefix only when GLPrnSD is set, and only footer 3 uses it. Ci
        ' gets the \par prefix in every case, so footers 1_2 and 2_3 always start the signatory
        ' after \par breaks.
        If GLPrnSD <> "" Then CFF = "\par " & GLPrnSD & "\par \par "
        Ci = "\par " & GLPrnSD & "\par \par " & " " & Ci
        S_Footer1_2 = Replace(S_Footer1_2, "Sign_1", " " & Ci)
        S_Footer1_2 = Replace(S_Footer1_2, "Desig_1", " " & CD)
        ' The Date and "Place, " markers are removed only after Sign_1 and Desig_1 are
        ' substituted. The removal is case-sensitive and also applies to any matching text inside
        ' those substituted values.
        S_Footer1_2 = Replace(S_Footer1_2, "Date", "")
        S_Footer1_2 = Replace(S_Footer1_2, "Place, ", "")

        ' Footer 2 puts date and place, with labels, in their own column F41, so footer 2_2 below
        ' clears those markers instead of filling them.
        S_Footer2_1 = Replace(S_Footer2_1, "Date", " Date   : " & Sign_Date)
        S_Footer2_1 = Replace(S_Footer2_1, "Place", " Place : " & ObjClsInfo.Sign_Place)

        S_Footer2_2 = Replace(S_Footer2_2, "CA_NAME", " " & ObjClsInfo.CA_Firm_Name)
        S_Footer2_2 = Replace(S_Footer2_2, "CA_FIRM", " " & ObjClsInfo.CA_Name)
        If GLPrnSD <> "" Then
            If ObjClsInfo.CA_Name <> "" Then
                S_Footer2_2 = Replace(S_Footer2_2, ObjClsInfo.CA_Name, "   " & GLPrnSD & "\par \par " & ObjClsInfo.CA_Name)
            Else
                S_Footer2_2 = Replace(S_Footer2_2, ObjClsInfo.CA_Status, "   " & GLPrnSD & "\par \par " & ObjClsInfo.CA_Status)
            End If
        End If
        S_Footer2_2 = Replace(S_Footer2_2, "CA_STATUS", " " & ObjClsInfo.CA_Status)
        If ObjClsInfo.CA_Name_MEMFlg = False Then
            S_Footer2_2 = Replace(S_Footer2_2, "CA_MEMNO", "")
            S_Footer2_2 = Replace(S_Footer2_2, "SIGN_DATE", "")
            S_Footer2_2 = Replace(S_Footer2_2, "SIGN_PLACE,", "")
        Else
            If ObjClsInfo.CA_Name.Trim.Length = 0 Then
                S_Footer2_2 = Replace(S_Footer2_2, "CA_MEMNO", "")
                S_Footer2_2 = Replace(S_Footer2_2, "SIGN_DATE", "")
                S_Footer2_2 = Replace(S_Footer2_2, "SIGN_PLACE,", "")
            Else
                ' Footer 2_2 shows only the membership number, without the FRN line, and a zero or
                ' non-numeric value simply drops the marker.
                If Val(ObjClsInfo.CA_Name_MEM) <> 0 Then S_Footer2_2 = Replace(S_Footer2_2, "CA_MEMNO", " M.No - " & ObjClsInfo.CA_Name_MEM & "") Else S_Footer2_2 = Replace(S_Footer2_2, "CA_MEMNO", "")
                S_Footer2_2 = Replace(S_Footer2_2, "SIGN_DATE", "")
                S_Footer2_2 = Replace(S_Footer2_2, "SIGN_PLACE,", "")
            End If
        End If
        S_Footer2_2 = Replace(S_Footer2_2, "Chartered Accountant", " Chartered Accountant")

        If ObjClsInfo.C_Sign2 <> "" Then
            ' The first signatory's name is cut to 30 characters and padded to column 32 before
            ' the second signatory is appended, after the same "\par " and GLPrnSD prefix. For
            ' example, a 7-character name gets 25 spaces, so C_Sign2 starts at column 33.
            Ci = Mid(ObjClsInfo.C_Sign1, 1, 30)

            Ci = "\par " & GLPrnSD & "\par \par " & " " & Trim(Ci) & Space(32 - Len(Trim(Ci))) & ObjClsInfo.C_Sign2
        End If
        ' The designation uses the same layout but pads to 30 columns instead of 32. For example,
        ' "Director" (8 characters) gets 22 spaces, so C_Desg2 starts at column 31. When C_Sign2
        ' or C_Desg2 is empty, the single-signatory Ci or CD built earlier stays in use.
        If ObjClsInfo.C_Desg2 <> "" Then
            CD = Mid(CD, 1, 30)
            CD = Trim(CD) & Space(30 - Len(Trim(CD))) & ObjClsInfo.C_Desg2
        End If


        S_Footer2_3 = Replace(S_Footer2_3, "Company_Name", " " & ObjClsInfo.CompanyName)
        S_Footer2_3 = Replace(S_Footer2_3, "Sign_1", " " & Ci)
        S_Footer2_3 = Replace(S_Footer2_3, "Desig_1", " " & CD)
        S_Footer2_3 = Replace(S_Footer2_3, "Date", "")
        S_Footer2_3 = Replace(S_Footer2_3, "Place, ", "")

        S_Footer3 = Replace(S_Footer3, "Company_Name", " " & ObjClsInfo.CompanyName)
        ' Footer 3 uses the plain first signatory and designation, with the GLPrnSD prefix only
        ' when it is set. Its Date and Place markers are filled rather than removed.
        S_Footer3 = Replace(S_Footer3, "Sign_1", CFF & ObjClsInfo.C_Sign1)
        S_Footer3 = Replace(S_Footer3, "Desig_1", "" & ObjClsInfo.C_Desg1)
        S_Footer3 = Replace(S_Footer3, "Date", "" & Sign_Date)
        S_Footer3 = Replace(S_Footer3, "Place", "" & ObjClsInfo.Sign_Place)
        ' CreateXSD_F2 runs before the row is created from dTable_F2, whose columns F41 to F43
        ' receive the three footer parts.
        CreateXSD_F2()
        Select Case Footer_Type
            Case "1"
                eRow = dTable_F2.NewRow
                eRow.Item("F41") = S_Footer1_1
                eRow.Item("F42") = ""
                eRow.Item("F43") = S_Footer1_2
                dTable_F2.Rows.Add(eRow)
            Case "2"
                eRow = dTable_F2.NewRow
                eRow.Item("F41") = S_Footer2_1
                eRow.Item("F42") = S_Footer2_2
                eRow.Item("F43") = S_Footer2_3
                dTable_F2.Rows.Add(eRow)
            Case "3"
                eRow = dTable_F2.NewRow
                eRow.Item("F41") = S_Footer3
                eRow.Item("F42") = ""
                eRow.Item("F43") = ""
                dTable_F2.Rows.Add(eRow)
        End Select
        SubReport_F2.SetDataSource(dTable_F2)
        ObjClsInfo = Nothing
    End Sub
    ''' <summary>
    ''' Returns the header and letter texts of the ASS_YEAR record for GlCode joined by "#", each
    ''' trimmed and with null read as empty. For example, header "ABC" with no letter gives "ABC#",
    ''' and no record gives "#".
    ''' </summary>
    Public Function GetClientHeader(ByVal code As String) As String
        Dim RsTemp As New VallavexTable
        RsTemp.OpenTable("SELECT Ass_CLHearder,Ass_CLLetter from U_Ass_Year Where T_Type='ASS_YEAR' and code='" & Replace(Trim(GlCode), "'", "''") & "'", CnnSQL)
        If RsTemp.Rows.Count > 0 Then
            Return Trim(RsTemp.Value(0, "Ass_CLHearder") & "") & "#" & Trim(RsTemp.Value(0, "Ass_CLLetter") & "")
        Else
            Return "#"
        End If
    End Function

    ''' <summary>
    ''' Reads the named column from the U_Setting row for GlCode and returns it as text, or an empty
    ''' string when there is no row. FldName serves both as the selected column and as the key into
    ''' the result row.
    ''' </summary>
    Public Function GetASs_Settings(ByVal FldName As String)
        Dim VallavexTable As New VallavexTable
        VallavexTable.OpenTable("SELECT " & FldName & " FROM U_Setting WHERE Code='" & Replace(Trim(GlCode), "'", "''") & "'", CnnSQL)
        If VallavexTable.Rows.Count > 0 Then
            Return VallavexTable.Rows(0)(FldName) & ""
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the stored tax date formatted as dd-MM-yyyy, falling back to GLEd_Date when there is
    ''' no record or the field is blank. IIf evaluates both branches, so the fallback is formatted
    ''' even when it is not used.
    ''' </summary>
    Public Function GetDateDetails() As String
        Dim rstTemp As New VallavexTable
        rstTemp.OpenTable("SELECT Ass_TaxDate FROM U_Ass_Year WHERE Code='" & Replace(Trim(GlCode), "'", "''") & "' and T_type='ASS_YEAR'", CnnSQL)
        If rstTemp.Rows.Count > 0 Then
            Return IIf(Trim(rstTemp.Value(0, "Ass_TaxDate") & "") <> "", Format(rstTemp.Value(0, "Ass_TaxDate"), "dd-MM-yyyy"), Format(GLEd_Date, "dd-MM-yyyy"))
        Else
            Return Format(GLEd_Date, "dd-MM-yyyy")
        End If
    End Function

    ''' <summary>
    ''' Stores the date after VallavexDate converts it. Unlike the audit-date save, a blank value is
    ''' passed on without a prompt.
    ''' </summary>
    Public Sub SaveDateDetails(ByVal TaxDate As String)
        ExecuteSQL("UPDATE U_Ass_Year set Ass_TaxDate='" & Replace(VallavexDate(Trim(TaxDate)), "'", "''") & "' WHERE code='" & Replace(Trim(GlCode), "'", "''") & "' and T_Type='ASS_YEAR'")
    End Sub

    ''' <summary>
    ''' Same lookup as GetDateDetails, but for the audit date, with the same GLEd_Date fallback.
    ''' </summary>
    Public Function GetDateDetails_AD() As String
        Dim rstTemp As New VallavexTable
        rstTemp.OpenTable("SELECT Ass_AudDate FROM U_Ass_Year WHERE Code='" & Replace(Trim(GlCode), "'", "''") & "' and T_type='ASS_YEAR'", CnnSQL)
        If rstTemp.Rows.Count > 0 Then
            Return IIf(Trim(rstTemp.Value(0, "Ass_AudDate") & "") <> "", Format(rstTemp.Value(0, "Ass_AudDate"), "dd-MM-yyyy"), Format(GLEd_Date, "dd-MM-yyyy"))
        Else
            Return Format(GLEd_Date, "dd-MM-yyyy")
        End If
    End Function

    ''' <summary>
    ''' A blank audit date shows a message and leaves the stored value unchanged.
    ''' </summary>
    Public Sub SaveDateDetails_AD(ByVal TaxDate As String)
        If Trim(TaxDate) = "" Then
            MsgBox("Please fill the Audit date.", MsgBoxStyle.Information, GLMDATitle & " - Information") : Exit Sub
        End If
        ExecuteSQL("UPDATE U_Ass_Year set Ass_AudDate='" & Replace(VallavexDate(Trim(TaxDate)), "'", "''") & "' WHERE code='" & Replace(Trim(GlCode), "'", "''") & "' and T_Type='ASS_YEAR'")
    End Sub
    ''' <summary>
    ''' Finds the account whose a_tempcode is T_LInk, then sums the current and previous temp
    ''' balances of unmerged accounts of the same type whose a_key starts with that key plus a dot.
    ''' So key "3.2" includes "3.2.1" and "3.2.10" but neither "3.2" nor "3.21". The result is
    ''' "current#previous", with signs flipped for Liabilities and Income (for example, -5000
    ''' becomes 5000), or "N#N" when no account matches.
    ''' </summary>
    Public Function GetAcTotal(ByVal T_LInk As String, Optional ByVal TName As String = "U_Account") As String
        Dim RsTemp As New VallavexTable, RsTempD As New VallavexTable
        RsTemp.OpenTable("SELECT a_type,a_key from " & TName & " where t_type='ACCOUNT' and code='" & Replace(Trim(GlCode), "'", "''") & "' and a_tempcode='" & Replace(Trim(T_LInk), "'", "''") & "'", CnnSQL)
        If RsTemp.Rows.Count > 0 Then
            RsTempD.OpenTable("SELECT sum(a_tempbal) as sBAL,sum(A_pTempBal) as sPBAL from " & TName & " where a_merge=0 and t_type='ACCOUNT' and code='" & Replace(Trim(GlCode), "'", "''") & "' and a_type='" & Replace(Trim(RsTemp.Value(0, "a_type") & ""), "'", "''") & "' and a_key like '" & Replace(Trim(RsTemp.Value(0, "a_key") & ""), "'", "''") & ".%'", CnnSQL)
            If RsTempD.Rows.Count > 0 Then
                If Trim(RsTemp.Value(0, "A_Type") & "") = "Liabilities" Or Trim(RsTemp.Value(0, "A_Type") & "") = "Income" Then
                    Return Val(RsTempD.Value(0, "sBAL") & "") * -1 & "#" & Val(RsTempD.Value(0, "sPBAL") & "") * -1
                Else
                    Return Val(RsTempD.Value(0, "sBAL") & "") & "#" & Val(RsTempD.Value(0, "sPBAL") & "")
                End If
            Else
                Return "N#N"
            End If
        Else
            Return "N#N"
        End If
    End Function

    ''' <summary>
    ''' Fills the temp balances of non-group accounts from the stored balances, keeping debit
    ''' balances as they are and negating credit ones. For example, a_bal 1000 with a_deb 0 gives
    ''' a_tempbal -1000. The current and previous years use their own debit flags, and rows whose
    ''' flag is neither 0 nor 1 keep their old temp balance.
    ''' </summary>
    Public Sub U_AccountUpdate(ByVal tempcode As String, Optional ByVal TName As String = "U_Account")
        ExecuteSQL("UPDATE " & TName & " set a_tempbal=a_bal where code='" & Replace(Trim(tempcode), "'", "''") & "' and a_deb=1 and a_group=0")
        ExecuteSQL("UPDATE " & TName & " set A_pTempBal=a_pbal where code='" & Replace(Trim(tempcode), "'", "''") & "' and a_pdeb=1 and a_group=0")
        ExecuteSQL("UPDATE " & TName & " set a_tempbal=(a_bal*-1) where code='" & Replace(Trim(tempcode), "'", "''") & "' and a_deb=0 and a_group=0")
        ExecuteSQL("UPDATE " & TName & " set A_pTempBal=(a_pbal*-1) where code='" & Replace(Trim(tempcode), "'", "''") & "' and a_pdeb=0 and a_group=0")
    End Sub

    ''' <summary>
    ''' Returns the given field of the account matched by trimmed code, A_id and A_Type as text, or
    ''' an empty string when nothing matches. AccType is used untrimmed.
    ''' </summary>
    Public Function GetAccountBalance(ByVal fldName As String, ByRef AccId As Double, ByRef AccType As String) As String
        Dim RsTemp As New VallavexTable
        RsTemp.OpenTable("SELECT " & fldName & " FROM u_Account WHERE rtrim(Code)='" & Replace(Trim(GlCode), "'", "''") & "' AND A_id=" & AccId & " AND A_Type='" & Replace(AccType, "'", "''") & "' AND T_Type='ACCOUNT' ", CnnSQL)
        If RsTemp.Rows.Count > 0 Then
            GetAccountBalance = RsTemp.Value(0, fldName) & ""
        Else
            GetAccountBalance = ""
        End If
        RsTemp = Nothing
    End Function
End Module
