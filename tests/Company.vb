''' <summary>
''' The test company in the audit database, set up as the start leaves it once an import code is
''' accepted (tests begin behind that check): its code, year and tables, with no rows of its own.
''' </summary>
Public Module Company
    Public Const Code As String = "T01"

    Public Sub Prepare()
        If CnnSQL.State <> ConnectionState.Open Then Call New ClsDBA().SQL_Connection()
        If CnnBulk.State <> ConnectionState.Open Then Call New ClsDBA().Bulk_Connection()
        GlCode = Code
        GLId = 901
        GLSt_Date = #4/1/2023#
        GLEd_Date = #3/31/2024#
        GLAss_Yr = "2024-25"
        Call New ClsDBA().Create_Tables()
        Call New ClsDBA().Alter_Tables()
        For Each Table In {"Maacct", "Maacct2", "Maacct22", "Trvchr", "AccSmry", "AccDateWiseDetail", "VoucherTypeLink", "TallyData", "M_Misc", "U_Misc"}
            ExecuteSQL("Delete from " & Table & " Where Code='" & Code & "'", CnnSQL)
        Next
        ExecuteSQL("Delete from Maacct_" & Code, CnnSQL)
        ExecuteSQL("Delete from Trvchr_" & Code, CnnSQL)
    End Sub

    ''' <summary>The rows a query returns through the program's own table reader.</summary>
    Public Function Rows(ByVal Sql As String) As DataTable
        Dim Table As New VallavexTable
        Table.OpenTable(Sql, CnnSQL)
        Return Table
    End Function
End Module
