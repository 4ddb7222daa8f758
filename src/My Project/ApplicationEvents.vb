Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Opens the database, takes the company and the import type from the row of the import code
        ''' (the first argument) and the company's year, and makes sure its tables and their later columns exist. Without
        ''' such a row GLImpType stays empty and the import screen refuses the code.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim Dba As New ClsDBA
            Dim Row As DataRow
            Dba.SQL_Connection()
            Dba.Bulk_Connection()
            If e.CommandLine.Count > 0 Then GLLicCode = e.CommandLine(0)
            Row = ReadRow("SELECT Code, M_F1 FROM M_Misc WHERE T_Type='IMP_RND' AND M_Desc=? AND M_F1=?", GLLicCode, Mid(GLLicCode, 13))
            If Row Is Nothing Then Exit Sub
            GlCode = Trim(Row("Code") & "")
            GLImpType = Trim(Row("M_F1") & "")
            Row = ReadRow("SELECT C_ID, Ass_From, Ass_To, Ass_Yr FROM U_Ass_Year WHERE Code=?", GlCode)
            If Row IsNot Nothing Then
                GLId = Val(Row("C_ID") & "")
                GLSt_Date = Row("Ass_From")
                GLEd_Date = Row("Ass_To")
                GLAss_Yr = Trim(Row("Ass_Yr") & "")
            End If
            Dba.Create_Tables()
            Dba.Alter_Tables()
        End Sub

        ''' <summary>The first row of a query whose ? marks take the values, or Nothing.</summary>
        Private Function ReadRow(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataRow
            Dim Tbl As New DataTable
            Try
                Call New Odbc.OdbcDataAdapter(ParamCommand(Sql, Values)).Fill(Tbl)
            Catch ex As Exception
            End Try
            If Tbl.Rows.Count = 0 Then Return Nothing
            Return Tbl.Rows(0)
        End Function
    End Class
End Namespace
