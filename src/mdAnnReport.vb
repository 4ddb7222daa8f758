' Builds Crystal Reports annexure output from SQL tables reached through CnnSQL. SetSubReport
' drives the work: it loads the main report, reads the cd3 setting, and has dTable filled. It then
' binds dTable to a named subreport and sets formula text on both reports. FILL_ParRemu appends a
' remuneration row to the shared dTable. PrevCode, GetCompanyName and FunCID resolve an
' assessment-year code to a company, a company name or the prior year's code. Module-level fields
' hold the report objects, dTable, cd3 and the tot_f totals between calls.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.Math
Imports Microsoft.Office.Interop
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Web.Services

Partial Module mdAnnReport
    Public GLANN12 As Byte
    Public DKey As String
    ''' <summary>
    ''' Shared row source: FILL_ParRemu appends to it and SetSubReport binds it as the subreport's
    ''' data source, so it must exist with its columns before either runs.
    ''' </summary>
    Public dTable As DataTable
    Public dTable_H As DataTable
    Public dTable_H2 As DataTable
    Public dTable_F As DataTable
    Public dTable_F2 As DataTable
    ''' <summary>
    ''' Main report document; SetSubReport replaces it with a freshly loaded one on each call.
    ''' </summary>
    Public Report As ReportDocument
    Public SubReport_H As ReportDocument
    Public SubReport_H2 As ReportDocument
    Public SubReport_F As ReportDocument
    Public SubReport_F2 As ReportDocument
    Public GLUID As Double
    Public GLLID As Double

    Public GLAWhere As String = ""
    Public GLWhere As String = ""
    Public GLSNO As Double = 0
    Public GLLogin As Boolean = False
    Public F_AddAssessee As Boolean = False
    Public F_EditAssessee As Boolean = False
    Public F_DeleteAssessee As Boolean = False
    Public F_EditAccYear As Boolean = False
    Public F_DeleteAccYear As Boolean = False
    Public F_All As Boolean = False
    Public F_View As Boolean = False
    Public F_Print As Boolean = False
    Public GLMulti As Boolean = False
    Public GLSundry As Boolean = False
    Public GLAccType As String = ""
    Public SundryMoveFlag As Boolean = False
    Public GLiTax As Boolean = True
    Public GL_SCH As Boolean = False
    Public GLPageNo As Boolean = True
    Public importFlag As Boolean = True
    Public GlRep As String = ""
    Public GlBSType As Boolean = True

    Public ANNIT_Rec As Boolean = False
    Private flg As Boolean = False
    Public GL_UserName As String

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal; for example it's
    ''' becomes it''s.
    ''' </summary>
    Private Function AnnSqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Adds at most one row to dTable: if u_mdageneral has no Remuneration row for GlCode, nothing
    ''' is added, even when a schedule row exists.
    ''' </summary>
    Private Sub FILL_ParRemu(ByVal AnnCaption As String)
        Dim R As DataRow
        Dim RS As New VallavexTable
        Dim RS1 As New VallavexTable

        ' Finds the schedule number of the heading marked ANN_PARTREMU for the current code; it is
        ' only used if the remuneration query below returns a row.
        RS1.OpenTable("SELECT U_A3CD.sch, U_A3CD.S_no FROM U_A3CD INNER JOIN U_Ann_Heading ON U_A3CD.S_no = U_Ann_Heading.CD_SNO WHERE U_A3CD.Code='" & AnnSqlText(Trim(GlCode)) & "' and U_Ann_Heading.Code='" & AnnSqlText(Trim(GlCode)) & "' AND A_type='ANN_PARTREMU'", CnnSQL)
        RS.OpenTable("select * from u_mdageneral where code ='" & AnnSqlText(Trim(GlCode)) & "' and T_Type ='Remuneration'", CnnSQL)
        If RS.Rows.Count > 0 Then
            R = dTable.NewRow
            R("N1") = RS.Value(0, "G_NUM1")
            R("N2") = RS.Value(0, "G_NUM2")
            R("N3") = RS.Value(0, "G_NUM3")
            R("N4") = RS.Value(0, "G_NUM4")
            ' F99 carries the caller's caption and F100 tags the row type, so the report can tell
            ' this row apart from others in dTable.
            R("F99") = AnnCaption
            R("F100") = "ANN_PARTREMU"
            If RS1.Rows.Count > 0 Then
                If IsDBNull(RS1.Value(0, "sch")) = False Then
                    ' A blank or "0" schedule is treated as none, leaving f97 unset.
                    If Trim(RS1.Value(0, "sch")) <> "" And Trim(RS1.Value(0, "sch")) <> "0" Then
                        R("f97") = RS1.Value(0, "sch")
                    End If
                End If
            End If
            dTable.Rows.Add(R)
        End If
        RS = Nothing
        RS1 = Nothing
    End Sub
    ''' <summary>
    ''' Expects a two-digit month string; "8" or "13" falls to the empty result.
    ''' </summary>
    Public Function MONName(ByVal TempM As String) As String
        Select Case TempM
            Case "01"
                MONName = "Jan"
            Case "02"
                MONName = "Feb"
            Case "03"
                MONName = "Mar"
            Case "04"
                MONName = "Apr"
            Case "05"
                MONName = "May"
            Case "06"
                MONName = "Jun"
            Case "07"
                MONName = "Jul"
            Case "08"
                MONName = "Aug"
            Case "09"
                MONName = "Sep"
            Case "10"
                MONName = "Oct"
            Case "11"
                MONName = "Nov"
            Case "12"
                MONName = "Dec"
            Case Else
                MONName = ""
        End Select
    End Function
    ''' <summary>
    ''' Rebuilds a day-month-year string with the month spelled out: "05/08/2005" becomes
    ''' "05-08-2005", then Mid gives "05-", MONName("08") gives "Aug" and Mid(7,4) gives "2005", so
    ''' "05-Aug-2005" is returned as a Date. Day and month must be two digits each for these fixed
    ''' positions to line up.
    ''' </summary>
    Public Function JALRIVIADateNew(ByVal rDate As String) As Date
        Dim A2, A3 As String
        If rDate = "" Then Exit Function
        rDate = Replace(rDate, ".", "-")
        rDate = Replace(rDate, "/", "-")
        JALRIVIADateNew = Mid(rDate, 1, 3) & MONName(Mid(rDate, 4, 2)) & "-" & Mid(rDate, 7, 4)
    End Function

    ''' <summary>
    ''' Formats the fixed date "01 August, 2005" as a short date and finds where "8" appears, to
    ''' tell whether the system puts the month before the day; the result is formatted as
    ''' dd-MMM-yyyy in either case.
    ''' </summary>
    Public Function JALRIVIADate(ByVal rDate As String) As Date
        Dim A1, A2, A3 As String
        If rDate = "" Then Exit Function

        A1 = Format("01 August, 2005", "Short Date")
        A2 = InStr(1, A1, "8")
        If A2 > 2 Then
            A1 = "MMM-dd-yyyy"
            JALRIVIADate = Format(CType(rDate, Date), "dd-MMM-yyyy")
        Else
            A1 = "dd-MMM-yyyy"
            JALRIVIADate = Format(CType(rDate, Date), A1)
        End If
    End Function

    ''' <summary>
    ''' Moves the current grid row one place up or down and reselects it at its new position, so
    ''' repeated clicks keep moving the same item.
    ''' </summary>
    Public Sub TBarB_ButtonClick(ByVal BName As String, ByRef grid As System.Windows.Forms.DataGridView)
        Dim Index As Double
        Dim mG As VallavexGrid
        mG = New VallavexGrid(grid)
        Index = mG.RowIndex()
        Select Case BName
            Case "Up"
                ' The first row cannot move up and the last cannot move down, so those clicks do
                ' nothing.
                If Val(Index) > 0 Then
                    mG.Swap(Val(Index) - 1, Val(Index))
                    mG.RowsSelected(CInt(Val(Index) - 1), -1, True)
                End If
            Case "Down"
                If Val(Index) < (mG.Rows - 1) Then
                    mG.Swap(Val(Index) + 1, Val(Index))
                    mG.RowsSelected(CInt(Val(Index) + 1), -1, True)
                End If
        End Select
        mG = Nothing
    End Sub

    ''' <summary>
    ''' Set by GetSettingDetails and read in SetSubReport to decide whether the signature name and
    ''' description are filled.
    ''' </summary>
    Private cd3 As Boolean

    ''' <summary>
    ''' If U_Setting has no row or a null S_3CD3 for the code, cd3 keeps whatever value it held
    ''' before.
    ''' </summary>
    Private Sub GetSettingDetails()
        Dim rsTDS As New VallavexTable

        rsTDS.OpenTable("SELECT S_3CD3 FROM U_Setting WHERE Code='" & AnnSqlText(Trim(GlCode)) & "'", CnnSQL)
        If rsTDS.Rows.Count > 0 Then
            If IsDBNull(rsTDS.Rows(0)("S_3CD3")) = False Then cd3 = rsTDS.Rows(0)("S_3CD3")
        End If
        rsTDS.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the main report, fills dTable, then binds it to the named subreport and sets formula
    ''' text. For ANN_IT the loop can run a second time to bind the IT sub-schedule.
    ''' </summary>
    Public Sub SetSubReport(ByVal MainReportPath As String, ByVal SubReportPath As String, ByVal SecNo As Short, ByVal AnnType As String, ByVal myForm As Form, ByVal SecName As String)
        Dim AppName As ClsInfo
        Dim i As Integer
        Dim FName As String
        Dim SubR As ReportDocument
        Dim rs As VallavexTable, rsSub As VallavexTable
        ' From assessment year 2014 on, either older annexure layout name (any letter case) is
        ' swapped for the 2014 layout.
        If Val(Mid(GLAss_Yr, 1, 4)) >= 2014 Then
            If UCase(MainReportPath) = UCase("annp.rpt") Or UCase(MainReportPath) = UCase("annp_new.rpt") Then MainReportPath = "Annp_New_2014.rpt"
        End If
        SecNo = SecNo + 2

        GetSettingDetails()

        '------- MAIN REPORT
        myForm.Cursor = Cursors.WaitCursor
        FName = Application.StartupPath & "\Reports\" & MainReportPath
        Report = Nothing
        Report = New ReportDocument
        Report.Load(FName)
        CreateXSD()
        ' When FillReportTable returns False, the user is told there are no records and the cursor
        ' is restored before leaving.
        If FillReportTable(AnnType, myForm.Text) = False Then
            MsgBox("No Record Exists.", MsgBoxStyle.Information, GLMDATitle & " - Information")
            SubR = Nothing
            myForm.Cursor = Cursors.Default
            Exit Sub
        End If

        '------- SubReport
        Do While (True)
            SubR = Report.OpenSubreport(SubReportPath)
            ' Un-hides the section that holds the chosen subreport.
            Report.ReportDefinition.Sections(SecName).SectionFormat.EnableSuppress = False

            If SubReportPath = "Rpt_FixAssets_IT.rpt" Then

                With SubR.DataDefinition.FormulaFields
                    For i = 0 To .Count - 1
                        Select Case UCase(.Item(i).Name)
                            Case "TITLE"
                                ' Crystal formula text needs a string literal, hence the single
                                ' quotes around each value and the doubled quotes inside it.
                                .Item(i).Text = "'" & Replace(GLTitle, "'", "''") & "'"
                            Case "HEAD"
                                If AnnType = "ANN_IT" Then
                                    ' Example: GLAss_Yr "2018-19" gives "2018", which is at least
                                    ' 2017, so the heading reads Property, Plant & Equipment.
                                    If Mid(GLAss_Yr, 1, 4) >= 2017 Then
                                        .Item(i).Text = "'Property, Plant & Equipment'"
                                    Else
                                        .Item(i).Text = "'Fixed Asset Annexure as per Income Tax Act,1961'"
                                    End If
                                Else
                                    If GLPrnProPlant_FixAss = 1 Then
                                        .Item(i).Text = "'Property, Plant & Equipment'"
                                    Else
                                        .Item(i).Text = "'Fixed Assets Annexure'"
                                    End If
                                End If
                            ' Totals come from the module's tot_f fields as they stand when this
                            ' runs, formatted as Indian-style amounts and quoted as string
                            ' literals.
                            Case "TOTAL_OPBAL"
                                .Item(i).Text = "'" & FormatN(Val(tot_f2), rN.Amount, True, rF.Indian) & "'"  'total
                            Case "1ST"
                                .Item(i).Text = "'" & FormatN(Val(tot_f3), rN.Amount, True, rF.Indian) & "'"  'total
                            Case "2ND"
                                .Item(i).Text = "'" & FormatN(Val(tot_f4), rN.Amount, True, rF.Indian) & "'"  'total
                            Case "TOTAL_SALES"
                                .Item(i).Text = "'" & FormatN(Val(tot_f5), rN.Amount, True, rF.Indian) & "'"  'total
                            Case "TOTAL_TOTAL"
                                .Item(i).Text = "'" & FormatN(Val(tot_f9), rN.Amount, True, rF.Indian) & "'"  'total
                            Case "TOTAL_DEP"
                                .Item(i).Text = "'" & FormatN(Val(tot_f6), rN.Amount, True, rF.Indian) & "'"  'total
                            Case "TOTAL_CLBAL"
                                .Item(i).Text = "'" & FormatN(Val(tot_f7), rN.Amount, True, rF.Indian) & "'"  'total
                            ' Sets 'T' or 'F' from GrTotFixAnn; with no setting row or a null
                            ' value the formula text is left unchanged.
                            Case "GTOT"
                                rsSub = New VallavexTable
                                rsSub.OpenTable("SELECT GrTotFixAnn FROM U_Setting WHERE Code='" & AnnSqlText(Trim(GlCode)) & "'", CnnSQL)
                                If rsSub.Rows.Count > 0 Then
                                    If IsDBNull(rsSub.Rows(0)("GrTotFixAnn")) = False Then
                                        If rsSub.Rows(0)("GrTotFixAnn") = True Then
                                            .Item(i).Text = "'T'"
                                        Else
                                            .Item(i).Text = "'F'"
                                        End If
                                    End If
                                End If
                                rsSub.Dispose()
                        End Select
                    Next i
                End With

            Else
                ' Subreports other than the fixed-asset one only receive the header, footer and
                ' detail font names.
                With SubR.DataDefinition.FormulaFields
                    For i = 0 To .Count - 1
                        Select Case UCase(.Item(i).Name)
                            Case "FONTHEADER"
                                .Item(i).Text = "'" & FontH & "'"
                            Case "FONTFOOTER"
                                .Item(i).Text = "'" & FontF & "'"
                            Case "FONTDETAIL"
                                .Item(i).Text = "'" & FontD & "'"
                        End Select
                    Next i
                End With
            End If

            AppName = New ClsInfo
            SubR.SetDataSource(dTable)
            Call FillSubReport_ClientHeader("Rpt_CAFirmLetter.rpt", False) 'Dont Disturb: CA Firm Letter
            ' The footer subreport is filled only when S_ANNFooter is on and the type is not
            ' ANN_FT; otherwise the second report footer section is hidden.
            If GetASs_Settings("S_ANNFooter") = True And AnnType <> "ANN_FT" Then
                Call FillSubReport_Footer("Rpt_Footer.rpt", GetDateDetails)
            Else
                Report.ReportDefinition.Sections("ReportFooterSection2").SectionFormat.EnableSuppress = True
            End If
            '-----------------------------------------------------
            '-----MAIN Report values
            '-----------------------------------------------------
            With Report.DataDefinition.FormulaFields
                For i = 0 To .Count - 1
                    Select Case UCase(.Item(i).Name)
                        Case "TITLE"
                            .Item(i).Text = "'" & Replace(GLTitle, "'", "''") & "'"
                        Case "ASSVAL"
                            .Item(i).Text = "'" & "Assessment Year : " & GLAss_Yr & "'"
                        Case "COMPANYNAME"
                            .Item(i).Text = "'" & Replace(Trim(AppName.CompanyName), "'", "''") & "'"
                        Case "SIGNNAME"
                            ' Cleared first so the name stays blank for ANN_FT or when cd3 is off.
                            .Item(i).Text = "''"
                            If cd3 = True And AnnType <> "ANN_FT" Then .Item(i).Text = "'" & Replace(GetSignName(), "'", "''") & "'"
                        Case "SIGNDESC"
                            If cd3 = True Then .Item(i).Text = "'" & Replace(GetASs_Settings("S_Ver"), "'", "''") & "'"
                        Case "FONTFOOTER"
                            .Item(i).Text = "'" & FontF & "'"
                        Case "REMARKS"
                            ' Concatenating with "" turns a missing Tag into an empty string
                            ' before quoting.
                            If AnnType <> "ANN_FT" Then .Item(i).Text = "'" & Replace(myForm.Tag & "", "'", "''") & "'"
                    End Select
                Next i
            End With
            '-----------------------------------------------------
            If AnnType = "ANN_IT" Then
                rs = New VallavexTable
                ' Fixed-asset rows with G_Type 'I' decide whether the IT sub-schedule pass
                ' follows.
                rs.OpenTable("Select * from U_JALRIVIAGeneral where T_Type='FIX_ASSETS' and Code='" & AnnSqlText(GlCode) & "' and G_Type='I'", CnnSQL)

                If rs.Rows.Count > 0 Then
                    SubReportPath = "Rpt_FixAssets_IT_Sub.rpt"
                    SecName = "DetailSection25"
                    AnnType = "ANN_IT_Sub"
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        rs = Nothing
        SubR = Nothing
        AppName = Nothing
        myForm.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns the code of the latest year for the same company whose ass_from is earlier than this
    ''' code's, or "" when the code or an earlier year is not found.
    ''' </summary>
    Public Function PrevCode(ByVal TempCode As String) As String
        Dim RS As New VallavexTable
        RS.OpenTable("select C_id,ass_from from u_ass_year where code = '" & AnnSqlText(Trim(TempCode)) & "'", CnnSQL)
        Dim RS1 As New VallavexTable

        PrevCode = ""
        If RS.Rows.Count > 0 Then
            RS1.OpenTable("select code from u_ass_year where c_id = " & Val(RS.Value(0, "c_id")) & " and ass_from <'" & RS.Value(0, "ass_from") & "' order by ass_from DESC", CnnSQL)
            If RS1.Rows.Count > 0 Then
                PrevCode = RS1.Value(0, "code")
            End If
        End If
    End Function

    ''' <summary>
    ''' Goes from the year code to its company id, then to U_Company's name; returns "" if either
    ''' lookup finds nothing.
    ''' </summary>
    Public Function GetCompanyName(ByVal TempCode As String) As String
        Dim RS As New VallavexTable
        Dim RS1 As New VallavexTable
        GetCompanyName = ""
        RS.OpenTable("select C_id from u_ass_year where code = '" & AnnSqlText(Trim(TempCode)) & "'", CnnSQL)
        If RS.Rows.Count > 0 Then
            RS1.OpenTable("select C_Name from U_Company where c_id = " & Val(RS.Value(0, "c_id")), CnnSQL)
            If RS1.Rows.Count > 0 Then
                GetCompanyName = RS1.Value(0, "C_Name")
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the code has no u_ass_year row.
    ''' </summary>
    Public Function FunCID(ByVal TempCode As String) As Double
        Dim RS As New VallavexTable
        FunCID = 0
        RS.OpenTable("select C_id from u_ass_year where code = '" & AnnSqlText(Trim(TempCode)) & "'", CnnSQL)
        If RS.Rows.Count > 0 Then
            FunCID = RS.Value(0, "c_id")
        End If
    End Function

    Public Sub Preview2Settings(ByVal myForm As Form)

    End Sub

    ''' <summary>
    ''' Column totals written into the fixed-asset subreport's total formulas by SetSubReport.
    ''' </summary>
    Public tot_f2, tot_f3, tot_f4, tot_f5, tot_f6, tot_f7, tot_f9 As Double
    Dim SignPlace, SignCAFirm, SignCABy, SignCAStatus, MemNo, FRegNo As String
End Module
