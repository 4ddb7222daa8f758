' Fills Crystal Reports subreports of the annexure report with header, CA letter and signature
' data for the current client code GlCode, and looks up annexure captions. Each Fill routine opens
' the named subreport of the shared Report, rebuilds its module-level data table through the
' matching CreateXSD routine, adds rows and binds that table as the subreport's data source, so
' Report must already be loaded. Header text comes from GetClientHeader split on '#'.
' FillSubReport_Footer reads module-level sign fields (SignPlace, SignCAFirm, SignCAStatus,
' FRegNo, SignCABy, MemNo) that GetSignDetails fills. Lookups build SQL text with single quotes
' doubled and return empty strings when no row matches.
Imports CrystalDecisions.CrystalReports.Engine
Partial Module mdAnnReport

#Region "Crystal Report Data Tables..."
#End Region

#Region "Crystal Report Main Report & Sub Reports..."

    'Add Sub Report Here...

#End Region

    ''' <summary>
    ''' Returns the caption for an annexure type, optionally narrowed by T_Type. Assessment years
    ''' whose first four characters are below 2014 (e.g. '2013-14' gives 2013) read U_Ann_Heading
    ''' over CnnSQL, filtered by GlCode. Later years read the shared M_Ann_Heading_2014 table over
    ''' CnnMDB with no client filter. Only the first matching row is read.
    ''' </summary>
    Public Function GetCaption(ByVal AnnType As String, Optional ByVal T_Type As String = "") As String

        Dim Cmd As String
        Dim rs As Odbc.OdbcDataReader = Nothing

        If Val(Mid(GLAss_Yr, 1, 4)) < 2014 Then
            If T_Type <> "" Then
                Cmd = "Select * From U_Ann_Heading WHERE code='" & Replace(Trim(GlCode), "'", "''") & "' and upper(A_Type) ='" & Replace(UCase(AnnType), "'", "''") & "' and T_Type='" & Replace(Trim(T_Type), "'", "''") & "'"

            Else
                Cmd = "Select * From U_Ann_Heading WHERE code='" & Replace(Trim(GlCode), "'", "''") & "' and upper(A_Type) ='" & Replace(UCase(AnnType), "'", "''") & "'"

            End If
            ExecuteReader(Cmd, rs, CnnSQL)
        Else
            If T_Type <> "" Then
                Cmd = "Select * From m_Ann_Heading_2014 WHERE ucase(A_Type) ='" & Replace(UCase(AnnType), "'", "''") & "' and T_Type='" & Replace(Trim(T_Type), "'", "''") & "'"

            Else
                Cmd = "Select * From M_Ann_Heading_2014 WHERE ucase(A_Type) ='" & Replace(UCase(AnnType), "'", "''") & "'"

            End If
            ExecuteReader(Cmd, rs, CnnMDB)
        End If

        If rs.Read = True Then
            ' Appending an empty string turns a DBNull caption into text before trimming.
            GetCaption = Trim(rs("A_Caption") & "")
        Else
            GetCaption = ""
        End If

        ' With no caption found, ANN_COMB and ANN_32 fall back to fixed captions and every other
        ' type returns an empty string; these checks compare AnnType exactly, unlike the
        ' upper-cased query.
        If GetCaption = "" And AnnType = "ANN_COMB" Then
            GetCaption = "Combined Annexure of loan taken or repaid"

        ElseIf GetCaption = "" And AnnType = "ANN_32" Then
            GetCaption = "Annexure for Ratios"

        End If

        rs.Close()
        rs = Nothing

    End Function

    ''' <summary>
    ''' Returns the first signing client name linked through U_Ass_Year.Ass_Id to U_Sing_Client for
    ''' the current GlCode, or an empty string. The query sets no order, so with several signatories
    ''' the database decides which one comes first.
    ''' </summary>
    Public Function GetSignName() As String

        Dim ra As New VallavexTable
        ra.OpenTable("SELECT dbo.U_Sing_Client.S_Client FROM dbo.U_Ass_Year INNER JOIN dbo.U_Sing_Client ON dbo.U_Ass_Year.Ass_Id = dbo.U_Sing_Client.S_Ass_id WHERE (dbo.U_Ass_Year.CODE = '" & Replace(Trim(GlCode), "'", "''") & "')", CnnSQL)
        If ra.Rows.Count > 0 Then
            GetSignName = ra.Value(0, "S_Client") & ""
        Else
            GetSignName = ""
        End If

    End Function

    ''' <summary>
    ''' Returns the cf_letter text of the CA firm assigned to the current client's assessment year
    ''' (Ass_Firm joined to CF_Id), or an empty string; FillSubReport_CALetter binds it as
    ''' letterhead content.
    ''' </summary>
    Private Function GetCALetter() As String

        Dim ra As New VallavexTable
        ra.OpenTable("SELECT U_CA_Firm.cf_letter FROM  U_Ass_Year INNER JOIN U_CA_Firm ON U_Ass_Year.Ass_Firm = U_CA_Firm.CF_Id WHERE (U_Ass_Year.CODE = '" & Replace(Trim(GlCode), "'", "''") & "')", CnnSQL)
        If ra.Rows.Count > 0 Then
            GetCALetter = ra.Value(0, "cf_letter") & ""
        Else
            GetCALetter = ""
        End If

    End Function

    ''' <summary>
    ''' Binds the second '#'-separated part of GetClientHeader's result to F31 of a one-row table
    ''' for the named subreport. Index 1 is read without a length check, so the header string must
    ''' contain at least one '#'.
    ''' </summary>
    Public Sub FillSubReport_ClientLetter(ByVal SubReportName As String)
        Dim ClntInfo As String = ""
        Dim Temp_Arr As String()

        ClntInfo = ""
        Temp_Arr = Split(GetClientHeader(Trim(GLCode)), "#")

        ClntInfo = Temp_Arr(1)
        ' SubReport_H and dTable_H are also used by FillSubReport_CALetter, so each call replaces
        ' whatever that routine bound last.
        SubReport_H = Nothing
        SubReport_H = New ReportDocument
        SubReport_H = Report.OpenSubreport(SubReportName)
        CreateXSD_H()
        Dim Row As DataRow = dTable_H.NewRow
        Row("F31") = ClntInfo
        dTable_H.Rows.Add(Row)

        SubReport_H.SetDataSource(dTable_H)

    End Sub

    ''' <summary>
    ''' Binds the first '#'-separated part of GetClientHeader's result, an RTF string, to F31 of the
    ''' SubReport_H2 table. With Centre_Flg set and no '\qc ' already present, it inserts centre
    ''' alignment: before the first \plain if there is one, otherwise right after the first \pard.
    ''' </summary>
    Public Sub FillSubReport_ClientHeader(ByVal SubReportName As String, Optional ByVal Centre_Flg As Boolean = True)
        Dim ClntInfo As String = ""
        Dim RtfPos As Integer = 0
        Dim Temp_Arr As String()
        Dim strTemp As String

        ClntInfo = ""
        Temp_Arr = Split(GetClientHeader(Trim(GLCode)), "#")

        ClntInfo = Temp_Arr(0)

        If Trim(ClntInfo) <> "" Then
            If Centre_Flg = True Then
                strTemp = ClntInfo
                RtfPos = InStr(1, strTemp, "\qc ")
                If RtfPos = 0 Then
                    RtfPos = InStr(1, strTemp, "\plain")
                    If RtfPos <> 0 Then
                        ' Example: '...\f0\plain Name' becomes '...\f0\qc\plain Name'.
                        ClntInfo = Mid(strTemp, 1, RtfPos - 1) & "\qc" & Mid(strTemp, RtfPos)
                    Else
                        RtfPos = InStr(1, strTemp, "\pard")
                        If RtfPos <> 0 Then
                            ' Example: '{\rtf1 \pard\f0 Name}' finds \pard at position 8, keeps
                            ' the first 13 characters '{\rtf1 \pard\', adds 'qc\' and the rest,
                            ' giving '{\rtf1 \pard\qc\f0 Name}'. The character after \pard is kept
                            ' in front of 'qc\'.
                            ClntInfo = Mid(strTemp, 1, RtfPos + 5) & "qc\" & Mid(strTemp, RtfPos + 6)
                        Else
                            ClntInfo = strTemp

                        End If
                    End If

                End If
            End If
        End If

        SubReport_H2 = Nothing
        SubReport_H2 = New ReportDocument
        SubReport_H2 = Report.OpenSubreport(SubReportName)
        CreateXSD_H2()
        Dim Row As DataRow = dTable_H2.NewRow
        Row("F31") = ClntInfo
        dTable_H2.Rows.Add(Row)

        SubReport_H2.SetDataSource(dTable_H2)

    End Sub

    ''' <summary>
    ''' Binds the CA firm letter to F31 of the shared SubReport_H table. HeaderFlag False blanks the
    ''' letter. When the letter is then empty and BlankLines is set, a fixed RTF block chosen by the
    ''' S_Line setting is used instead, so the subreport still takes up space.
    ''' </summary>
    Public Sub FillSubReport_CALetter(ByVal SubReportName As String, ByVal HeaderFlag As Boolean, Optional ByVal BlankLines As Boolean = False)

        Dim CALetter As String = ""

        CALetter = GetCALetter()

        Dim S_Line As Double = Val(GetASs_Settings("S_Line"))
        If HeaderFlag = False Then
            CALetter = ""
        End If

        If CALetter = "" And BlankLines = True Then

            ' Each case adds one more empty \par than the one before, so a larger S_Line reserves
            ' more height. Val turns a missing or non-numeric setting into 0, which matches no
            ' case and leaves the text empty.
            Select Case S_Line
                Case 2
                    CALetter = ("{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fcharset0 MS Sans Serif;}{\f1\froman Times New Roman;}{\f2\froman\fcharset0 Times New Roman;}}\viewkind4\uc1\pard\f0\fs24  \b\f1\fs32  \par\b0\fs24 \par\f2  \f1\par\pard\qr\f2 \f1\par\fs20\par}")

                Case 3
                    CALetter = ("{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fcharset0 MS Sans Serif;}{\f1\froman Times New Roman;}{\f2\froman\fcharset0 Times New Roman;}}\viewkind4\uc1\pard\f0\fs24  \b\f1\fs32  \par\b0\fs24 \par\f2  \f1\par\pard\qr\f2 \f1\par\f2 \par\fs20\par}")

                Case 4
                    CALetter = ("{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fcharset0 MS Sans Serif;}{\f1\froman Times New Roman;}{\f2\froman\fcharset0 Times New Roman;}}\viewkind4\uc1\pard\f0\fs24  \b\f1\fs32  \par\b0\fs24 \par\f2  \f1\par\pard\qr\f2 \f1\par\f2 \par\f1\par\fs20\par}")
                Case 5
                    CALetter = ("{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fcharset0 MS Sans Serif;}{\f1\froman Times New Roman;}{\f2\froman\fcharset0 Times New Roman;}}\viewkind4\uc1\pard\f0\fs24  \b\f1\fs32  \par\b0\fs24 \par\f2  \f1\par\pard\qr\f2 \f1\par\f2 \par\f1\par\f1\par\fs20\par}")
                Case 6
                    CALetter = ("{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fcharset0 MS Sans Serif;}{\f1\froman Times New Roman;}{\f2\froman\fcharset0 Times New Roman;}}\viewkind4\uc1\pard\f0\fs24  \b\f1\fs32  \par\b0\fs24 \par\f2  \f1\par\pard\qr\f2 \f1\par\f2 \par\f1\par\f1\par\f1\par\fs20\par}")
            End Select

        End If

        SubReport_H = Nothing
        SubReport_H = New ReportDocument
        SubReport_H = Report.OpenSubreport(SubReportName)
        CreateXSD_H()

        ' No row is added when the S_3CD0 setting is not 'False' and GLWhere is '3CD'. In that
        ' case the subreport is bound to an empty table.
        If (GetASs_Settings("S_3CD0") = "False") Or GLWhere <> "3CD" Then
            Dim Row As DataRow = dTable_H.NewRow
            Row("F31") = CALetter

            dTable_H.Rows.Add(Row)
        End If
        SubReport_H.SetDataSource(dTable_H)

    End Sub

    ''' <summary>
    ''' Fills the module-level sign fields for the current GlCode from U_Ass_Year. The place comes
    ''' straight from that row. The firm name, status and registration number come from
    ''' GetCAFirmName. The partner name and membership number come from GetCAName, using the same
    ''' firm and Ass_By ids. With no assessment row every field is cleared and MemNo is '000000'.
    ''' </summary>
    Private Sub GetSignDetails()
        Dim ra As New VallavexTable
        ra.OpenTable("SELECT Ass_Place,Ass_Firm,Ass_By from U_Ass_Year WHERE (CODE = '" & Replace(Trim(GlCode), "'", "''") & "')", CnnSQL)
        If ra.Rows.Count > 0 Then
            ' GetCAFirmName returns '#' for an unknown firm, so the split yields at least two
            ' elements for strArr(1); only a found firm adds a third.
            Dim strArr() As String = Split(GetCAFirmName((Val(ra.Value(0, "Ass_Firm") & ""))), "#")
            SignPlace = ra.Value(0, "Ass_Place") & ""
            SignCAFirm = Trim(strArr(0))
            SignCAStatus = Trim(strArr(1))
            ' FRegNo is cleared first, so a missing firm leaves no registration number of an
            ' earlier client.
            FRegNo = ""
            If strArr.Length > 2 Then
                FRegNo = Trim(strArr(2))

            End If

            SignCABy = GetCAName("CP_Name", Val(ra.Value(0, "Ass_Firm") & ""), Val(ra.Value(0, "Ass_By") & ""))
            ' The membership number is padded to six digits: '1234' becomes '001234', and a
            ' missing or non-numeric value becomes '000000'.
            MemNo = Format(Val(GetCAName("CP_Number", Val(ra.Value(0, "Ass_Firm") & ""), Val(ra.Value(0, "Ass_By") & ""))), "000000")
        Else
            SignPlace = ""
            SignCAFirm = ""
            SignCABy = ""
            SignCAStatus = ""
            FRegNo = ""
            MemNo = "000000"
        End If
        ra = Nothing
    End Sub

    ''' <summary>
    ''' Returns 'name#status#registration' for a firm id, or '#' when none matches, which splits
    ''' into two empty parts.
    ''' </summary>
    Private Function GetCAFirmName(ByVal CFID As Double) As String
        Dim ra As New VallavexTable
        ra.OpenTable("SELECT CF_Name,CF_Status,Cf_Reg_No from U_CA_Firm WHERE CF_ID = " & Val(CFID), CnnSQL)
        If ra.Rows.Count > 0 Then
            GetCAFirmName = Trim(ra.Value(0, "CF_Name") & "") & "#" & _
                            Trim(ra.Value(0, "CF_Status") & "") & "#" & _
                            Trim(ra.Value(0, "CF_Reg_No") & "")
        Else
            GetCAFirmName = "#"
        End If
    End Function


    ''' <summary>
    ''' fldName is both the selected column and the column read back, e.g. 'CP_Name' or 'CP_Number'.
    ''' It goes into the SQL text unquoted, so it must be a column of U_CA_Partner.
    ''' </summary>
    Private Function GetCAName(ByVal fldName As String, ByVal CFID As Double, ByVal CPID As Double) As String
        Dim ra As New VallavexTable
        ra.OpenTable("SELECT " & Trim(fldName) & " from U_CA_Partner WHERE cp_CFID = " & Val(CFID) & " and cp_id=" & Val(CPID), CnnSQL)
        If ra.Rows.Count > 0 Then
            GetCAName = Trim(ra.Value(0, Trim(fldName)) & "")
        Else
            GetCAName = ""
        End If
    End Function

    ''' <summary>
    ''' Builds one footer row for the named subreport with the place, the SignDate text, the firm
    ''' name and registration, the signing partner, the status or membership number, the company
    ''' details from ClsInfo and up to two signing clients. GetSignDetails runs first because the
    ''' status mapping below reads the SignCAStatus code it loads.
    ''' </summary>
    Public Sub FillSubReport_Footer(ByVal SubReportName As String, ByVal SignDate As String)
        SubReport_F = Nothing
        SubReport_F = New ReportDocument
        SubReport_F = Report.OpenSubreport(SubReportName)
        GetSignDetails()

        ' '1' maps to Proprietor and '2' to Partner; any other code, including the empty one left
        ' for an unknown firm, prints nothing.
        Select Case SignCAStatus
            Case "1"
                SignCAStatus = "Proprietor"
            Case "2"
                SignCAStatus = "Partner"
            Case Else
                SignCAStatus = ""
        End Select

        CreateXSD_F()
        Dim Row As DataRow = dTable_F.NewRow
        Row("F41") = Trim(SignPlace)
        Row("F42") = Trim(SignDate)
        Row("F43") = Trim(SignCAFirm)
        Row("F75") = GLFirmNoType & " " & Trim(FRegNo)

        ' When GLPrnSD is set, it is printed on its own line above the partner name.
        If GLPrnSD <> "" Then
            Row("F44") = GLPrnSD & vbCrLf & Trim(SignCABy)
        Else
            Row("F44") = Trim(SignCABy)
        End If

        Row("F53") = Trim(FRegNo)
        Dim info As New ClsInfo
        ' Only when CA_Name_MEMFlg is set and there is both a partner name and a non-zero
        ' membership number does F46 show 'M.No - ' with the padded number, with the status moved
        ' to F45. Every other path puts the status in F46 and leaves F45 empty, and F60 gets
        ' CA_Name_Add in all of them.
        If info.CA_Name_MEMFlg = False Then
            Row("F46") = Trim(SignCAStatus)
            Row("F60") = info.CA_Name_Add
            Row("F45") = ""
        Else
            If SignCABy.Trim.Length = 0 Then
                Row("F46") = Trim(SignCAStatus)
                Row("F60") = info.CA_Name_Add
                Row("F45") = ""
            Else
                If Val(MemNo) <> 0 Then
                    Row("F46") = "M.No - " & Trim(MemNo)
                    Row("F60") = info.CA_Name_Add
                    Row("F45") = Trim(SignCAStatus)
                Else
                    Row("F46") = Trim(SignCAStatus)
                    Row("F60") = info.CA_Name_Add
                    Row("F45") = ""
                End If

            End If
        End If
        Row("F47") = info.CompanyName

        Dim ra1 As New VallavexTable
        Dim ra2 As New VallavexTable
        ra2.OpenTable("select ass_id from u_ass_year where code = '" & Replace(Trim(GlCode), "'", "''") & "'", CnnSQL)
        If ra2.Rows.Count > 0 Then
            ' Signing clients of type SING are read in S_id order. Only the first two fill F48/f49
            ' and F50/f52, and any further rows are ignored. The lower-case column names still
            ' resolve, since DataRow lookups by name ignore case.
            ra1.OpenTable("SELECT S_Client,S_Desg from U_Sing_Client where s_ass_id = " & ra2.Value(0, "ass_id") & " and T_Type='SING' order by S_id", CnnSQL)
            If ra1.Rows.Count > 0 Then
                For i As Integer = 0 To ra1.Rows.Count - 1
                    Select Case i
                        Case 0
                            Row("F48") = IIf(GLPrnSD = "", ra1.Value(i, "s_client"), GLPrnSD & vbCrLf & ra1.Value(i, "s_client"))
                            Row("f49") = ra1.Value(i, "s_desg")
                        Case 1
                            Row("F50") = IIf(GLPrnSD = "", ra1.Value(i, "s_client"), GLPrnSD & vbCrLf & ra1.Value(i, "s_client"))
                            Row("f52") = ra1.Value(i, "s_desg")
                    End Select
                Next
            End If
        End If


        dTable_F.Rows.Add(Row)
        SubReport_F.SetDataSource(dTable_F)

    End Sub

    ''' <summary>
    ''' Adds one footer row per signing client of type SING for the current GlCode, starting from
    ''' the second row (index 1). Footer_Type '1' writes name and designation to F41/F42, '3' writes
    ''' them to F43/F44, and other types add no rows. SignFlg becomes True whenever at least one
    ''' signing client exists, even a single one, and is otherwise left as the caller passed it.
    ''' </summary>
    Public Sub FillSubReport_FooterSign(ByVal SubReportName As String, ByVal Footer_Type As String, ByRef SignFlg As Boolean)

        Dim ra As New VallavexTable
        Dim ra2 As New VallavexTable

        SubReport_F = Nothing
        SubReport_F = New ReportDocument
        SubReport_F = Report.OpenSubreport(SubReportName)

        CreateXSD_F()

        ra2.OpenTable("SELECT ass_id from U_Ass_year where code='" & Replace(GlCode, "'", "''") & "'", CnnSQL)
        If ra2.Rows.Count > 0 Then
            ra.OpenTable("SELECT S_Client,S_Desg from U_Sing_Client where s_ass_id=" & Val(ra2.Value(0, "ass_id") & "") & " and T_Type='SING' and code='" & Replace(Trim(GlCode), "'", "''") & "' order by S_id", CnnSQL)
            If ra.Rows.Count > 0 Then
                SignFlg = True
                For i As Integer = 1 To ra.Rows.Count - 1
                    Select Case Footer_Type
                        Case "1"
                            Dim Row As DataRow = dTable_F.NewRow
                            ' Each name has GLPrnSD and two line breaks above it, so the name sits
                            ' two lines lower even when GLPrnSD is empty.
                            Row("F41") = GLPrnSD & vbCrLf & vbCrLf & Trim(ra.Value(i, "S_Client") & "")
                            Row("F42") = Trim(ra.Value(i, "S_Desg") & "")
                            dTable_F.Rows.Add(Row)
                        Case "3"
                            Dim Row As DataRow = dTable_F.NewRow
                            Row("F43") = GLPrnSD & vbCrLf & vbCrLf & Trim(ra.Value(i, "S_Client") & "")
                            Row("F44") = Trim(ra.Value(i, "S_Desg") & "")
                            dTable_F.Rows.Add(Row)

                    End Select
                Next
            End If

        End If
        ra2 = Nothing
        ra = Nothing

        SubReport_F.SetDataSource(dTable_F)

    End Sub


End Module
