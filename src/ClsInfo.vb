' Loads the report header data for the assessee whose code is in GlCode and keeps it in public
' string fields for other code to read. The constructor runs CRefresh at once. CRefresh reads the
' u_ass_year row, then uses its C_ID, Ass_ID, ass_firm and Ass_by values to query the company,
' signatory, CA partner and CA firm tables. It also reads the status mapping and the membership
' flag. If no u_ass_year row matches, none of the lookups run and every field keeps its initial
' value.
Imports System.Web.HttpUtility
Imports System.Data.OleDb

Public Class ClsInfo
    Public C_TrustReg As String
    Public Prop_Name As String
    Public CompanyName As String
    Public CompanyStatus As String
    Public C_Add1 As String
    Public C_Add2 As String
    Public C_Add3 As String
    Public C_City As String
    Public C_State As String
    Public C_PIN As String
    Public C_CompleteAddress As String
    Public C_HO As String
    Public C_BO As String
    Public C_PAN As String
    Public C_Type As String
    Public GLST_Date As String
    Public GLED_Date As String
    Public Sign_Place As String

    Public CA_Firm_Name As String
    Public CA_Firm_RegNo As String
    Public CA_Name As String
    Public CA_Status As String
    Public CA_Name_MEM As String
    Public CA_Name_MEMFlg As Boolean
    Public CA_Name_Add As String
    Public CA_Name_Add1 As String
    Public Date_TaxAudit As String
    Public Date_Audit As String

    Public C_Sign1 As String = ""
    Public C_Sign2 As String = ""
    Public C_Desg1 As String = ""
    Public C_Desg2 As String = ""

    Public FOOTER_1_1 As String = ""
    Public FOOTER_1_2 As String = ""
    Public FOOTER_2_1 As String = ""
    Public FOOTER_2_2 As String = ""
    Public FOOTER_2_3 As String = ""
    Public FOOTER_3 As String = ""
    Public C_Status1 As String = ""
    ''' <summary>
    ''' Filling in the fields is part of construction, so the fields are ready as soon as the object
    ''' exists.
    ''' </summary>
    Public Sub New()
        CRefresh()
    End Sub
    ''' <summary>
    ''' Each field is assigned only inside the branch that finds its row. If CRefresh runs again and
    ''' a lookup finds nothing, that field keeps its earlier value instead of being cleared.
    ''' </summary>
    Sub CRefresh()
        Dim mTable As New VallavexTable
        Dim Rs As New VallavexTable

        ' Single quotes in the code are doubled so they stay inside the SQL literal. Rows with an
        ' empty ass_from are skipped, so a year without a start date counts as missing.
        mTable.OpenTable("SELECT * from u_ass_year where code = '" & Replace(Trim(GlCode), "'", "''") & "' and ass_from <>''", CnnSQL)
        If mTable.Rows.Count > 0 Then

            ' Dates are formatted as two-digit day, two-digit month and four-digit year, separated
            ' by hyphens.
            GLST_Date = Format(mTable.Value(0, "ass_from"), "dd-MM-yyyy")
            GLED_Date = Format(mTable.Value(0, "ass_to"), "dd-MM-yyyy")
            ' When the tax audit date is blank, the end of the assessment year is used instead.
            ' The audit date below follows the same rule.
            Date_TaxAudit = IIf(Trim(mTable.Value(0, "Ass_TaxDate") & "") <> "", Format(mTable.Value(0, "Ass_TaxDate"), "dd-MM-yyyy"), GLED_Date)
            Date_Audit = IIf(Trim(mTable.Value(0, "Ass_AudDate") & "") <> "", Format(mTable.Value(0, "Ass_AudDate"), "dd-MM-yyyy"), GLED_Date)
            Sign_Place = mTable.Value(0, "ass_place") & ""
            CompanyName = mTable.Value(0, "ass_name") & ""
            CompanyStatus = mTable.Value(0, "ass_status") & ""
            C_Add1 = mTable.Value(0, "ass_add1") & ""
            C_Add2 = mTable.Value(0, "ass_add2") & ""
            C_Add3 = mTable.Value(0, "ass_add3") & ""
            C_City = mTable.Value(0, "ass_city") & ""
            C_State = mTable.Value(0, "ass_state") & ""
            C_PIN = mTable.Value(0, "ass_pincode") & ""
            ' A blank head office falls back to the city, and a blank branch office becomes the
            ' literal text NIL.
            If Trim(mTable.Value(0, "ass_hoffice") & "") <> "" Then
                C_HO = mTable.Value(0, "ass_hoffice") & ""
            Else
                C_HO = mTable.Value(0, "ass_city") & ""
            End If
            If Trim(mTable.Value(0, "ass_boffice") & "") <> "" Then
                C_BO = mTable.Value(0, "ass_boffice") & ""
            Else
                C_BO = "NIL"
            End If
            ' A comma-separated type reads as prose, so "A,B" becomes "A and B".
            C_Type = Replace(Trim(mTable.Value(0, "ass_Type") & ""), ",", " and ")

            ' Already plural text is left as it is, because "Chartered Accountants\" does not
            ' contain "Chartered Accountant\" followed directly by a backslash.
            FOOTER_1_1 = Replace(mTable.Value(0, "Ass_F1_1") & "", "Chartered Accountant\", "Chartered Accountants\")
            FOOTER_1_2 = mTable.Value(0, "Ass_F1_2") & ""
            If GlStatus = "Individual" Then
                ' Replace is case-sensitive and removes every "For" in the text, not only a
                ' leading one.
                FOOTER_1_2 = Replace(FOOTER_1_2, "For", "")
            End If
            FOOTER_2_1 = mTable.Value(0, "Ass_F2_1") & ""
            FOOTER_2_2 = Replace(mTable.Value(0, "Ass_F2_2") & "", "Chartered Accountant\", "Chartered Accountants\")
            FOOTER_2_3 = mTable.Value(0, "Ass_F2_3") & ""
            FOOTER_3 = mTable.Value(0, "Ass_F3") & ""

            ' Blank middle parts still add their separating spaces. Only the outer ends are
            ' trimmed, so the parts "A", "", "", "C" with pincode "P" give "A   C - P". The " - P"
            ' suffix appears only when a pincode exists.
            C_CompleteAddress = Trim(Trim(Trim(mTable.Value(0, "ass_add1") & "")) & " " & Trim(Trim(mTable.Value(0, "ass_add2") & "")) & " " & Trim(Trim(mTable.Value(0, "ass_add3") & "")) & " " & Trim(Trim(mTable.Value(0, "ass_City") & "")) & IIf(Trim(mTable.Value(0, "ass_Pincode") & "") <> "", " - " & Trim(Trim(mTable.Value(0, "ass_Pincode") & "")), ""))

            ' Val turns a blank or non-numeric C_ID into 0, so the query stays valid but matches
            ' whatever has C_Id 0.
            Rs.OpenTable("SELECT C_TrustReg,C_pan,prop_name FROM U_Company WHERE C_Id=" & Val(mTable.Value(0, "C_ID") & "") & " and T_type='COMPANY'", CnnSQL)
            If Rs.Rows.Count > 0 Then
                C_PAN = Rs.Value(0, "C_pan") & ""
                Prop_Name = Rs.Value(0, "Prop_name") & ""
                C_TrustReg = Rs.Value(0, "C_TrustReg") & ""
            End If

            ' Ordering by S_id decides which signatory is first. Only the first two rows are used,
            ' and any more are ignored.
            Rs.OpenTable("SELECT S_Client,S_Desg FROM U_Sing_Client WHERE S_Ass_id=" & Val(mTable.Value(0, "Ass_ID") & "") & " and T_type='SING' order by S_id", CnnSQL)
            If Rs.Rows.Count > 0 Then
                C_Sign1 = Rs.Value(0, "S_Client") & ""
                C_Desg1 = Rs.Value(0, "S_Desg") & ""
                If Rs.Rows.Count > 1 Then
                    C_Sign2 = Rs.Value(1, "S_Client") & ""
                    C_Desg2 = Rs.Value(1, "S_Desg") & ""
                End If
            End If

            ' A partner is matched by both firm and partner id, so a partner who belongs to a
            ' different firm is not picked up.
            Rs.OpenTable("SELECT * from U_CA_Partner WHERE cp_CFID = " & Val(mTable.Value(0, "ass_firm") & "") & " and cp_id=" & Val(mTable.Value(0, "Ass_by") & ""), CnnSQL)
            If Rs.Rows.Count > 0 Then
                CA_Name = Trim(Rs.Value(0, "CP_Name") & "")
                CA_Name_Add = Trim(Trim(Trim(Trim(Trim(Rs.Value(0, "CP_Add1") & "")) & " " & Trim(Trim(Rs.Value(0, "CP_Add2") & "")) & " " & Trim(Trim(Rs.Value(0, "CP_Add3") & "")) & " " & Trim(Trim(Rs.Value(0, "CP_City") & "")) & IIf(Trim(Rs.Value(0, "CP_Pincode") & "") <> "", " - " & Trim(Trim(Rs.Value(0, "CP_Pincode") & "")), ""))))
                ' Same address as CA_Name_Add, but with line breaks between the parts for
                ' multi-line printing.
                CA_Name_Add1 = Trim(Trim(Trim(Trim(Trim(Rs.Value(0, "CP_Add1") & "")) & vbCrLf & Trim(Trim(Rs.Value(0, "CP_Add2") & "")) & vbCrLf & Trim(Trim(Rs.Value(0, "CP_Add3") & "")) & vbCrLf & Trim(Trim(Rs.Value(0, "CP_City") & "")) & IIf(Trim(Rs.Value(0, "CP_Pincode") & "") <> "", " - " & Trim(Trim(Rs.Value(0, "CP_Pincode") & "")), ""))))
                ' The membership number is padded to six digits, so 1234 gives "001234" and a
                ' blank gives "000000".
                CA_Name_MEM = Format(Val(Rs.Value(0, "cp_number") & ""), "000000")
            Else
                CA_Name = ""
                CA_Name_Add = ""
                CA_Name_MEM = ""
            End If

            Rs.OpenTable("SELECT CF_Name,cf_Reg_No,CF_Status,cf_add1,cf_add2,cf_add3,cf_city,cf_pincode from U_CA_Firm WHERE CF_ID = " & Val(mTable.Value(0, "ass_firm")) & "", CnnSQL)
            If Rs.Rows.Count > 0 Then
                CA_Firm_Name = Trim(Rs.Value(0, "CF_Name") & "")
                CA_Firm_RegNo = Trim(Rs.Value(0, "cf_Reg_No") & "")
                ' The firm's address is used only when the partner lookup left no address.
                If Trim(CA_Name_Add) = "" Then
                    CA_Name_Add = Trim(Trim(Trim(Trim(Trim(Rs.Value(0, "Cf_Add1") & "")) & " " & Trim(Trim(Rs.Value(0, "Cf_Add2") & "")) & " " & Trim(Trim(Rs.Value(0, "Cf_Add3") & "")) & " " & Trim(Trim(Rs.Value(0, "Cf_City") & "")) & IIf(Trim(Rs.Value(0, "Cf_Pincode") & "") <> "", " - " & Trim(Trim(Rs.Value(0, "Cf_Pincode") & "")), ""))))
                End If

                Dim Gl_FStatus As String = Trim(Rs.Value(0, "CF_Status") & "")
                ' A stored status of "1" or "2" maps to a role name, and any other value gives an
                ' empty status.
                If Gl_FStatus = "1" Then
                    CA_Status = "Proprietor"
                ElseIf Gl_FStatus = "2" Then
                    CA_Status = "Partner"
                Else
                    CA_Status = ""
                End If
            End If


            Dim oRs As New VallavexTable
            ' Both sides are compared in upper case, so the status text matches m_desc regardless
            ' of case.
            oRs.OpenTable("SELECT m_f2 FROM m_misc WHERE upper(m_desc)='" & Replace(CompanyStatus.Trim.ToUpper, "'", "''") & "'", CnnSQL)
            If oRs.Rows.Count > 0 Then C_Status1 = oRs.Rows(0).Item("m_f2") & ""
            oRs.Clear()
            ' The flag is reset first, so a missing row or a DBNull value leaves it False.
            ' Otherwise the stored value is converted to Boolean.
            CA_Name_MEMFlg = False
            oRs.OpenTable("SELECT S_MemNo FROM U_Setting WHERE Code='" & Replace(Trim(GlCode), "'", "''") & "'", CnnSQL)
            If oRs.Rows.Count > 0 Then
                If IsDBNull(oRs.Rows(0).Item("S_MemNo")) = False Then
                    CA_Name_MEMFlg = oRs.Rows(0).Item("S_MemNo")
                End If
            End If
            oRs = Nothing
        End If
        mTable = Nothing
    End Sub
End Class
