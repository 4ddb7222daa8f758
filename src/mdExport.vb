Imports System.Data.Odbc
''' <summary>
''' Copies the rows that belong to one code between the main database connection (CnnSQL) and a
''' separate export database reached through cnnExport, in both directions. On export, ExportData
''' stores the code in Gl_Code and hands each table name to Transfer_All, which reads the matching
''' rows, deletes the same rows on the other side and rebuilds one INSERT per row from each column's
''' .NET data type. Import runs the same pattern in reverse through ImportData and
''' Transfer_AllImport, and can swap the old code for a new one in the copied values.
''' Transfer_CompImport and Transfer_AssImport copy the company and assessment-year rows under new
''' ids taken as the current maximum plus one. Gl_Code and strCond are module-level state shared by
''' all these routines, so Gl_Code must be set and cnnExport opened by MDB_Connection2 before any
''' transfer runs.
''' </summary>
Module mdExport
    '' 'Export DB
    Public cnnExport As New OdbcConnection()

    ''' <summary>
    ''' Code used in every row filter; ExportData and ImportData set it, while Transfer_Comp and
    ''' Transfer_AssImport read it as left by the last of those calls.
    ''' </summary>
    Public Gl_Code As String
    ''' <summary>
    ''' WHERE clause rebuilt on each table transfer and used for both that table's SELECT and its
    ''' DELETE.
    ''' </summary>
    Private strCond As String

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil; appending "" turns Nothing into an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value & "", "'", "''")
    End Function

    ''' <summary>
    ''' Wraps a column name in brackets and doubles any closing bracket inside it, so a]b becomes
    ''' [a]]b].
    ''' </summary>
    Private Function QuoteName(ByVal name As String) As String
        Return "[" & Replace(name & "", "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Reorders day-month-year text into year-month-day; for example "5/3/2021" gives pos1=2 and
    ''' pos2=4, so d1="5", d2="3", d3="2021", and the result is '2021-03-05'. The input needs two
    ''' separators, because with none pos1 is 0 and Mid receives a negative length, which raises an
    ''' error.
    ''' </summary>
    Public Function SQLDate(ByVal rDate As String, Optional ByVal TempType As String = "") As String
        ' Empty or Nothing input returns the bare word NULL, with no quotes, so it can go straight
        ' into an SQL statement.
        If IsDBNull(rDate) Or IsNothing(rDate) Or rDate = "" Then
            rDate = "NULL"
        Else
            ' Dots and slashes both become dashes so that only one separator has to be searched
            ' for.
            rDate = Replace(Replace(rDate, ".", "-"), "/", "-")
            Dim pos1 As Integer = InStr(1, rDate, "-")
            Dim pos2 As Integer = InStr(pos1 + 1, rDate, "-")
            Dim d1, d2, d3 As String
            d1 = Mid(rDate, 1, pos1 - 1)
            d2 = Mid(rDate, pos1 + 1, pos2 - pos1 - 1)
            d3 = Mid(rDate, pos2 + 1)
            ' With no TempType the result is wrapped in quotes, ready to use as an SQL literal;
            ' any non-empty TempType returns the bare date text.
            If TempType = "" Then
                rDate = "'" & Format(Val(d3), "0000") & "-" & Format(Val(d2), "00") & "-" & Format(Val(d1), "00") & "'"
            Else
                rDate = Format(Val(d3), "0000") & "-" & Format(Val(d2), "00") & "-" & Format(Val(d1), "00")
            End If
        End If
        Return rDate
    End Function

    ''' <summary>
    ''' Same reordering as SQLDate with a TempType given, so "5.3.2021" gives 2021-03-05 with no
    ''' quotes; empty input still returns the text NULL.
    ''' </summary>
    Public Function SQLDate1(ByVal rDate As String) As String
        If IsDBNull(rDate) Or IsNothing(rDate) Or rDate = "" Then
            rDate = "NULL"
        Else
            rDate = Replace(Replace(rDate, ".", "-"), "/", "-")
            Dim pos1 As Integer = InStr(1, rDate, "-")
            Dim pos2 As Integer = InStr(pos1 + 1, rDate, "-")
            Dim d1, d2, d3 As String
            d1 = Mid(rDate, 1, pos1 - 1)
            d2 = Mid(rDate, pos1 + 1, pos2 - pos1 - 1)
            d3 = Mid(rDate, pos2 + 1)
            rDate = Format(Val(d3), "0000") & "-" & Format(Val(d2), "00") & "-" & Format(Val(d1), "00")
        End If
        Return rDate

    End Function
    ''' <summary>
    ''' Formats the input as MM-dd-yyyy when the digit 8 of a sample short date sits after the
    ''' second character of the formatted text, and as dd-MM-yyyy otherwise, which includes the case
    ''' where InStr finds no 8 and returns 0. The formatted string is then converted back into the
    ''' Date return value.
    ''' </summary>
    Public Function JALRIVIADate1(ByVal rDate As String) As Date
        ' Exiting here leaves the function's default Date value as its result.
        If rDate = "" Then Exit Function
        Dim DateFormat As String
        Dim shortDate As String
        Dim strResult As String
        shortDate = Format("01 August, 2005", "Short Date")
        strResult = InStr(1, shortDate, "8")
        If CDbl(strResult) > 2 Then
            DateFormat = "MM-dd-yyyy"
            JALRIVIADate1 = Format(CDate(rDate), "MM-dd-yyyy")
        Else
            DateFormat = "dd-MM-yyyy"
            JALRIVIADate1 = Format(CDate(rDate), DateFormat)
        End If
    End Function
    ''' <summary>
    ''' Points cnnExport at Export.mdb in the application's startup folder and opens it. Returns
    ''' True only when this call opens the connection; a connection that is already open, or any
    ''' exception, ends in False, and an exception first shows a critical message box.
    ''' </summary>
    Public Function MDB_Connection2() As Boolean
        Dim TempCnnStr As String
        TempCnnStr = "DBQ=" & Application.StartupPath & "\Export.mdb;DefaultDir=" & Application.StartupPath & ";Driver={Microsoft Access Driver (*.mdb)};DriverId=25;FIL=MS Access;FILEDSN=" & Application.StartupPath & "\Temp8.dsn;MaxBufferSize=2048;MaxScanRows=8;PageTimeout=5;PWD=YOUR_PASSWORD;SafeTransactions=0;Threads=3;UID=admin;UserCommitSync=Yes;"

        Try
            cnnExport.ConnectionString = TempCnnStr

            If cnnExport.State <> ConnectionState.Open Then
                cnnExport.Open()
                Return True
            End If

        Catch ex As Exception
            MsgBox("[" & ex.ToString & "]" & vbCrLf & " Error in MDB Connection.", MsgBoxStyle.Critical, GLMDATitle & ":- Information")
        End Try
        MDB_Connection2 = False
    End Function

    ''' <summary>
    ''' Sets Gl_Code, then refreshes each listed table in the export database in this order. The
    ''' second argument True copies the whole table with no filter (U_CA_Firm, U_CA_Partner,
    ''' companyinfonew). A third argument names the filter column in place of code. The fourth
    ''' argument keeps the first column. U_Company is not in this list; Transfer_Comp copies it.
    ''' </summary>
    Public Sub ExportData(ByVal Code As String)
        Gl_Code = Trim(Code)
        Transfer_All("U_3CDAnnexure", False)
        Transfer_All("U_A3CD", False)
        Transfer_All("U_Account", False)
        Transfer_All("U_AMLink", False)
        Transfer_All("U_Annexures", False)
        Transfer_All("U_Ann_Heading", False)
        Transfer_All("U_Ann_Remark", False)
        Transfer_All("U_Ass_Year", False)
        Transfer_All("U_Capital", False)
        Transfer_All("U_CapitalDetails", False)
        Transfer_All("U_CaroCover", False)
        Transfer_All("U_CA_Firm", True)
        Transfer_All("U_CA_Partner", True)
        Transfer_All("U_ComAssets", False)
        Transfer_All("U_ComAssets1", False)
        Transfer_All("U_FAssets_IT", False)
        Transfer_All("U_FbtAnn", False)
        Transfer_All("U_Ledger", False)
        Transfer_All("U_JALRIVIAGeneral", False)
        Transfer_All("U_Misc", False)
        Transfer_All("U_Notice", False)
        Transfer_All("U_Rpt_Detail", False)
        Transfer_All("U_Rpt_Master", False)
        Transfer_All("U_Setting", False)
        Transfer_All("U_Sing_Client", False)
        Transfer_All("U_Stock", False)
        Transfer_All("U_StockDetail", False)
        Transfer_All("U_Suggest", False)
        Transfer_All("U_TaxAudit", False)
        ' The last five tables pass True as the fourth argument, so their first column is copied
        ' as well.
        Transfer_All("detail", False, , True)
        Transfer_All("fixedasset", False, "CompCode", True)
        Transfer_All("companyinfonew", True, , True)
        Transfer_All("paidup", False, , True)
        Transfer_All("sharemain", False, , True)
    End Sub

    ''' <summary>
    ''' Copies the U_Company rows joined to the U_Ass_Year rows whose CODE equals Gl_Code into the
    ''' export database. It first deletes the company whose C_ID is taken from the first row read.
    ''' The column list skips column 0 and R_DATE. If several year rows share the code, the same
    ''' company is inserted once per row.
    ''' </summary>
    Public Sub Transfer_Comp()
        Dim RT As New VallavexTable
        Dim I As Integer
        Dim CID As Double
        Dim StartID As Double = 1
        Dim NP As String = ""
        Dim VP As String = ""
        Dim DP As String = ""
        Dim IP As String = ""
        Dim J As Integer
        Dim k As Integer
        RT.OpenTable("SELECT U_Company.* FROM U_Company INNER JOIN U_Ass_Year ON U_Company.C_Id = U_Ass_Year.C_ID WHERE (U_Ass_Year.CODE = '" & Gl_Code & "')", CnnSQL)
        If RT.Rows.Count > 0 Then
            CID = Val(RT.Value(0, "C_ID") & "")
            ExecuteSQL("delete from U_Company where c_id=" & Val(CID), cnnExport)
            '
            For I = StartID To RT.Columns.Count - 1
                If UCase(RT.Columns(I).ColumnName) <> "R_DATE" Then
                    NP = NP & IIf(NP = "", "", ",") & RT.Columns(I).ColumnName
                End If
            Next
            NP = "(" & NP & ")"
            For J = 0 To RT.Rows.Count - 1
                VP = ""
                For k = StartID To RT.Columns.Count - 1
                    If UCase(RT.Columns(k).ColumnName) <> "R_DATE" Then
                        ' DataType.Name is the .NET type name, e.g. Int32 becomes INT32, so the
                        ' InStr test on INT below matches every integer width.
                        DP = UCase(RT.Columns(k).DataType.Name())
                        ' A null date becomes the empty literal '' rather than NULL; a set date is
                        ' passed through VallavexDate inside quotes.
                        If DP = "DATETIME" Then
                            If Not IsDBNull(RT.Rows(J).Item(k)) Then
                                IP = IIf(IsDBNull(RT.Rows(J).Item(k)), "''", "'" & VallavexDate(RT.Rows(J).Item(k)) & "'")
                            Else
                                IP = "''"
                            End If
                        ElseIf InStr(DP, "INT") > 0 Or DP = "DOUBLE" Or DP = "DECIMAL" Or DP = "SINGLE" Then
                            ' Null numbers are written as 0; other numbers go into the statement
                            ' as their text conversion, without quotes.
                            IP = IIf(IsDBNull(RT.Rows(J).Item(k)), 0, RT.Rows(J).Item(k))
                        ElseIf DP = "BOOLEAN" Then
                            If Not IsDBNull(RT.Rows(J).Item(k)) Then
                                IP = IIf(RT.Rows(J).Item(k), "1", "0")
                            Else
                                IP = "0"
                            End If
                        ElseIf DP = "STRING" Then
                            If Not IsDBNull(RT.Rows(J).Item(k)) Then
                                ' Apostrophes are replaced with spaces rather than doubled, so
                                ' O'Neil is stored as O Neil.
                                IP = "'" & Replace(RT.Rows(J).Item(k), "'", " ") & "'"
                            Else
                                IP = "''"
                            End If
                        Else
                            ' Any other type still adds a slot to the value list, holding empty
                            ' text, because the column name was already listed.
                            IP = ""
                        End If
                        VP = VP & IIf(VP = "", "", ",") & IP
                    End If
                Next k
                ' One INSERT per row, with the column list built once above and the value list
                ' built for this row.
                ExecuteSQL("INSERT INTO U_Company " & NP & " VALUES(" & VP & ")", cnnExport)
            Next J
        End If
        RT = Nothing
    End Sub

    ''' <summary>
    ''' Copies one table for Gl_Code from CnnSQL to the export database. flg clears the filter,
    ''' FLDNAme replaces the default code column, and FLGSNO (or the table U_Ann_Heading) starts at
    ''' column 0 instead of 1. For example, ("fixedasset", False, "CompCode", True) with Gl_Code X
    ''' filters on CompCode ='X' and copies every column.
    ''' </summary>
    Private Sub Transfer_All(ByVal TableName As String, Optional ByVal flg As Boolean = False, Optional ByVal FLDNAme As String = "", Optional ByVal FLGSNO As Boolean = False)

        strCond = " Where code='" & Trim(Gl_Code) & "' "
        If FLDNAme <> "" Then strCond = " Where " & FLDNAme & " ='" & Trim(Gl_Code) & "' "
        If flg Then strCond = ""
        Dim RT As New VallavexTable
        Dim I As Double = 0
        ' Column 0 is included only for U_Ann_Heading or when FLGSNO is set; every other table
        ' starts at column 1.
        If TableName = "U_Ann_Heading" Or FLGSNO Then I = 0 Else I = 1

        Dim FieldName As String = ""
        Dim FieldValue As String = ""
        Dim ColName As String = ""
        Dim FieldType As String = ""
        Dim CNP As String = ""
        ' The same strCond serves this SELECT and the DELETE below, so the filter column must
        ' exist in the table on both connections.
        RT.OpenTable("SELECT * FROM " & TableName & strCond, CnnSQL)
        ' When the source has no matching rows, nothing is deleted, so the existing export rows
        ' for that code stay as they are.
        If RT.Rows.Count <= 0 Then
            RT.Dispose()
        Else

            ' Deleting before inserting makes the transfer a replacement of that code's rows
            ' rather than an append.
            ExecuteSQL("delete FROM " & TableName & strCond, cnnExport)
            For J As Integer = 0 To RT.Rows.Count - 1
                FieldValue = ""
                FieldName = ""
                For K As Integer = I To RT.Columns.Count - 1
                    FieldType = UCase(RT.Columns(K).DataType.Name())
                    If FieldType = "DATETIME" Then
                        ' ColName is set only for a non-null date, so a null date column is left
                        ' out of both the name list and the value list and the target falls back
                        ' to its own default.
                        If Not IsDBNull(RT.Rows(J).Item(K)) Then
                            ColName = RT.Columns(K).ColumnName
                            ' The date is written with its default text conversion, unlike the
                            ' import path, which formats it and passes it through VallavexDate.
                            CNP = IIf(IsDBNull(RT.Rows(J).Item(K)), "''", "'" & RT.Rows(J).Item(K) & "'")
                        End If
                    ElseIf InStr(FieldType, "INT") > 0 Or FieldType = "DOUBLE" Or FieldType = "DECIMAL" Or FieldType = "SINGLE" Then
                        ColName = RT.Columns(K).ColumnName
                        CNP = IIf(IsDBNull(RT.Rows(J).Item(K)), 0, RT.Rows(J).Item(K))
                    ElseIf FieldType = "BOOLEAN" Then
                        ColName = RT.Columns(K).ColumnName
                        If Not IsDBNull(RT.Rows(J).Item(K)) Then
                            CNP = IIf(RT.Rows(J).Item(K), "1", "0")
                        Else
                            CNP = "0"
                        End If
                    ElseIf FieldType = "STRING" Then
                        ColName = RT.Columns(K).ColumnName
                        If Not IsDBNull(RT.Rows(J).Item(K)) Then
                            CNP = "'" & Replace(RT.Rows(J).Item(K), "'", " ") & "'"
                        Else
                            CNP = "''"
                        End If
                    Else
                        ColName = RT.Columns(K).ColumnName
                        CNP = ""
                    End If
                    ' An empty ColName, which happens only for a null date, drops the column;
                    ' resetting ColName and CNP afterwards stops one column's values from leaking
                    ' into the next.
                    If Trim(ColName) <> "" Then
                        FieldName = FieldName & IIf(FieldName = "", "", ",") & ColName
                        FieldValue = FieldValue & IIf(FieldValue = "", "", ",") & CNP
                        ColName = "" : CNP = ""
                    End If
                Next K
                FieldName = "(" & FieldName & ")"
                ExecuteSQL("INSERT INTO " & TableName & FieldName & " VALUES(" & FieldValue & ")", cnnExport)
            Next
            RT.Dispose()
            RT.Dispose()
        End If

    End Sub

#Region "DELETE TABLE FROM EXPORT DB"
    ''' <summary>
    ''' Empties every table in the export database, including U_Company, with no filter on code.
    ''' </summary>
    Public Sub DeleteExportData()
        ExecuteSQL("DELETE * from U_3CDAnnexure", cnnExport)
        ExecuteSQL("DELETE * from U_A3CD", cnnExport)
        ExecuteSQL("DELETE * from U_Account", cnnExport)
        ExecuteSQL("DELETE * from U_AMLink", cnnExport)
        ExecuteSQL("DELETE * from U_Ann_Heading", cnnExport)
        ExecuteSQL("DELETE * from U_Ann_Remark", cnnExport)
        ExecuteSQL("DELETE * from U_Annexures", cnnExport)
        ExecuteSQL("DELETE * from U_Ass_Year", cnnExport)
        ExecuteSQL("DELETE * from U_CA_Firm", cnnExport)
        ExecuteSQL("DELETE * from U_CA_Partner", cnnExport)
        ExecuteSQL("DELETE * from U_Capital", cnnExport)
        ExecuteSQL("DELETE * from U_CapitalDetails", cnnExport)
        ExecuteSQL("DELETE * from U_CaroCover", cnnExport)
        ExecuteSQL("DELETE * from U_ComAssets", cnnExport)
        ExecuteSQL("DELETE * from U_ComAssets1", cnnExport)
        ExecuteSQL("DELETE * from U_FAssets_IT", cnnExport)
        ExecuteSQL("DELETE * from U_FbtAnn", cnnExport)
        ExecuteSQL("DELETE * from U_Ledger", cnnExport)
        ExecuteSQL("DELETE * from U_JALRIVIAGeneral", cnnExport)
        ExecuteSQL("DELETE * from U_Misc", cnnExport)
        ExecuteSQL("DELETE * from U_Notice", cnnExport)
        ExecuteSQL("DELETE * from U_Rpt_Detail", cnnExport)
        ExecuteSQL("DELETE * from U_Rpt_Master", cnnExport)
        ExecuteSQL("DELETE * from U_Setting", cnnExport)
        ExecuteSQL("DELETE * from U_Sing_Client", cnnExport)
        ExecuteSQL("DELETE * from U_Stock", cnnExport)
        ExecuteSQL("DELETE * from U_StockDetail", cnnExport)
        ExecuteSQL("DELETE * from U_Suggest", cnnExport)
        ExecuteSQL("DELETE * from U_TaxAudit", cnnExport)
        ExecuteSQL("DELETE * from U_Company", cnnExport)
        ExecuteSQL("DELETE * from detail", cnnExport)
        ExecuteSQL("DELETE * from fixedasset", cnnExport)
        ExecuteSQL("DELETE * from CompanyInfoNew", cnnExport)
        ExecuteSQL("DELETE * from PaidUp", cnnExport)
        ExecuteSQL("DELETE * from sharemain", cnnExport)
    End Sub
#End Region

#Region "Import Data"

    ''' <summary>
    ''' Copies the rows for Code from the export database into CnnSQL; flg is forwarded as flg2 and
    ''' NewCode as the replacement code. Every table here is filtered, companyinfonew included,
    ''' whereas the export copies it whole. U_Ass_Year and U_Company are left to Transfer_AssImport
    ''' and Transfer_CompImport, and U_CA_Firm and U_CA_Partner are not imported.
    ''' </summary>
    Public Sub ImportData(ByVal Code As String, ByVal flg As String, Optional ByVal NewCode As String = "")
        Gl_Code = Trim(Code)

        Transfer_AllImport("U_3CDAnnexure", False, flg, NewCode)
        Transfer_AllImport("U_A3CD", False, flg, NewCode)
        Transfer_AllImport("U_Account", False, flg, NewCode)
        Transfer_AllImport("U_AMLink", False, flg, NewCode)
        Transfer_AllImport("U_Annexures", False, flg, NewCode)
        Transfer_AllImport("U_Ann_Heading", False, flg, NewCode)
        Transfer_AllImport("U_Ann_Remark", False, flg, NewCode)
        Transfer_AllImport("U_Capital", False, flg, NewCode)
        Transfer_AllImport("U_CapitalDetails", False, flg, NewCode)
        Transfer_AllImport("U_CaroCover", False, flg, NewCode)
        Transfer_AllImport("U_ComAssets", False, flg, NewCode)
        Transfer_AllImport("U_ComAssets1", False, flg, NewCode)
        Transfer_AllImport("U_FAssets_IT", False, flg, NewCode)
        Transfer_AllImport("U_FbtAnn", False, flg, NewCode)
        Transfer_AllImport("U_Ledger", False, flg, NewCode)
        Transfer_AllImport("U_JALRIVIAGeneral", False, flg, NewCode)
        Transfer_AllImport("U_Misc", False, flg, NewCode)
        Transfer_AllImport("U_Notice", False, flg, NewCode)
        Transfer_AllImport("U_Rpt_Detail", False, flg, NewCode)
        Transfer_AllImport("U_Rpt_Master", False, flg, NewCode)
        Transfer_AllImport("U_Setting", False, flg, NewCode)
        Transfer_AllImport("U_Sing_Client", False, flg, NewCode)
        Transfer_AllImport("U_Stock", False, flg, NewCode)
        Transfer_AllImport("U_StockDetail", False, flg, NewCode)
        Transfer_AllImport("U_Suggest", False, flg, NewCode)
        Transfer_AllImport("U_TaxAudit", False, flg, NewCode)
        ' An empty FLDNAme keeps the default filter on the code column.
        Transfer_AllImport("detail", False, flg, NewCode, "", True)
        Transfer_AllImport("fixedasset", False, flg, NewCode, "compcode", True)
        Transfer_AllImport("companyinfonew", False, flg, NewCode, , True)
        Transfer_AllImport("paidup", False, flg, NewCode, , True)
        Transfer_AllImport("sharemain", False, flg, NewCode, , True)
    End Sub

    ''' <summary>
    ''' Import counterpart of Transfer_All: it reads from cnnExport filtered on Gl_Code and writes
    ''' to CnnSQL. Before inserting, it deletes the target rows whose code equals NewCode, not
    ''' Gl_Code, so an empty NewCode deletes rows with code ''. Column names are wrapped by
    ''' QuoteName, and quoted values equal to Gl_Code can be rewritten to NewCode.
    ''' </summary>
    Public Sub Transfer_AllImport(ByVal TableName As String, Optional ByVal flg As Boolean = False, Optional ByVal flg2 As String = "", Optional ByVal NewCode As String = "", Optional ByVal FLDNAme As String = "", Optional ByVal FlgSNO As Boolean = False)

        strCond = " Where code='" & SqlText(Trim(Gl_Code)) & "' "
        If FLDNAme <> "" Then strCond = " Where " & FLDNAme & " ='" & SqlText(Trim(Gl_Code)) & "' "
        If flg Then strCond = ""
        Dim RT As New VallavexTable
        Dim I As Double = 0
        If TableName = "U_Ann_Heading" Or FlgSNO Then I = 0 Else I = 1

        Dim FieldName As String = ""
        Dim FieldValue As String = ""
        Dim ColName As String = ""
        Dim FieldType As String = ""
        Dim CNP As String = ""
        RT.OpenTable("SELECT * FROM " & TableName & strCond, cnnExport)
        If RT.Rows.Count <= 0 Then
            RT.Dispose()
        Else
            ' The delete runs only when the export side has rows, so an empty source leaves the
            ' target untouched.
            ExecuteSQL("DELETE FROM " & TableName & " where code='" & SqlText(Trim(NewCode)) & "'", CnnSQL)
            ' For fixedasset, rows keyed by compcode are removed as well, matching the compcode
            ' filter used for that table's SELECT.
            If UCase(TableName) = UCase("fixedasset") Then

                ExecuteSQL("DELETE FROM " & TableName & " where compcode='" & SqlText(Trim(NewCode)) & "'", CnnSQL)
            End If
            For J As Integer = 0 To RT.Rows.Count - 1
                FieldValue = ""
                FieldName = ""
                For K As Integer = I To RT.Columns.Count - 1
                    FieldType = UCase(RT.Columns(K).DataType.Name())
                    If FieldType = "DATETIME" Then
                        If Not IsDBNull(RT.Rows(J).Item(K)) Then
                            ColName = RT.Columns(K).ColumnName
                            ' The date is formatted as dd-MM-yyyy and then passed to VallavexDate
                            ' before it is quoted.
                            CNP = IIf(IsDBNull(RT.Rows(J).Item(K)), "''", "'" & VallavexDate(Format(RT.Rows(J).Item(K), "dd-MM-yyyy")) & "'")
                        End If
                    ElseIf InStr(FieldType, "INT") > 0 Or FieldType = "DOUBLE" Or FieldType = "DECIMAL" Or FieldType = "SINGLE" Then
                        ColName = RT.Columns(K).ColumnName
                        CNP = IIf(IsDBNull(RT.Rows(J).Item(K)), 0, RT.Rows(J).Item(K))
                    ElseIf FieldType = "BOOLEAN" Then
                        ColName = RT.Columns(K).ColumnName
                        If Not IsDBNull(RT.Rows(J).Item(K)) Then
                            CNP = IIf(RT.Rows(J).Item(K), "1", "0")
                        Else
                            CNP = "0"
                        End If
                    ElseIf FieldType = "STRING" Then
                        ColName = RT.Columns(K).ColumnName
                        If Not IsDBNull(RT.Rows(J).Item(K)) Then
                            CNP = "'" & Replace(RT.Rows(J).Item(K), "'", " ") & "'"
                        Else
                            CNP = "''"
                        End If
                    Else
                        ColName = RT.Columns(K).ColumnName
                        CNP = ""
                    End If
                    If Trim(ColName) <> "" Then
                        FieldName = FieldName & IIf(FieldName = "", "", ",") & QuoteName(ColName)
                        FieldValue = FieldValue & IIf(FieldValue = "", "", ",") & CNP
                        ColName = "" : CNP = ""
                    End If
                Next K
                FieldName = "(" & FieldName & ")"

                ' Only whole quoted values equal to the old code are swapped. With Gl_Code 5Yr1
                ' and NewCode 9Yr1, the list '5Yr1',12,'ABC' becomes '9Yr1',12,'ABC', while text
                ' that merely contains 5Yr1 stays as it is.
                If flg2 <> "" Then FieldValue = Replace(FieldValue, "'" & Gl_Code & "'", "'" & SqlText(NewCode) & "'")
                If NewCode <> "" Then FieldValue = Replace(FieldValue, "'" & Gl_Code & "'", "'" & SqlText(NewCode) & "'")
                ExecuteSQL("INSERT INTO " & TableName & FieldName & " VALUES(" & FieldValue & ")", CnnSQL)
            Next
            RT.Dispose()
            RT.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Copies the export row of U_Company with t_type COMPANY and the given C_Id into CnnSQL under
    ''' a new C_Id, which is the current maximum plus one and is returned through RetCID. Columns
    ''' from index 4 up to the second-to-last are copied, so with 10 columns, indices 4 to 8 are
    ''' copied. When no row is found, RetCID is left unchanged.
    ''' </summary>
    Public Sub Transfer_CompImport(ByVal CID As Double, ByRef RetCID As Double)
        Dim RT As New VallavexTable
        Dim RHelp As New VallavexTable
        Dim I As Integer
        Dim StartID As Double = 4
        Dim NP As String = ""
        Dim VP As String = ""
        Dim DP As String = ""
        Dim IP As String = ""
        Dim J As Integer
        Dim k As Integer
        Dim rsData As OdbcDataReader = Nothing
        Dim MID As Double = 0
        RT.OpenTable("SELECT * FROM U_Company where t_type='COMPANY' and C_Id = " & Val(CID), cnnExport)
        If RT.Rows.Count > 0 Then
            ' IsNull(max,0)+1 gives 1 for an empty table; if no row comes back, MID stays 0.
            RHelp.OpenTable("SELECT IsNull(max(C_id),0)+1 As MaxID From U_Company", CnnSQL)
            If RHelp.Rows.Count > 0 Then MID = Val(RHelp.Value(0, "MaxId") & "")
            RHelp.Dispose()
            RetCID = MID
            For I = StartID To RT.Columns.Count - 2
                NP = NP & IIf(NP = "", "", ",") & QuoteName(RT.Columns(I).ColumnName)
            Next
            ' t_type and c_id are listed explicitly because the copied range starts after the
            ' first four columns; their values are prepended in the INSERT.
            NP = "(t_type,c_id," & NP & ")"
            For J = 0 To RT.Rows.Count - 1
                VP = ""
                For k = StartID To RT.Columns.Count - 2
                    DP = UCase(RT.Columns(k).DataType.Name())
                    If DP = "DATETIME" Then
                        If Not IsDBNull(RT.Rows(J).Item(k)) Then
                            IP = IIf(IsDBNull(RT.Rows(J).Item(k)), "''", "'" & VallavexDate(RT.Rows(J).Item(k)) & "'")
                        Else
                            IP = "''"
                        End If
                    ElseIf InStr(DP, "INT") > 0 Or DP = "DOUBLE" Or DP = "DECIMAL" Or DP = "SINGLE" Then
                        IP = IIf(IsDBNull(RT.Rows(J).Item(k)), 0, RT.Rows(J).Item(k))
                    ElseIf DP = "BOOLEAN" Then
                        If Not IsDBNull(RT.Rows(J).Item(k)) Then
                            IP = IIf(RT.Rows(J).Item(k), "1", "0")
                        Else
                            IP = "0"
                        End If
                    ElseIf DP = "STRING" Then
                        If Not IsDBNull(RT.Rows(J).Item(k)) Then
                            IP = "'" & Replace(RT.Rows(J).Item(k), "'", " ") & "'"
                        Else
                            IP = "''"
                        End If
                    Else
                        IP = ""
                    End If
                    VP = VP & IIf(VP = "", "", ",") & IP
                Next k
                ' Every copied row receives the same MID, so several matching rows would share one
                ' C_Id.
                ExecuteSQL("INSERT INTO U_Company " & NP & " VALUES('COMPANY'," & Val(MID) & "," & VP & ")", CnnSQL)
            Next J
        End If
        RT = Nothing
    End Sub

    ''' <summary>
    ''' Copies the export U_Ass_Year rows for code into CnnSQL under the company id NewCid and a new
    ''' Ass_Id, which is the maximum plus one and is shared by all rows copied in this call. The new
    ''' code is returned through Newcode, which a caller can then pass as NewCode to ImportData.
    ''' </summary>
    Public Sub Transfer_AssImport(ByVal code As String, ByVal oldCID As Double, ByVal NewCid As Double, ByRef Newcode As String)
        strCond = " Where code='" & Trim(Gl_Code) & "' "
        Dim RT As New VallavexTable
        Dim RtHelp As New VallavexTable
        ' Copying starts at column 5; t_type, code, c_id and Ass_Id are supplied explicitly in the
        ' INSERT instead of being copied.
        Dim StartID As Double = 5
        Dim NP As String = ""
        Dim VP As String = ""
        Dim FV As String = ""
        Dim DP As String = ""
        Dim IP As String = ""
        Dim J As Integer
        Dim k As Integer
        Dim m As Double = 0
        RT.OpenTable("SELECT * FROM U_Ass_Year where t_type='ASS_YEAR' and Code = '" & SqlText(Trim(code)) & "'", cnnExport)
        If RT.Rows.Count > 0 Then
            RtHelp.OpenTable("SELECT IsNull(max(Ass_id),0)+1 As MaxID From U_Ass_Year where t_type='ASS_YEAR'", CnnSQL)
            If RtHelp.Rows.Count > 0 Then m = Val(RtHelp.Value(0, "MaxId") & "")
            RtHelp.Dispose()
            For J = 0 To RT.Rows.Count - 1
                FV = ""
                VP = ""
                For k = StartID To RT.Columns.Count - 1
                    DP = UCase(RT.Columns(k).DataType.Name())
                    If DP = "DATETIME" Then
                        ' As in the other transfers, a null date leaves NP empty, so the column is
                        ' left out of the statement.
                        If Not IsDBNull(RT.Rows(J).Item(k)) Then
                            NP = RT.Columns(k).ColumnName
                            IP = IIf(IsDBNull(RT.Rows(J).Item(k)), "''", "'" & VallavexDate((Format(RT.Rows(J).Item(k), "dd-MM-yyyy"))) & "'")
                        End If
                    ElseIf InStr(DP, "INT") > 0 Or DP = "DOUBLE" Or DP = "DECIMAL" Or DP = "SINGLE" Then
                        NP = RT.Columns(k).ColumnName
                        IP = IIf(IsDBNull(RT.Rows(J).Item(k)), 0, RT.Rows(J).Item(k))
                    ElseIf DP = "BOOLEAN" Then
                        NP = RT.Columns(k).ColumnName
                        If Not IsDBNull(RT.Rows(J).Item(k)) Then
                            IP = IIf(RT.Rows(J).Item(k), "1", "0")
                        Else
                            IP = "0"
                        End If
                    ElseIf DP = "STRING" Then
                        NP = RT.Columns(k).ColumnName
                        If Not IsDBNull(RT.Rows(J).Item(k)) Then
                            IP = "'" & Replace(RT.Rows(J).Item(k), "'", " ") & "'"
                        Else
                            IP = "''"
                        End If
                    Else
                        NP = RT.Columns(k).ColumnName
                        IP = ""
                    End If
                    If Trim(NP) <> "" Then
                        VP = VP & IIf(VP = "", "", ",") & QuoteName(NP)
                        FV = FV & IIf(FV = "", "", ",") & IP
                        NP = "" : IP = ""
                    End If
                Next k
                ' In this routine VP holds the column names and FV the values, the reverse of the
                ' naming used in Transfer_Comp.
                VP = "(t_type,code,c_id,Ass_Id," & VP & ")"

                ' Replaces the text <oldCID>Yr with <NewCid>Yr wherever it appears in code; for
                ' example code 3Yr7 with oldCID 3 and NewCid 8 gives 8Yr7.
                Newcode = Replace(code, Val(oldCID) & "Yr", Val(NewCid) & "Yr")

                ExecuteSQL("INSERT INTO U_Ass_Year " & VP & " VALUES('ASS_YEAR','" & SqlText(Trim(Newcode)) & "'," & Val(NewCid) & "," & Val(m) & "," & FV & ")", CnnSQL)

            Next J
        End If
        RT.Dispose()
        RtHelp.Dispose()
    End Sub

#End Region
#Region "Check CA Firm"
    ''' <summary>
    ''' Returns True only when U_CA_Firm holds at least one non-null CF_Name and that count is below
    ''' MultiFirms from the first M_Syctrl row; with MultiFirms 3, a count of 2 gives True, while 3
    ''' or 0 gives False.
    ''' </summary>
    Public Function CheckCAFirm() As Boolean
        Dim Rs As New VallavexTable
        Dim RsT As New VallavexTable
        CheckCAFirm = False
        Rs.OpenTable("SELECT MultiFirms from M_Syctrl", CnnSQL)
        If Rs.Rows.Count > 0 Then
            RsT.OpenTable("SELECT count(CF_Name) as CACOUNT from U_CA_Firm", CnnSQL)
            If RsT.Rows.Count > 0 Then
                If Val(RsT.Value(0, "CACOUNT") & "") <> 0 Then
                    If Val(RsT.Value(0, "CACOUNT") & "") < Val(Rs.Value(0, "MultiFirms") & "") Then
                        CheckCAFirm = True
                    End If
                End If
            End If
        End If
        ' Setting the references to Nothing only releases them; the tables are not disposed here.
        RsT = Nothing : Rs = Nothing
    End Function
#End Region

End Module
