' Keeps a SQL Server database, reached over ODBC as CnnSQL, in step with an Access file opened as
' CnnMDB. It reads the server name and login from ini files, creates the JALRIVIA_Audit database
' and its tables when they are absent, adds newer columns, and copies lookup and master rows from
' Access to the server. SQL_Connection has to run first: it calls Set_SettingsFile to fill
' GLSvrName, LoginNM and LoginPwd, calls CreateSQL_Connection to create the database through
' master, and then opens CnnSQL on it; Bulk_Connection reuses the same globals. Create_Tables,
' Alter_Tables and CheckField work on CnnSQL, and the Transfer_ methods also need CnnMDB open.
' Most copy methods compare row counts on both sides, and when the server is behind they empty the
' server table and insert every Access row again, one statement per row.
Imports System.Data.Odbc
''' <summary>
''' The class has no fields of its own. All shared state lives in globals that these methods both
''' read and set (CnnSQL, CnnMDB, CnnHelp, CnnBulk, GLSvrName, GLDbName, LoginNM, LoginPwd, GlCode),
''' so the order in which callers invoke the methods decides which server, database and table names
''' are in effect.
''' </summary>
Public Class ClsDBA
    ''' <summary>
    ''' Writes one Holidays row for every calendar day from FromDate through ToDate inclusive, not
    ''' only for holidays. The date goes into HDate as dd-MMM-yyyy text and the weekday name goes
    ''' into HDisc. Example: a range covering three days gives three rows, with HDisc values such as
    ''' Monday, Tuesday and Wednesday.
    ''' </summary>
    Private Sub CheckDates(ByVal FromDate As Date, ByVal ToDate As Date)
        Dim CurrDate As Date = FromDate
        Dim DayNo As String
        ' Adding a one-day TimeSpan moves the date forward and keeps any time-of-day part that
        ' FromDate carries.
        Dim Duration As TimeSpan = TimeSpan.FromDays(1)

        ' The loop tests its condition only after the insert, so at least one row is written even
        ' when FromDate is already later than ToDate.
        Do
            ' Format with "MMM" writes the month abbreviation of the current culture, and the
            ' server then parses that text back into the datetime HDate column.
            DayNo = Format(CurrDate, "dd-MMM-yyyy")
            ' HDisc gets the English DayOfWeek enum name, because Enum.ToString does not depend on
            ' culture.
            Call ExecuteSQL("Insert Into Holidays (HDate,HDisc) VALUES ('" & DayNo & "','" & CurrDate.DayOfWeek.ToString & "')", CnnSQL)
            CurrDate += Duration
        Loop Until CurrDate > ToDate
    End Sub
    ''' <summary>
    ''' Fills server lookup tables from Access only where the server lacks them, then makes sure the
    ''' Holidays calendar is populated. Each Transfer_Misc and Transfer_All call below also compares
    ''' counts itself, so a call made here does nothing when that table is already up to date.
    ''' </summary>
    Public Sub Transfer_Data()
        Dim Table As New VallavexTable
        Dim TaxLetter As New VallavexTable
        Dim Flag As Boolean = False
        Dim sObj As New clsSave
        Dim i As Integer, j As Integer

        ' STATEC is checked on its own so that a server which already has the other lookups, but
        ' was filled before STATEC existed, still receives STATEC rows.
        Table.OpenTable("SELECT m_desc FROM M_Misc WHERE  m_desc IS NOT NULL AND T_Type='STATEC'", CnnSQL)
        If Table.Rows.Count = 0 Then Call Transfer_Misc("STATEC")
        ' BOOKS acts as the completion marker for the block below, because it is transferred last.
        ' If a run stops partway, BOOKS is still missing and the whole block runs again on the
        ' next call.
        Table.OpenTable("SELECT m_desc FROM M_Misc WHERE  m_desc IS NOT NULL AND T_Type='BOOKS'", CnnSQL)
        If Table.Rows.Count = 0 Then
            Call Transfer_Misc("STATUS")
            Call Transfer_Misc("CITY")
            Call Transfer_Misc("STATE")
            Call Transfer_Misc("TYPE")
            Call Transfer_Misc("NATURE")
            Call Transfer_Misc("TDS")
            Call Transfer_Misc("DEP")
            Call Transfer_Misc("ALAPP")
            Call Transfer_Misc("ALMT")
            Call Transfer_Misc("STAGE")

            Call Transfer_All("U_Permissions")
            Call Transfer_All("U_UserDetails")
            ' TempFlag True makes M_FBT1 recopy whenever the two row counts differ in either
            ' direction. The other tables are recopied only when Access has more rows than the
            ' server.
            Call Transfer_All("M_FBT1", True)
            Call Transfer_All("M_FBT2")
            Call Transfer_All("M_FBT3")
            Call Transfer_All("M_FBT4")
            Call Transfer_All("M_FBTSurcharge")

            Call Transfer_Misc("NOTICE")
            Call Transfer_Misc("BOOKS")
        End If

        ' The count is aliased as aa so that the row value can be read by that name on the next
        ' line.
        Table.OpenTable("Select count(*) as [aa] from Holidays", CnnSQL)
        ' Val gives 0 for an empty or non-numeric count, which also triggers the rebuild. The
        ' fixed six-year range passed below produces 2192 rows (four 365-day years and two 366-day
        ' years), so once the table is filled the count stays above the threshold and the rebuild
        ' does not repeat.
        If Val(Table.Rows(0)("aa").ToString) < 1500 Then
            ' The old rows are cleared first so that regenerating the calendar does not leave a
            ' second row for each day.
            ExecuteSQL("Delete from Holidays", CnnSQL)
            ' The two string literals are converted to Date implicitly when passed to the Date
            ' parameters, and that conversion follows the current culture's parsing rules.
            Call CheckDates("01/JAN/2015", "31/DEC/2020")
        End If
    End Sub
    ''' <summary>
    ''' Copies every column of TableName from Access into the server table of the same name, so both
    ''' sides must use the same column names. Skip rules: without TempFlag the copy is skipped when
    ''' the server already has at least as many rows; with TempFlag and M_FBT1 it is skipped only
    ''' when the counts are equal; with TempFlag and any other table there is no count check and the
    ''' table is always recopied.
    ''' </summary>
    Public Sub Transfer_All(ByVal TableName As String, Optional ByVal TempFlag As Boolean = False)
        Dim Table As New VallavexTable
        Dim Table1 As New VallavexTable
        Dim Fields As String
        Dim FieldType As String
        Dim Values As String
        Dim i As Integer
        Dim j As Integer
        ' m only supplies the starting column index 0 for both For loops, so every column from the
        ' first one on is included.
        Dim m As Double = 0
        Dim Value As String
        Dim CopyData As String
        Dim ColumnAppend As String = ""
        Dim ValueAppend As String = ""
        Dim FieldName As String = ""
        Dim FieldValue As String = ""

        If Not TempFlag Then
            Table.OpenTable("SELECT * FROM " & TableName & " ", CnnMDB)
            Table1.OpenTable("SELECT * FROM " & TableName & " ", CnnSQL)
            If Table.Rows.Count <= Table1.Rows.Count Then
                Table.Dispose()
                Table1.Dispose()
                Exit Sub
            End If
        Else
            If UCase(TableName) = "M_FBT1" Then
                Table.OpenTable("SELECT * FROM " & TableName & " ", CnnMDB)
                Table1.OpenTable("SELECT * FROM " & TableName & " ", CnnSQL)
                If Table.Rows.Count = Table1.Rows.Count Then
                    Table.Dispose()
                    Table1.Dispose()
                    Exit Sub
                End If
            End If
        End If

        ' The whole server table is emptied before any row is inserted, so after this point the
        ' server copy contains only the rows inserted below. No connection is passed, so the
        ' statement runs on ExecuteSQL's default connection.
        Call ExecuteSQL("DELETE FROM " & TableName & " ")
        ' Reloading is needed for the TempFlag paths that never loaded Table above, for example
        ' any TempFlag table other than M_FBT1. On the other paths it simply repeats the earlier
        ' query.
        Table.OpenTable("SELECT * FROM " & TableName & " ", CnnMDB)
        For i = m To Table.Columns.Count - 1
            ' The XMLHEAD column of M_TaxAudit is left out here and in the value loop below. Both
            ' tests must stay identical, or the column list and the value list would have
            ' different lengths.
            If TableName = "M_TaxAudit" And UCase(Table.Columns(i).ColumnName) = "XMLHEAD" Then
            Else
                ' The IIf adds a comma before every name except the first. Example: columns A, B
                ' and C give "A,B,C", which becomes "(A,B,C)" on the following line.
                ColumnAppend = ColumnAppend & IIf(ColumnAppend = "", "", ",") & Table.Columns(i).ColumnName
            End If
        Next
        ColumnAppend = "(" & ColumnAppend & ")"

        For j = 0 To Table.Rows.Count - 1
            ValueAppend = ""
            For i = m To Table.Columns.Count - 1
                If TableName = "M_TaxAudit" And UCase(Table.Columns(i).ColumnName) = "XMLHEAD" Then
                Else
                    ' DataType.Name is the .NET type name in upper case, for example DATETIME,
                    ' INT16, INT32, DOUBLE, BOOLEAN or STRING. Any type containing INT falls into
                    ' the numeric branch, while types such as Decimal or Single reach the final
                    ' Else and contribute an empty value text.
                    FieldType = UCase(Table.Columns(i).DataType.Name)
                    If FieldType = "DATETIME" Then
                        ' A null date becomes the quoted empty literal ''. A non-null date is
                        ' formatted by VallavexDate and wrapped in quotes.
                        CopyData = IIf(IsDBNull(Table.Rows(j)(i)), "''", "'" & VallavexDate(Table.Rows(j)(i)) & "'")
                    ElseIf InStr(FieldType, "INT") > 0 Or FieldType = "DOUBLE" Then
                        ' Null numbers become 0. Non-null numbers are concatenated in their
                        ' default string form, without quotes.
                        CopyData = IIf(IsDBNull(Table.Rows(j)(i)), 0, Table.Rows(j)(i))
                    ElseIf FieldType = "BOOLEAN" Then
                        ' A Boolean becomes 1 or 0 so that it fits a bit column on the server.
                        CopyData = IIf(Table.Rows(j)(i), "1", "0")
                    ElseIf FieldType = "STRING" Then
                        If Not IsDBNull(Table.Rows(j)(i)) Then
                            ' Apostrophes are replaced with a space instead of being doubled, so
                            ' text such as it's arrives on the server as it s. The other copy
                            ' methods in this class double them instead.
                            CopyData = "'" & Replace(Table.Rows(j)(i), "'", " ") & "'"
                        Else
                            CopyData = "''"
                        End If
                    Else
                        CopyData = ""
                    End If
                    ValueAppend = ValueAppend & IIf(ValueAppend = "", "", ",") & CopyData
                End If
            Next
            ' One INSERT is sent per Access row, in the order the Access query returned them.
            Call ExecuteSQL("INSERT INTO " & TableName & ColumnAppend & " VALUES(" & ValueAppend & ")")
        Next

        Table.Dispose()
        Table1.Dispose()
    End Sub
    ''' <summary>
    ''' Copies TableName through a fixed list of nine columns, so the table must have exactly these
    ''' columns on both sides. Text columns are trimmed and have their apostrophes doubled, so their
    ''' content survives unchanged. With TempFlag True there is no count check and the table is
    ''' always recopied. Without TempFlag the copy is skipped when the server already has at least
    ''' as many rows.
    ''' </summary>
    Public Sub Transfer_MRPTDetails(ByVal TableName As String, Optional ByVal TempFlag As Boolean = False)
        Dim Table As New VallavexTable
        Dim Table1 As New VallavexTable
        Dim Fields As String
        Dim FieldType As String
        Dim Values As String
        Dim i As Integer, j As Integer
        Dim m As Double = 0
        Dim Value As String
        Dim CopyData As String
        Dim ColumnAppend As String = ""
        Dim ValueAppend As String = ""
        Dim FieldName As String = ""
        Dim FieldValue As String = ""

        If Not TempFlag Then
            Table.OpenTable("SELECT * FROM " & TableName & " ", CnnMDB)
            Table1.OpenTable("SELECT * FROM " & TableName & " ", CnnSQL)
            If Table.Rows.Count <= Table1.Rows.Count Then
                Table.Dispose()
                Table1.Dispose()
                Exit Sub
            End If
        End If

        Call ExecuteSQL("DELETE FROM " & TableName & " ")
        Table.OpenTable("SELECT * FROM " & TableName & " ", CnnMDB)
        For j = 0 To Table.Rows.Count - 1
            ' Concatenating with empty strings turns DBNull into an empty string before Trim and
            ' Val are applied. Rpt_ID and Rpt_Id2 go through Val, so null or text values become
            ' numbers: for example Val("12abc") gives 12 and an empty value gives 0.
            Call ExecuteSQL("INSERT INTO " & TableName & "(T_Type,CODE,Rpt_ID,Rpt_Id2,Rpt_A,Rpt_B,Rpt_C,Rpt_D,Rpt_Text) values('" & Replace(Trim("" & Table.Rows(j)("T_Type") & ""), "'", "''") & "','" & Replace(Trim("" & Table.Rows(j)("CODE") & ""), "'", "''") & "'," & Val("" & Table.Rows(j)("Rpt_ID") & "") & "," & Val("" & Table.Rows(j)("Rpt_Id2") & "") & ",'" & Replace(Trim("" & Table.Rows(j)("Rpt_A") & ""), "'", "''") & "','" & Replace(Trim("" & Table.Rows(j)("Rpt_B") & ""), "'", "''") & "','" & Replace(Trim("" & Table.Rows(j)("Rpt_C") & ""), "'", "''") & "','" & Replace(Trim("" & Table.Rows(j)("Rpt_D") & ""), "'", "''") & "','" & Replace(Trim("" & Table.Rows(j)("Rpt_Text") & ""), "'", "''") & "')")

        Next

        Table.Dispose()
        Table1.Dispose()
    End Sub
    ''' <summary>
    ''' Mirrors the Access AccountLink table into the server's M_AccountLink table, which has a
    ''' different name. Both counts use count(A_Name), so rows with a null A_Name are not counted on
    ''' either side.
    ''' </summary>
    Private Sub Transfer_AccountLink()
        Dim rsCount1 As Double = 0
        Dim rsCount2 As Double = 0
        Dim odCmd As OdbcDataReader
        Dim rsCount As New VallavexTable

        rsCount.OpenTable("SELECT count(A_Name) as rCount FROM AccountLink ", CnnMDB)
        ' The count is converted implicitly to Double. If there is no result row, the count keeps
        ' its starting value of 0.
        If rsCount.Rows.Count > 0 Then rsCount1 = rsCount.Rows(0)("rCount")

        rsCount.OpenTable("SELECT count(A_Name) as rCount FROM M_AccountLink ", CnnSQL)
        If rsCount.Rows.Count > 0 Then rsCount2 = rsCount.Rows(0)("rCount")
        rsCount.Dispose()

        ' The table is recopied when the counts differ in either direction, or when the server is
        ' empty. When both sides are empty the delete-and-copy still runs and simply inserts
        ' nothing.
        If rsCount1 <> rsCount2 Or rsCount2 = 0 Then
            odCmd = Nothing
            Call ExecuteSQL("DELETE FROM M_AccountLink ")
            ' The ORDER BY fixes the insert order by A_type and then A_Id. Only A_Name, A_Id and
            ' A_Type are carried across.
            Call ExecuteReader("SELECT * FROM AccountLink ORDER BY A_type,A_Id ", odCmd, CnnMDB)
            Do While odCmd.Read
                ' Each value is trimmed and has its apostrophes doubled. A_Id is sent as quoted
                ' text, not as a number.
                Call ExecuteSQL("INSERT INTO M_AccountLink(A_Name,A_Id,A_Type) VALUES('" & Replace(Trim("" & odCmd("A_Name") & ""), "'", "''") & "', '" & Replace(Trim("" & odCmd("A_Id") & ""), "'", "''") & "'  , '" & Replace(Trim("" & odCmd("A_Type") & ""), "'", "''") & "') ")
            Loop
            odCmd.Close()
        Else
            ' This runs only when the counts already match, and it fills a blank or null A_Type
            ' with 'Tally'. Rows that were just copied in the other branch keep whatever A_Type
            ' Access held.
            Call ExecuteSQL("UPDATE M_AccountLink SET A_Type='Tally' WHERE (A_Type IS NULL or A_Type='') ")
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the Access Account table into the server's M_Account table using the same count rule
    ''' as Transfer_AccountLink, but counting by A_Id. Source rows are ordered by A_type, A_pKey and
    ''' A_Order.
    ''' </summary>
    Private Sub Transfer_Account()
        Dim rsCount1 As Double = 0
        Dim rsCount2 As Double = 0
        Dim odCmd As OdbcDataReader
        Dim rsCount As New VallavexTable

        rsCount.OpenTable("SELECT count(A_Id) as rCount FROM Account ", CnnMDB)
        If rsCount.Rows.Count > 0 Then rsCount1 = rsCount.Rows(0)("rCount")

        rsCount.OpenTable("SELECT count(A_Id) as rCount FROM M_Account ", CnnSQL)
        If rsCount.Rows.Count > 0 Then rsCount2 = rsCount.Rows(0)("rCount")
        rsCount.Dispose()

        If rsCount1 <> rsCount2 Or rsCount2 = 0 Then
            odCmd = Nothing
            Dim AddAccount As New VallavexTable
            Call ExecuteSQL("DELETE FROM M_Account ")
            Call ExecuteReader("SELECT * FROM Account ORDER BY A_type,A_pKey,A_Order ", odCmd, CnnMDB)
            Do While odCmd.Read
                ' A_Id is inserted as the raw value without quotes. The Boolean columns go through
                ' IIf to 1 or 0, A_Order, A_Bal and A_pBal go through Val, and the text columns
                ' are trimmed with apostrophes doubled. The column list and the value list must
                ' stay in the same order, which is 17 entries each.
                Call ExecuteSQL("INSERT INTO M_Account(A_Id,A_Name,A_Order,A_pkey,A_Key,A_Path,A_Exp,A_group,A_Desc,A_Bal,A_Deb,A_pBal,A_pDeb,A_Type,A_Format,A_Ledger,A_TempCode) VALUES(" & odCmd("A_Id") & "," & "'" & Replace(Trim("" & odCmd("A_Name") & ""), "'", "''") & "'," & Val("" & odCmd("A_Order") & "") & "," & "'" & Replace(Trim("" & odCmd("A_pkey") & ""), "'", "''") & "'," & "'" & Replace(Trim("" & odCmd("A_Key") & ""), "'", "''") & "'," & "'" & Replace(Trim("" & odCmd("A_Path") & ""), "'", "''") & "'," & IIf(odCmd("A_Exp"), 1, 0) & "," _
                             & IIf(odCmd("A_group"), 1, 0) & "," & "'" & Replace(Trim("" & odCmd("A_Desc") & ""), "'", "''") & "'," & Val("" & odCmd("A_Bal") & "") & "," & IIf(odCmd("A_Deb"), 1, 0) & "," & Val("" & odCmd("A_pBal") & "") & "," & IIf(odCmd("A_pDeb"), 1, 0) & "," & "'" & Replace(Trim("" & odCmd("A_Type") & ""), "'", "''") & "'," & IIf(odCmd("A_Format"), 1, 0) & "," _
                             & IIf(odCmd("A_Ledger"), 1, 0) & ", " & "'" & Replace(Trim("" & odCmd("A_Tempcode") & ""), "'", "''") & "'" & ") ")
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Copies the Misc rows of one type from Access into the server's M_Misc table. The type is
    ''' matched through M_Type on the Access side and T_Type on the server side, and only rows with
    ''' a non-null m_desc are counted or copied.
    ''' </summary>
    Private Sub Transfer_Misc(ByVal rType As String)
        Dim rCount As Double
        Dim rCount1 As Double
        Dim M_CmdSrc As OdbcDataReader = Nothing

        Call ExecuteReader("SELECT count(m_desc) As rCount FROM Misc WHERE  m_desc IS NOT NULL AND M_Type='" & rType & "'", M_CmdSrc, CnnMDB)
        ' When the reader returns no row the count keeps its default of 0. Val turns an empty
        ' value into 0.
        If M_CmdSrc.Read Then rCount = Val("" & M_CmdSrc("rCount") & "")
        ' The reader is closed before the next ExecuteReader call reuses the same variable on the
        ' other connection.
        M_CmdSrc.Close()
        Call ExecuteReader("SELECT count(m_desc) As rCount FROM M_Misc WHERE  m_desc IS NOT NULL AND T_Type='" & rType & "'", M_CmdSrc, CnnSQL)
        If M_CmdSrc.Read Then rCount1 = Val("" & M_CmdSrc("rCount") & "")
        M_CmdSrc.Close()

        ' The copy runs only when the server has fewer rows; a server holding more rows than
        ' Access is left as it is. Example: Access has 12 CITY rows and the server has 10, so all
        ' 10 are deleted and 12 are inserted.
        If rCount1 < rCount Then
            Call ExecuteSQL("DELETE from M_Misc where T_Type='" & Trim(rType) & "'")
            Call ExecuteReader("SELECT m_desc,M_Id,M_F1,M_F2,M_F3 FROM Misc WHERE  m_desc IS NOT NULL AND M_Type='" & rType & "' ORDER BY M_Desc", M_CmdSrc, CnnMDB)
            Do While M_CmdSrc.Read
                ' Only M_Id, M_Desc and M_F1 to M_F3 are copied, so M_F4, M_F5 and M_D1 stay null
                ' on the server. M_Id goes through Val, so a null becomes 0.
                Call ExecuteSQL("INSERT INTO M_Misc(T_Type,M_Id,m_desc,M_F1,m_f2,m_f3) VALUES('" & rType & "'," & Val("" & M_CmdSrc("M_Id") & "") & "," & "'" & Replace(Trim("" & M_CmdSrc("M_Desc") & ""), "'", "''") & "','" & Replace(Trim("" & M_CmdSrc("M_F1") & ""), "'", "''") & "','" & Replace(Trim("" & M_CmdSrc("M_F2") & ""), "'", "''") & "','" & Replace(Trim("" & M_CmdSrc("M_F3") & ""), "'", "''") & "') ")
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Creates each server table only when sysobjects has no user table (xtype 'U') of that name.
    ''' Existing tables are never changed here, except by the ALTER statements near the end of the
    ''' method.
    ''' </summary>
    Public Sub Create_Tables()
        Dim sQuery As String
        Dim sCheck As String
        ' The shared leading columns used by tables that include sPrimary: an identity ID starting
        ' at 1 and stepping by 1, plus T_Type and CODE.
        Dim sPrimary As String = "ID [int] IDENTITY (1, 1) NOT NULL, T_Type [nvarchar] (20) NULL, CODE [nvarchar] (20) NULL "

        Dim vTbl As String = "Eleminate"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([sno]  INT IDENTITY NOT NULL ,[Code] [nVarchar] (50) NULL , [Ty] [nVarchar] (10)  NULL , [Text1] [nVarchar] (10) NULL , [Text2] [nVarchar] (200) NULL , [Text3] [nVarchar] (200) NULL , ) ")

        vTbl = "AccSmry"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([sno]  INT IDENTITY NOT NULL ,[Code] [nVarchar] (50) NULL , [Name] [nVarchar] (200)  NULL , [Total] [nVarchar] (10) NULL , ) ")

        vTbl = "M_Ann_Heading"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE M_Ann_Heading(SNo [float] NULL  ,code [nvarchar] (20) NULL ,T_Type [nvarchar] (20) NULL ,[A_Type] [nvarchar] (60) NULL ,[A_Caption] [ntext] NULL ,[Cd_sno] [float] NULL  ) ")

        vTbl = "U_Misc"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        ' U_Misc has the same columns as M_Misc just below, but with wider text fields: 255
        ' characters for M_F1 to M_F5.
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ", M_Desc [nvarchar] (50) NULL, M_Id [Float] NULL,M_F1 [nvarchar] (255)  NULL,M_F2 [nvarchar] (255)  NULL,M_F3 [nvarchar] (255) NULL,M_F4 [nvarchar] (255) NULL,M_F5 [nvarchar] (255) NULL,[M_D1] [datetime] NULL  )")

        vTbl = "M_Misc"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ", M_Desc [nvarchar] (50) NULL, M_Id [Float] NULL,M_F1 [nvarchar] (50)  NULL,M_F2 [nvarchar] (50)  NULL,M_F3 [nvarchar] (100) NULL,M_F4 [nvarchar] (100) NULL,M_F5 [nvarchar] (100) NULL,[M_D1] [datetime] NULL  )")

        vTbl = "U_Company"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ", [C_Id] [float] NULL , [C_GroupID] [float] NULL , [C_Name] [nvarchar] (60) NULL , [C_Add1] [nvarchar] (30) NULL , [C_Add2] [nvarchar] (30) NULL , [C_Add3] [nvarchar] (30) NULL , [C_City] [nvarchar] (50) NULL , [C_State] [nvarchar] (50) NULL , [C_PinCode] [nvarchar] (10) NULL , [C_Ph1] [nvarchar] (10) NULL , [C_Ph2] [nvarchar] (10) NULL , [C_Mobile] [nvarchar] (10) NULL , [C_Contact] [nvarchar] (50) NULL , [C_Email] [nvarchar] (50) NULL , [C_PAN] [nvarchar] (10) NULL , [C_HOffice] [nvarchar] (100) NULL , [C_BOffice] [nvarchar] (100) NULL , [C_Type] [nvarchar] (50) NULL , [C_Status] [nvarchar] (50) NULL , [R_Date] [datetime] NULL ) ")

        vTbl = "U_Ass_Year"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ", [C_ID] [float] NULL ,[Ass_Id] [int] NULL ,[Ass_Initals] [nvarchar] (50) NULL ,[Ass_From] [datetime] NULL ,[Ass_To] [datetime] NULL ,[Ass_Yr] [nvarchar] (10) NULL ,[Ass_Place] [nvarchar] (50) NULL ,[Ass_Firm] [nvarchar] (50) NULL ,[Ass_By] [nvarchar] (50) NULL ,[Ass_PreYr] [bit] NULL ,[Ass_Name] [nvarchar] (60) NULL ,[Ass_Add1] [nvarchar] (30) NULL ,[Ass_Add2] [nvarchar] (30) NULL ,[Ass_Add3] [nvarchar] (30) NULL ,[Ass_City] [nvarchar] (50) NULL ,[Ass_State] [nvarchar] (50) NULL ,[Ass_PinCode] [nvarchar] (10) NULL ,[Ass_Ph1] [nvarchar] (10) NULL ,[Ass_Ph2] [nvarchar] (10) NULL ,[Ass_Mobile] [nvarchar] (10) NULL ,[Ass_Contact] [nvarchar] (50) NULL ,[Ass_Email] [nvarchar] (50) NULL ,[Ass_PAN] [nvarchar] (10) NULL ,[Ass_HOffice] [nvarchar] (100) NULL ,[Ass_BOffice] [nvarchar] (100) NULL ,[Ass_Type] [nvarchar] (50) NULL ,[Ass_Status] [nvarchar] (50) NULL ,[Ass_Date] [datetime] NULL ,[Ass_CLHearder] [ntext] NULL ,[Ass_CLLetter] [ntext] NULL ,[Ass_Print_BS] [bit] NULL ,[Ass_Print_PL] [bit] NULL ,[Ass_AudDate] [datetime] NULL ,[Ass_TaxDate] [datetime] NULL ,[Ass_AR_BS] [nvarchar] (150) NULL ,[Ass_AR_PL] [nvarchar] (150) NULL ,[Ass_F1_1] [ntext] NULL ,[Ass_F1_2] [ntext] NULL ,[Ass_F2_1] [ntext] NULL ,[Ass_F2_2] [ntext] NULL ,[Ass_F2_3] [ntext] NULL ,[Ass_F3] [ntext] NULL ) ")

        vTbl = "M_Syctrl"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([HardDisk] [bit] NULL ,[YearLock] [bit] NULL ,[SameGroup] [bit] NULL ,[Year] [nvarchar] (15) NULL ,[MultiFirms] [float] NULL ) ")

        vTbl = "U_Sing_Client"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ",[S_Id] [float] NULL ,[S_Client] [nvarchar] (50) NULL ,[S_Desg] [nvarchar] (50) NULL ,[S_Ass_id] [float] NULL ) ")

        vTbl = "U_CA_Partner"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ",[CP_Id] [float] NULL ,[CP_CfId] [float] NULL ,[CP_Name] [nvarchar] (50) NULL ,[CP_Add1] [nvarchar] (30) NULL ,[CP_Add2] [nvarchar] (30) NULL ,[CP_Add3] [nvarchar] (30) NULL ,[CP_City] [nvarchar] (50) NULL ,[CP_Pincode] [nvarchar] (10) NULL ,[CP_Number] [float] NULL ) ")

        sQuery = sPrimary & ",[A_Id] [float] NULL ,[A_Name] [nvarchar] (60) NULL ,[A_Order] [float] NULL ,[A_pKey] [nvarchar] (50) NULL ,[A_Key] [nvarchar] (50) NULL ,[A_Path] [ntext] NULL ,[A_Exp] [bit] NULL ,[A_Group] [bit] NULL ,[A_Desc] [ntext] NULL ,[A_Bal] [float] NULL ,[A_Deb] [bit] NULL ,[A_pBal] [float] NULL ,[A_pDeb] [bit] NULL ,[A_Type] [nvarchar] (50) NULL ,[A_Format] [bit] NULL ,[A_Ledger] [bit] NULL ,[A_TempCode] [nvarchar] (15) NULL "
        vTbl = "U_CA_Firm"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ",[CF_Id]       [float] NULL ,[CF_Name]     [nvarchar] (50) NULL ,[CF_Add1]     [nvarchar] (30) NULL ,[CF_Add2]     [nvarchar] (30) NULL ,[CF_Add3]     [nvarchar] (30) NULL ,[CF_City]     [nvarchar] (50) NULL ,[CF_Pincode]  [nvarchar] (10) NULL ,[CF_Status]   [nvarchar] (1)  NULL ,[CF_Ph1]      [nvarchar] (10) NULL ,[CF_Ph2]      [nvarchar] (10) NULL ,[CF_Letter]      [ntext] NULL ,[CF_Email]    [nvarchar] (50) NULL ) ")

        vTbl = "U_Setting"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(" & sPrimary & ",[S_DrCr] [bit] NULL ,[S_BS] [nvarchar] (100) NULL ,[S_PL] [nvarchar] (100)  NULL ,[S_LHead] [ntext] NULL ,[S_CRHead] [ntext]  NULL ,[S_CLHead] [ntext] NULL ,[S_Comma] [bit] NULL ,[S_3CD1] [bit] NULL ,[S_3CD2] [bit] NULL ,[S_3CD3] [bit] NULL ,[S_CLAddress] [bit] NULL ,[S_3CDType] [nvarchar] (25)  NULL ,[S_Footer] [nvarchar] (25) NULL ,[S_Login] [float] NULL ,[S_Ver] [nvarchar] (100)  NULL ) ")

        vTbl = "U_Permissions"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([ULevelID] [float] NULL ,[ULevelName] [nvarchar] (20) NULL ,[F1] [bit]  NULL ,[F2] [bit]  NULL ,[F3] [bit]  NULL ,[F4] [bit]  NULL ,[F5] [bit]  NULL ,[F6] [bit]  NULL ,[F7] [bit]  NULL ,[F8] [bit]  NULL ) ")

        vTbl = "U_UserDetails"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([UID] [float] NULL ,[UName] [nvarchar] (20) NULL ,[UPwd] [nvarchar] (20) NULL ,[ULevelID] [float] NULL ) ")

        vTbl = "maacct2"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        ' Each default constraint is named from the table name plus a suffix, such as maacct2aa
        ' and maacct2aa2, because a constraint name must be unique across the whole database.
        ' Tables that share the same column layout therefore cannot reuse the same constraint
        ' names.
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([name] [nvarchar] (50) NULL ,[pos] [float] NULL ,[type] [nvarchar] (1) NULL ,[code] [nvarchar] (15) NULL, " _
           & "[Flag] [bit] constraint " & vTbl & "aa default 0," _
           & "[Flag1] [bit] constraint " & vTbl & "aa2 default 0," _
           & "[Flag2] [bit] constraint " & vTbl & "aa3 default 0) ")

        vTbl = "maacct"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([M_id] [float] NULL ,[code] [nvarchar] (15) NULL ,[name] [nvarchar] (50) NULL ,[type] [bit] constraint " & vTbl & "aa1 default 0,[Amount] [float] NULL ,[pos] [float] NULL ,[Name1] [nvarchar] (50) NULL, [Amount1] [float] NULL, [Flag] [bit] constraint " & vTbl & "aa default 0,[Flag1] [bit] constraint " & vTbl & "aa2 default 0,[Flag2] [bit] constraint " & vTbl & "aa3 default 0) ")

        vTbl = "setup"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([code] [nvarchar] (15) NULL ,[type] [nvarchar] (10) NULL ,[name] [nvarchar] (50) NULL ,[Flag] [bit] constraint " & vTbl & "aa default 0) ")

        vTbl = "trvchr"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([M_id] [float] NULL ,[code] [nvarchar] (15) NULL ,[name] [nvarchar] (50) NULL ,[Amount] [float] NULL ,[type] [bit] constraint " & vTbl & "aa1 default 0,[Name1] [nvarchar] (50) NULL, [date1] [datetime] NULL, [narr] [nvarchar] (50) NULL, [vno] [float] NULL ,[u_desc] [ntext] NULL, [CC] [float] NULL, [Flag] [bit] constraint " & vTbl & "aa3 default 0,[Flag1] [bit] constraint " & vTbl & "aa2 default 0,[F269ss] [bit] constraint " & vTbl & "aa4 default 0,[F269T] [bit] constraint " & vTbl & "aa6 default 0) ")

        vTbl = "Holidays"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        ' Holidays has the HDate and HDisc columns that CheckDates fills. s_no numbers the rows as
        ' they are inserted.
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([s_no]  INT IDENTITY NOT NULL ,[HDate] [DateTime]  NULL  ,[HDisc] [nVarchar] (100) NULL   ) ")

        vTbl = "ProcessTable"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([s_no]  INT IDENTITY NOT NULL ,[Proc_Desc] [Varchar] (1000)  NULL  ,[Proc_Error] [nVarchar] (10) NULL, [Proc_Comp] [nVarchar] (10) NULL   ) ")

        vTbl = "maacct22"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([name] [nvarchar] (100) NULL ,[pos] [float] NULL ,[type] [nvarchar] (100) NULL ,[code] [nvarchar] (15) NULL, " _
           & "[Flag] [bit] constraint " & vTbl & "aa default 0," _
           & "[Flag1] [bit] constraint " & vTbl & "aa2 default 0," _
           & "[Flag2] [bit] constraint " & vTbl & "aa3 default 0) ")


        vTbl = "VoucherTypeLink"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([s_no]  INT IDENTITY NOT NULL ,[Code] [nVarchar] (50) NULL , [V_Mstr] [Varchar] (500)  NULL  ,[V_Tran] [nVarchar] (500) NULL, [V_TranAid] [Float]  NULL ,  [V_PSO] [Float]  NULL   ) ")

        ' The standard Tally groups; the Busy import takes a group's head only from these.
        vTbl = "Jalrivia_BSTags"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([TallyHead] [nvarchar] (100) NULL ) ")
        Dim RsTag As New VallavexTable
        ' The list is seeded only when the table is empty, so calling the method again does not
        ' add duplicate rows.
        RsTag.OpenTable("Select TallyHead from " & vTbl, CnnSQL)
        If RsTag.Rows.Count = 0 Then
            For Each TallyHead As String In {"Capital Account", "Loans (Liability)", "Current Liabilities", "Fixed Assets", "Investments", "Current Assets", "Branch / Divisions", "Misc. Expenses (ASSET)", "Suspense A/c", "Sales Accounts", "Purchase Accounts", "Direct Incomes", "Indirect Incomes", "Direct Expenses", "Indirect Expenses", _
                                             "Reserves & Surplus", "Bank OD A/c", "Secured Loans", "Unsecured Loans", "Duties & Taxes", "Provisions", "Sundry Creditors", "Stock-in-Hand", "Deposits (Asset)", "Loans & Advances (Asset)", "Sundry Debtors", "Cash-in-Hand", "Bank Accounts"}
                ' Each name is passed as a value for the ODBC positional marker ? instead of being
                ' spliced into the SQL text. The list holds 28 names.
                ParamCommand("Insert Into " & vTbl & " (TallyHead) VALUES (?)", TallyHead).ExecuteNonQuery()
            Next
        End If

        vTbl = "AccDateWiseDetail"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([s_no]  INT IDENTITY NOT NULL ,[Code] [nVarchar] (50) NULL , [AcID] [Float]  NULL , [AcName] [nVarchar] (200) NULL , [POS] [Float] NULL , [Date1] DateTime  NULL  ,[DateNo] [Float]  NULL, [AmtOp] [Float]  NULL ,  [AmtDr] [Float]  NULL ,  [AmtCr] [Float]  NULL ,  [AmtClose] [Float]  NULL ,  [DayTrans] [Float]  NULL   ) ")

        vTbl = "U_JALRIVIAGeneral"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE U_JALRIVIAGeneral(" & sPrimary & ",[G_type] [nvarchar] (20) NULL ,[G_Text1] [nvarchar] (100) NULL ,[G_Text2] [nvarchar] (255) NULL ,[G_Text3] [nvarchar] (100) NULL ,[G_Text4] [nvarchar] (100) NULL ,[G_Text5] [nvarchar] (100) NULL ,[G_Num1] [float] NULL ,[G_Num2] [float] NULL ,[G_Num3] [float] NULL ,[G_Num4] [float] NULL ,[G_Num5] [float] NULL ,[G_Date1] [datetime] NULL ,[G_Date2] [datetime] NULL ,[G_Date3] [datetime] NULL ,[G_Date4] [datetime] NULL ,[G_Date5] [datetime] NULL  ) ")

        vTbl = "U_GSTR2"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "( [UID]   INT IDENTITY NOT NULL, [Code] [nvarchar] (20) NULL ,[GSTIN] [nvarchar] (100) NULL ,[Supplier] [nvarchar] (255) NULL ,[InvNo] [nvarchar] (100) NULL ,[InvType] [nvarchar] (10) NULL ,[InvDT] [nvarchar] (20) NULL ,[InvValue] [float] NULL ,[PlaceOfSupp] [nvarchar] (100) NULL ,[RevChrg] [nvarchar] (10) NULL ,[Rate] [float] NULL ,[TaxValue] [float] NULL ,[IntTax] [float] NULL ,[CenTax] [float] NULL ,[StaTax] [float] NULL ,[Cess] [float] NULL ,[RetStatus] [nvarchar] (50) NULL , [MatchUnMatch] [nvarchar] (50) NULL  ) ")

        vTbl = "ProcessRSF"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "( [UID]   INT IDENTITY NOT NULL, [Code] [nvarchar] (20) NULL ,[T_Type] [nvarchar] (20) NULL ,[text1] [nvarchar] (500) NULL ,[text2] [nvarchar] (50) NULL ,[text3] [nvarchar] (50) NULL ,[text4] [nvarchar] (50) NULL ,[text5] [nvarchar] (50) NULL ,[text6] [nvarchar] (50) NULL ,[text7] [nvarchar] (50) NULL ,[text8] [nvarchar] (50) NULL ,[text9] [nvarchar] (50) NULL ,[text10] [nvarchar] (50) NULL ,[text11] [nvarchar] (50) NULL ,[text12] [nvarchar] (50) NULL ,[text13] [nvarchar] (50) NULL ,[text14] [nvarchar] (50) NULL ,[text15] [nvarchar] (50) NULL ,) ")

        vTbl = "TallyData"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([UID] INT IDENTITY NOT NULL, [Code]  [NVARCHAR] (20) NULL, [CentPlant]    [NVARCHAR] (50) NULL, [CePl_Period]  [NVARCHAR] (1000) NULL, [Pur_Doc]      [NVARCHAR] (50) NULL, [Item]         [NVARCHAR] (10) NULL, [DocDate]      [DateTime]  NULL, [DocOrgDate]   [NVARCHAR] (20) NULL, [VendCode]     [NVARCHAR] (10) NULL,[VendName]     [NVARCHAR] (100) NULL,[Material]     [NVARCHAR] (10) NULL,[ShortTxt]     [NVARCHAR] (500) NULL,[Unit]         [NVARCHAR] (50) NULL,[O_Qty]        [FLOAT] NULL, [Net_Pr]       [FLOAT] NULL, [NetOrdVal]    [FLOAT] NULL, [Plant]        [NVARCHAR] (10) NULL,[PurGrp]       [NVARCHAR] (10) NULL, [TaxCode]      [NVARCHAR] (10) NULL, [Material_Grp] [NVARCHAR] (100) NULL ) ")

        vTbl = "CentPlantData"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([UID] INT IDENTITY NOT NULL, [Code]  [NVARCHAR] (20) NULL, [CentPlant]    [NVARCHAR] (50) NULL, [CePl_Period]  [NVARCHAR] (1000) NULL, [Pur_Doc]      [NVARCHAR] (50) NULL, [Item]         [NVARCHAR] (10) NULL, [DocDate]      [DateTime]  NULL, [DocOrgDate]   [NVARCHAR] (20) NULL, [VendCode]     [NVARCHAR] (10) NULL,[VendName]     [NVARCHAR] (100) NULL,[Material]     [NVARCHAR] (10) NULL,[ShortTxt]     [NVARCHAR] (500) NULL,[Unit]         [NVARCHAR] (50) NULL,[O_Qty]        [FLOAT] NULL, [Net_Pr]       [FLOAT] NULL, [NetOrdVal]    [FLOAT] NULL, [Plant]        [NVARCHAR] (10) NULL,[PurGrp]       [NVARCHAR] (10) NULL, [TaxCode]      [NVARCHAR] (10) NULL, [Material_Grp] [NVARCHAR] (100) NULL ) ")

        vTbl = "CentPlantProcess"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([UID] INT IDENTITY NOT NULL, [Code]  [NVARCHAR] (20) NULL, [CentPlant]    [NVARCHAR] (50) NULL, [CePl_Period]  [NVARCHAR] (1000) NULL, [Txt1]         [NVARCHAR] (50) NULL, [Txt2]         [NVARCHAR] (50) NULL, [Txt3]         [NVARCHAR] (50) NULL, [Txt4]         [NVARCHAR] (50) NULL, [Txt5]         [NVARCHAR] (50) NULL, [Txt6]         [NVARCHAR] (50) NULL, [Txt7]         [NVARCHAR] (50) NULL, [Txt8]         [NVARCHAR] (50) NULL, [Txt9]         [NVARCHAR] (50) NULL, [Txt10]        [NVARCHAR] (50) NULL, [Num1]         [FLOAT] NULL, [Num2]         [FLOAT] NULL, [Num3]        [FLOAT] NULL, [Num4]        [FLOAT] NULL, [Num5]         [FLOAT] NULL, [Num6]        [FLOAT] NULL, [Num7]        [FLOAT] NULL, [Num8]         [FLOAT] NULL, [Num9]        [FLOAT] NULL, [Num10]       [FLOAT] NULL, [Num11]        [FLOAT] NULL, [Num12]         [FLOAT] NULL, [Num13]        [FLOAT] NULL, [Num14]         [FLOAT] NULL, [Num15]        [FLOAT] NULL ) ")

        vTbl = "CentPlantPurData"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "( UID          INT IDENTITY NOT NULL, " _
                                & " Code         NVARCHAR (20) NULL, " _
                                & " CentPlant    NVARCHAR (50) NULL, " _
                                & " CePl_Period  NVARCHAR (1000) NULL, " _
                                & " PlantRegion NVARCHAR (50) NULL, " _
                                & " CompCode NVARCHAR (20) NULL, " _
                                & " FiscalYr NVARCHAR (20) NULL, " _
                                & " InvDocNoMIRO NVARCHAR (20) NULL, " _
                                & " InvDocItemMIRO NVARCHAR (20) NULL, " _
                                & " DocType NVARCHAR (20) NULL, " _
                                & " DocTypeDesc NVARCHAR (50) NULL, " _
                                & " InvQty Float NULL, " _
                                & " InvUOM NVARCHAR (20) NULL, " _
                                & " GrQty Float NULL, " _
                                & " VendRegion NVARCHAR (20) NULL, " _
                                & " BussPlace NVARCHAR (50) NULL, " _
                                & " VendInv NVARCHAR (50) NULL, " _
                                & " PostingDate      DATETIME NULL, " _
                                & " OrgPostingDate   NVARCHAR (20) NULL, " _
                                & " DocDate      DATETIME NULL, " _
                                & " OrgDocDate   NVARCHAR (20) NULL, " _
                                & " InvText     NVARCHAR (1000) NULL, " _
                                & " PODocType     NVARCHAR (100) NULL, " _
                                & " PODesc     NVARCHAR (100) NULL, " _
                                & " VendCode     NVARCHAR (20) NULL, " _
                                & " VendGSTIN     NVARCHAR (20) NULL, " _
                                & " Currency     NVARCHAR (10) NULL, " _
                                & " TaxCode     NVARCHAR (10) NULL, " _
                                & " HospUnit     NVARCHAR (10) NULL, " _
                                & " HospUnitNM     NVARCHAR (100) NULL, " _
                                & " StorageLoc     NVARCHAR (20) NULL, " _
                                & " MIROEntryDate      DATETIME NULL, " _
                                & " OrgMIROEntryDate   NVARCHAR (20) NULL, " _
                                & " Refer   NVARCHAR (20) NULL, " _
                                & " PurInfoRec   NVARCHAR (20) NULL, " _
                                & " PONo   NVARCHAR (20) NULL, " _
                                & " POItemNo   NVARCHAR (20) NULL, " _
                                & " MaterialDocNo     NVARCHAR (10) NULL, " _
                                & " PODate DATETIME NULL , " _
                                & " POItemCate FLOAT NULL , " _
                                & " POCrtBy NVARCHAR (20) NULL, " _
                                & " InvAccDoc     NVARCHAR (10) NULL, " _
                                & " Material     NVARCHAR (20) NULL, " _
                                & " MaterialGrp     NVARCHAR (10) NULL, " _
                                & " MaterialTy     NVARCHAR (10) NULL, " _
                                & " PurGrp     NVARCHAR (10) NULL, " _
                                & " HSNNo     NVARCHAR (10) NULL, " _
                                & " MaterialDesc     NVARCHAR (500) NULL, " _
                                & " VendName     NVARCHAR (100) NULL, " _
                                & " VendState     NVARCHAR (20) NULL, " _
                                & " Rate        FLOAT NULL, " _
                                & " BasicPrice       FLOAT NULL, " _
                                & " InvGrossAmt    FLOAT NULL, " _
                                & " UnPlanDelCost    FLOAT NULL, " _
                                & " CustDuty    FLOAT NULL, " _
                                & " EDCessBCD    FLOAT NULL, " _
                                & " HSCessBCD    FLOAT NULL, " _
                                & " CHAcharge   FLOAT NULL," _
                                & " Fright    FLOAT NULL, " _
                                & " Insur    FLOAT NULL, " _
                                & " IGSTValCr    FLOAT NULL, " _
                                & " IGSTBaseCr    FLOAT NULL, " _
                                & " IGSTRateCr    FLOAT NULL, " _
                                & " IGSTValNonCr    FLOAT NULL, " _
                                & " IGSTBaseNonCr    FLOAT NULL, " _
                                & " IGSTRateNonCr    FLOAT NULL, " _
                                & " IGSTValAVD   FLOAT NULL, " _
                                & " IGSTBaseAVD   FLOAT NULL, " _
                                & " IGSTRateAVD   FLOAT NULL, " _
                                & " CGSTValCr    FLOAT NULL, " _
                                & " CGSTBaseCr    FLOAT NULL, " _
                                & " CGSTRateCr    FLOAT NULL, " _
                                & " CGSTValNonCr   FLOAT NULL, " _
                                & " CGSTBaseNonCr   FLOAT NULL, " _
                                & " CGSTRateNonCr    FLOAT NULL, " _
                                & " SGSTValCr    FLOAT NULL, " _
                                & " SGSTBaseCr    FLOAT NULL, " _
                                & " SGSTRateCr    FLOAT NULL, " _
                                & " SGSTValNonCr   FLOAT NULL, " _
                                & " SGSTBaseNonCr   FLOAT NULL, " _
                                & " SGSTRateNonCr    FLOAT NULL, " _
                                & " UTGSTValCr    FLOAT NULL, " _
                                & " UTGSTBaseCr    FLOAT NULL, " _
                                & " UTGSTRateCr    FLOAT NULL, " _
                                & " UTGSTValNonCr   FLOAT NULL, " _
                                & " UTGSTBaseNonCr   FLOAT NULL, " _
                                & " UTGSTRateNonCr    FLOAT NULL, " _
                                & " PanNo     NVARCHAR (20) NULL, " _
                                & " TaxCodeDescr     NVARCHAR (200) NULL, " _
                                & " CostCenter   NVARCHAR (20) NULL, " _
                                & " NetOrder    FLOAT NULL, " _
                                & " ProfitCenter     NVARCHAR (20) NULL ) ")

        vTbl = "CentPlantSaleData"
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "( UID          INT IDENTITY NOT NULL, " _
                                & " Code         NVARCHAR (20) NULL, " _
                                & " CentPlant    NVARCHAR (50) NULL, " _
                                & " CePl_Period  NVARCHAR (1000) NULL, " _
                                & " PlantRegion NVARCHAR (50) NULL, " _
                                & " CompCode NVARCHAR (20) NULL, " _
                                & " FiscalYr NVARCHAR (20) NULL, " _
                                & " InvDocNoMIRO NVARCHAR (20) NULL, " _
                                & " InvDocItemMIRO NVARCHAR (20) NULL, " _
                                & " DocType NVARCHAR (20) NULL, " _
                                & " DocTypeDesc NVARCHAR (50) NULL, " _
                                & " InvQty Float NULL, " _
                                & " InvUOM NVARCHAR (20) NULL, " _
                                & " GrQty Float NULL, " _
                                & " VendRegion NVARCHAR (20) NULL, " _
                                & " BussPlace NVARCHAR (50) NULL, " _
                                & " VendInv NVARCHAR (50) NULL, " _
                                & " PostingDate      DATETIME NULL, " _
                                & " OrgPostingDate   NVARCHAR (20) NULL, " _
                                & " DocDate      DATETIME NULL, " _
                                & " OrgDocDate   NVARCHAR (20) NULL, " _
                                & " InvText     NVARCHAR (1000) NULL, " _
                                & " PODocType     NVARCHAR (100) NULL, " _
                                & " PODesc     NVARCHAR (100) NULL, " _
                                & " VendCode     NVARCHAR (20) NULL, " _
                                & " VendGSTIN     NVARCHAR (20) NULL, " _
                                & " Currency     NVARCHAR (10) NULL, " _
                                & " TaxCode     NVARCHAR (10) NULL, " _
                                & " HospUnit     NVARCHAR (10) NULL, " _
                                & " HospUnitNM     NVARCHAR (100) NULL, " _
                                & " StorageLoc     NVARCHAR (20) NULL, " _
                                & " MIROEntryDate      DATETIME NULL, " _
                                & " OrgMIROEntryDate   NVARCHAR (20) NULL, " _
                                & " Refer   NVARCHAR (20) NULL, " _
                                & " PurInfoRec   NVARCHAR (20) NULL, " _
                                & " PONo   NVARCHAR (20) NULL, " _
                                & " POItemNo   NVARCHAR (20) NULL, " _
                                & " MaterialDocNo     NVARCHAR (10) NULL, " _
                                & " PODate DATETIME NULL , " _
                                & " POItemCate FLOAT NULL , " _
                                & " POCrtBy NVARCHAR (20) NULL, " _
                                & " InvAccDoc     NVARCHAR (10) NULL, " _
                                & " Material     NVARCHAR (20) NULL, " _
                                & " MaterialGrp     NVARCHAR (10) NULL, " _
                                & " MaterialTy     NVARCHAR (10) NULL, " _
                                & " PurGrp     NVARCHAR (10) NULL, " _
                                & " HSNNo     NVARCHAR (10) NULL, " _
                                & " MaterialDesc     NVARCHAR (500) NULL, " _
                                & " VendName     NVARCHAR (100) NULL, " _
                                & " VendState     NVARCHAR (20) NULL, " _
                                & " Rate        FLOAT NULL, " _
                                & " BasicPrice       FLOAT NULL, " _
                                & " InvGrossAmt    FLOAT NULL, " _
                                & " UnPlanDelCost    FLOAT NULL, " _
                                & " CustDuty    FLOAT NULL, " _
                                & " EDCessBCD    FLOAT NULL, " _
                                & " HSCessBCD    FLOAT NULL, " _
                                & " CHAcharge   FLOAT NULL," _
                                & " Fright    FLOAT NULL, " _
                                & " Insur    FLOAT NULL, " _
                                & " IGSTValCr    FLOAT NULL, " _
                                & " IGSTBaseCr    FLOAT NULL, " _
                                & " IGSTRateCr    FLOAT NULL, " _
                                & " IGSTValNonCr    FLOAT NULL, " _
                                & " IGSTBaseNonCr    FLOAT NULL, " _
                                & " IGSTRateNonCr    FLOAT NULL, " _
                                & " IGSTValAVD   FLOAT NULL, " _
                                & " IGSTBaseAVD   FLOAT NULL, " _
                                & " IGSTRateAVD   FLOAT NULL, " _
                                & " CGSTValCr    FLOAT NULL, " _
                                & " CGSTBaseCr    FLOAT NULL, " _
                                & " CGSTRateCr    FLOAT NULL, " _
                                & " CGSTValNonCr   FLOAT NULL, " _
                                & " CGSTBaseNonCr   FLOAT NULL, " _
                                & " CGSTRateNonCr    FLOAT NULL, " _
                                & " SGSTValCr    FLOAT NULL, " _
                                & " SGSTBaseCr    FLOAT NULL, " _
                                & " SGSTRateCr    FLOAT NULL, " _
                                & " SGSTValNonCr   FLOAT NULL, " _
                                & " SGSTBaseNonCr   FLOAT NULL, " _
                                & " SGSTRateNonCr    FLOAT NULL, " _
                                & " UTGSTValCr    FLOAT NULL, " _
                                & " UTGSTBaseCr    FLOAT NULL, " _
                                & " UTGSTRateCr    FLOAT NULL, " _
                                & " UTGSTValNonCr   FLOAT NULL, " _
                                & " UTGSTBaseNonCr   FLOAT NULL, " _
                                & " UTGSTRateNonCr    FLOAT NULL, " _
                                & " PanNo     NVARCHAR (20) NULL, " _
                                & " TaxCodeDescr     NVARCHAR (200) NULL, " _
                                & " CostCenter   NVARCHAR (20) NULL, " _
                                & " NetOrder    FLOAT NULL, " _
                                & " ProfitCenter     NVARCHAR (20) NULL ) ")

        ' These statements run on every call, whether or not the columns already exist.
        Call ExecuteSQL("ALTER TABLE CentPlantSaleData Add  ValuaCode  nvarchar(50)")
        Call ExecuteSQL("ALTER TABLE CentPlantSaleData Add  ValuaTxt  nvarchar(500)")


        Call ExecuteSQL("ALTER TABLE CentPlantSaleData Alter Column PoNO  nvarchar(50)")
        Call ExecuteSQL("ALTER TABLE CentPlantPurData Alter Column PoNO  nvarchar(50)")
        ' Update_ClosingBalance gives these rows the voucher kind of their voucher number.
        For Each CentPlant As String In {"CentPlantSaleData", "CentPlantPurData"}
            ' Add_NewFields probes each column first and adds it only when it is missing, so this
            ' loop can run on every call. Both tables end up with a Vno float column and a
            ' VTypeMstr text column.
            Add_NewFields("Vno", CentPlant, "Float")
            Add_NewFields("VTypeMstr", CentPlant, "nvarchar(50)")
        Next

        ' The table name carries the GlCode value as a suffix, so each code gets its own voucher
        ' table. GlCode must be set before this method runs. The constraint names below also
        ' include vTbl, which keeps them unique for each per-code table.
        vTbl = "trvchr_" & GlCode
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "([M_id] [float] NULL ,[code] [nvarchar] (15) NULL ,[name] [nvarchar] (200) NULL ,[Amount] [float] NULL ,[type] [bit] constraint " & vTbl & "aa1 default 0,[Name1] [nvarchar] (200) NULL, [date1] [datetime] NULL, [narr] [nvarchar] (200) NULL, [vno] [float] NULL ,[u_desc] [ntext] NULL, [CC] [float] NULL, [Flag] [bit] constraint " & vTbl & "aa3 default 0,[Flag1] [bit] constraint " _
                            & vTbl & "aa2 default 0,[F269ss] [bit] constraint " _
                            & vTbl & "aa4 default 0,[F269T] [bit] constraint " _
                            & vTbl & "aa6 default 0," _
                            & " [ENTEREDBY]  NVARCHAR (100) NULL," _
                            & " [AccountID]  NVARCHAR (10) NULL," _
                            & " [V_Type]     NVARCHAR (100) NULL," _
                            & " [Pos]        FLOAT NULL," _
                            & " [U_Desc2]    NVARCHAR (3000) NULL," _
                            & " [PartyGSTIN] NVARCHAR (50) NULL," _
                            & " [RefDT]      DATETIME NULL," _
                            & " [RefNo]      NVARCHAR (500) NULL," _
                            & " [OrgVno]     NVARCHAR (50) NULL," _
                            & " [OrgVType]   NVARCHAR (50) NULL," _
                            & " [VTypeMstr]  NVARCHAR (50) NULL," _
                            & " [PosType]    NVARCHAR (50) NULL ) ")


        Call ExecuteSQL("ALTER TABLE CentPlantSaleData Add  ValuaCode  nvarchar(50)")
        Call ExecuteSQL("ALTER TABLE CentPlantSaleData Add  ValuaTxt  nvarchar(500)")


        Call ExecuteSQL("ALTER TABLE CentPlantSaleData Alter Column PoNO  nvarchar(50)")
        Call ExecuteSQL("ALTER TABLE CentPlantPurData Alter Column PoNO  nvarchar(50)")

        vTbl = "Maacct_" & GlCode
        sCheck = "IF NOT EXISTS (SELECT * from sysobjects where name='" & vTbl & "' and xtype='U') "
        ' Unlike maacct, this per-code table stores Amount and Amount1 as numeric(17,2), defaults
        ' type to 1, and uses unnamed defaults, so the server generates the constraint names.
        Call ExecuteSQL(sCheck & "CREATE TABLE " & vTbl & "(	M_id         FLOAT NULL, " _
                                & " code         NVARCHAR (15) NULL, " _
                                & " name         NVARCHAR (100) NULL, " _
                                & " type         BIT  DEFAULT ((1)) NULL, " _
                                & " Amount       NUMERIC (17,2) NULL, " _
                                & " pos          FLOAT NULL, " _
                                & " Name1        NVARCHAR (50) NULL, " _
                                & " Amount1      NUMERIC (17,2) NULL, " _
                                & " Flag         BIT  DEFAULT ((0)) NULL, " _
                                & " Flag1        BIT  DEFAULT ((0)) NULL, " _
                                & " Flag2        BIT  DEFAULT ((0)) NULL, " _
                                & " GSTIN        NVARCHAR (50) NULL, " _
                                & " VoucherEntry BIT NULL, " _
                                & " LastVType    VARCHAR (50) NULL, " _
                                & " LastVType2   VARCHAR (50) NULL, " _
                                & " LastVNo      FLOAT NULL, " _
                                & " Cash         FLOAT NULL, " _
                                & " Bank         FLOAT NULL, " _
                                & " Other        FLOAT NULL, " _
                                & " Sales        FLOAT NULL, " _
                                & " CreditOther  FLOAT NULL, " _
                                & " PosType      VARCHAR (20) NULL, " _
                                & " PAN          VARCHAR (10) NULL  )")
        ' Widening PAN after creation also reaches per-code tables that already existed, which the
        ' IF NOT EXISTS create above skips.
        Call ExecuteSQL("ALTER TABLE Maacct_" & GlCode & " Alter Column PAN  nvarchar(30)")


    End Sub
    ''' <summary>
    ''' Upgrades the server schema in three parts: a few fixed column changes, then the columns
    ''' listed in the Access NEWField table from the lowest missing Id upward, then a fixed list of
    ''' ALTER statements that run on every call.
    ''' </summary>
    Public Sub Alter_Tables()
        Dim DeskLet As OdbcDataReader = Nothing
        Dim NewFlag As Double = 0

        Call ExecuteSQL("ALTER TABLE U_Setting add   S_PrnProPlant_FixAss  Bit")
        Call ExecuteSQL("ALTER TABLE U_JALRIVIAGeneral ALTER Column G_Text2  nvarchar(2000)")
        Call ExecuteSQL("ALTER TABLE U_Company add CIN  nvarchar(25)")

        ' NEWField rows are probed newest first. The loop stops at the first field that already
        ' exists on the server, and NewFlag keeps the Id of the last missing one it saw, which is
        ' the lowest missing Id above the existing one. Example: with Ids 1 to 10 and fields up to
        ' 7 present, 10, 9 and 8 fail the probe and NewFlag becomes 8; 7 passes and the loop ends.
        ' Without the Access database (CnnMDB) there is no NEWField list and nothing is probed.
        Call ExecuteReader("SELECT D_Table,D_Field,Id,d_desc FROM NEWField WHERE D_Table IS NOT NULL AND D_Field Is NOT NULL ORDER BY id DESC", DeskLet, CnnMDB)
        Do While DeskLet IsNot Nothing AndAlso DeskLet.Read()
            ' CheckField runs the SELECT on CnnSQL. Table and field names come straight from the
            ' NEWField row.
            If CheckField("SELECT " & DeskLet("D_Field") & " FROM " & DeskLet("D_Table") & "") Then
                Exit Do
            Else
                NewFlag = Val("" & DeskLet("Id") & "")
            End If
        Loop

        If NewFlag > 0 Then
            ' The second pass reads rows in ascending Id order from NewFlag upward and skips any
            ' row without a D_Type. Column additions are therefore applied in the order of their
            ' Ids.
            Call ExecuteReader("SELECT D_Table,D_Field,D_Type,d_desc FROM NEWField WHERE D_Table IS NOT NULL AND D_Field Is NOT NULL AND D_Type IS NOT NULL AND ID >=" & NewFlag & " ORDER BY ID ", DeskLet, CnnMDB)
            Do While DeskLet.Read
                ' Bit columns get DEFAULT 0. On SQL Server such a default fills only later
                ' inserts, while existing rows of a nullable column stay NULL, which is why an
                ' UPDATE follows.
                If DeskLet("d_type").ToString.Trim.ToUpper = "Bit".ToUpper Then
                    Call ExecuteSQL("ALTER TABLE " & DeskLet("D_Table") & " ADD " & DeskLet("D_Field") & "  " & DeskLet("D_Type") & "  Default 0")
                    ' S_DECIMAL in U_Setting is the one bit field set to 1 on existing rows; every
                    ' other bit field added here is set to 0.
                    If DeskLet("D_Table").ToString.ToUpper = "U_SETTING" And DeskLet("D_Field").ToString.ToUpper = "S_DECIMAL" Then
                        Call ExecuteSQL("update " & DeskLet("D_Table") & " set " & DeskLet("D_Field") & " = 1")
                    Else
                        Call ExecuteSQL("update " & DeskLet("D_Table") & " set " & DeskLet("D_Field") & " = 0")
                    End If
                Else
                    ' Other types are added without a default, so existing rows hold NULL in the
                    ' new column.
                    Call ExecuteSQL("ALTER TABLE " & DeskLet("D_Table") & " ADD " & DeskLet("D_Field") & "  " & DeskLet("D_Type"))
                End If
            Loop
        End If

        'Sept 16th 2016
        Call ExecuteSQL("ALTER TABLE Trvchr Add ENTEREDBY  nvarchar(100)")
        ' Like the statement above it, this block runs unconditionally on every call and adds or
        ' widens columns on the shared tables Trvchr, ProcessTable, Holidays, AccSmry, Maacct,
        ' Maacct2, Maacct22 and U_GSTR2, not on the per-code tables.
        Call ExecuteSQL("ALTER TABLE Trvchr Add AccountID  nvarchar(10)")
        Call ExecuteSQL("ALTER TABLE Trvchr Add V_Type  nvarchar(100)")
        Call ExecuteSQL("ALTER TABLE ProcessTable Add Sno  Float")
        Call ExecuteSQL("Alter Table Trvchr Alter Column Name1 nvarchar(200) ")
        Call ExecuteSQL("Alter Table Trvchr Alter Column Name nvarchar(200) ")
        Call ExecuteSQL("Alter Table Holidays Add Code nvarchar(20) ")
        Call ExecuteSQL("Alter Table Holidays Add Disc nvarchar(100) ")
        Call ExecuteSQL("ALTER TABLE Trvchr Add Pos  Float")
        Call ExecuteSQL("ALTER TABLE AccSmry Add Grp  nvarchar(10) ")
        Call ExecuteSQL("ALTER TABLE AccSmry Add POS  Float ")
        Call ExecuteSQL("Alter Table ProcessTable  Alter Column Proc_Error nVarchar(20)")
        Call ExecuteSQL("ALTER TABLE ProcessTable Add Grp  nVarchar(10) ")
        Call ExecuteSQL("ALTER TABLE ProcessTable Add ExpCol  nVarchar(10) ")
        Call ExecuteSQL("ALTER TABLE Maacct2 Add Parent  nVarchar(100) NULL ")
        Call ExecuteSQL("ALTER TABLE Maacct alter Column Name  nVarchar(100) NULL ")
        Call ExecuteSQL("Alter Table Trvchr Add U_Desc2 nvarchar(1000) ")
        Call ExecuteSQL("Alter Table Maacct Add GSTIN nvarchar(50) ")
        Call ExecuteSQL("Alter Table Trvchr Add PartyGSTIN nvarchar(50) ")
        Call ExecuteSQL("Alter Table Trvchr Add RefDT DateTime ")
        Call ExecuteSQL("Alter Table Trvchr Add RefNo nvarchar(500) ")
        Call ExecuteSQL("ALTER TABLE ProcessTable Add ElemNo  nVarchar(10) ")
        Call ExecuteSQL("ALTER TABLE ProcessTable Add Eliminate  nVarchar(10) ")
        Call ExecuteSQL("Alter Table Trvchr Add OrgVno nvarchar(50) ")
        Call ExecuteSQL("Alter Table U_GSTR2 Add ImpFrom nvarchar(50) ")
        Call ExecuteSQL("Alter Table U_GSTR2 Add ImpType nvarchar(50) ")
        Call ExecuteSQL("Alter Table Trvchr alter column U_Desc2 nvarchar(3000) Null")
        Call ExecuteSQL("Alter Table Trvchr Add OrgVType nvarchar(50) Null")
        Call ExecuteSQL("Alter Table Maacct22 Add Parent1 nvarchar(100) Null")
        Call ExecuteSQL("ALTER TABLE Maacct2 alter Column Name  nVarchar(100) NULL ")
    End Sub
    ''' <summary>
    ''' With AddFlag True, the column is added only when CheckField cannot select it. A bit column
    ''' gets DEFAULT 0 and existing rows are then set to 0; any other type is added without a
    ''' default. With AddFlag False, the existing column's type is changed with ALTER COLUMN and no
    ''' probe is made.
    ''' </summary>
    Public Sub Add_NewFields(ByVal fldName As String, ByVal TblName As String, ByVal d_type As String, Optional ByVal AddFlag As Boolean = True)
        If AddFlag Then 'To Add new Field
            If CheckField("SELECT " & fldName & " FROM " & TblName & "") Then
                Exit Sub
            End If

            If d_type.ToUpper = "Bit".ToUpper Then
                Call ExecuteSQL("ALTER TABLE " & TblName & " ADD " & fldName & "  " & d_type & "  Default 0")
                Call ExecuteSQL("update " & TblName & " set " & fldName & " = 0")
            Else
                Call ExecuteSQL("ALTER TABLE " & TblName & " ADD " & fldName & "  " & d_type)
            End If
        Else ' To Alter Existing Column/Field
            Call ExecuteSQL("ALTER TABLE " & TblName & " ALTER Column " & fldName & "  " & d_type)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when Qry executes on CnnSQL without raising an exception, and False on any
    ''' exception. That includes a closed connection or a missing table, so False does not only mean
    ''' that a column is absent. The reader is closed at once so the connection is free for the next
    ''' command.
    ''' </summary>
    Public Function CheckField(ByVal Qry As String) As Boolean
        Dim dbTable As String
        Dim TestCmd As OdbcCommand
        Dim ValidateField As OdbcDataReader

        TestCmd = New OdbcCommand(Qry, CnnSQL)
        Try
            ValidateField = TestCmd.ExecuteReader
            ValidateField.Close()
            CheckField = True
        Catch ex As Exception
            CheckField = False
        End Try
    End Function
    ''' <summary>
    ''' Creates the JALRIVIA_Audit database when master has no database of that name. It uses a
    ''' separate short-lived connection to master and leaves GLDbName set to Master until
    ''' SQL_Connection replaces it. Every error is swallowed, so a failure here shows up only later
    ''' when CnnSQL tries to open the database.
    ''' </summary>
    Private Sub CreateSQL_Connection()
        Dim CreateCnn As OdbcConnection = New OdbcConnection
        Dim sCmd As OdbcCommand
        Dim Query As String
        Dim ConStr As String

        GLDbName = "Master"
        ' When no server name has been read, nothing is attempted.
        If GLSvrName <> "" Then
            ConStr = "Driver={SQL Server};server=" & GLSvrName & ";app=Microsoft Data Access Components;database=" & GLDbName & ";uid=" & Trim(LoginNM) & ";pwd=" & Trim(LoginPwd)
            Try
                CreateCnn.ConnectionString = ConStr
                If CreateCnn.State <> ConnectionState.Open Then
                    CreateCnn.Open()
                    sCmd = New OdbcCommand
                    sCmd.Connection = CreateCnn

                    ' FILENAME is resolved by the SQL Server service, so the data file goes into
                    ' the application's startup path as that path exists on the server's own disk.
                    Query = "IF NOT EXISTS (SELECT * FROM master..sysdatabases WHERE Name = 'JALRIVIA_Audit')" & vbCrLf & "CREATE DATABASE JALRIVIA_Audit ON ( NAME = JALRIVIA_dat,FILENAME = '" & Application.StartupPath & "\JALRIVIA_Audit.mdf')"
                    sCmd.CommandText = Query
                    sCmd.ExecuteNonQuery()
                    CreateCnn.Close()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads the settings, makes sure the database exists, and then opens CnnSQL on JALRIVIA_Audit.
    ''' It returns True only when the connection is opened by this call. An empty server name or a
    ''' failed open, which is reported in a message box, gives False.
    ''' </summary>
    Public Function SQL_Connection() As Boolean
        Dim ConStr As String

        Set_SettingsFile()

        Call CreateSQL_Connection()

        ' GLDbName is set before the connection string is built, and Bulk_Connection later reads
        ' the same value.
        GLDbName = "JALRIVIA_Audit"
        If GLSvrName <> "" Then
            ' The ODBC string sets a 360-second connection timeout and passes the trimmed login
            ' name and password from the settings.
            ConStr = "Driver={SQL Server};server=" & GLSvrName & ";Connection Timeout=360;app=Microsoft Data Access Components;database=" & GLDbName & ";uid=" & Trim(LoginNM) & ";pwd=" & Trim(LoginPwd)
            Try
                CnnSQL.ConnectionString = ConStr
                If CnnSQL.State <> ConnectionState.Open Then
                    CnnSQL.Open()
                    Return True
                End If
            Catch ex As Exception
                MsgBox("[" & ex.Message & "]" & vbCrLf & " Error in SQL Connection.", MsgBoxStyle.Critical, GLMDATitle & ":- Information")
            End Try
        End If
        SQL_Connection = False
    End Function
    ''' <summary>
    ''' Opens CnnBulk, the SqlClient connection SqlBulkCopy writes through, on the server, database
    ''' and login of CnnSQL (SQL_Connection reads them first), with encryption off.
    ''' </summary>
    Public Sub Bulk_Connection()
        ' Any failure is reported in a message box and nothing is returned, so a caller can only
        ' learn the outcome from CnnBulk.State.
        Try
            CnnBulk.ConnectionString = "Server=" & GLSvrName & ";Database=" & GLDbName & ";User ID=" & Trim(LoginNM) & ";Password=" & Trim(LoginPwd) & ";Encrypt=False"
            If CnnBulk.State <> ConnectionState.Open Then CnnBulk.Open()
        Catch ex As Exception
            MsgBox("[" & ex.Message & "]" & vbCrLf & " Error in SQL Connection.", MsgBoxStyle.Critical, GLMDATitle & ":- Information")
        End Try
    End Sub
    ''' <summary>
    ''' Opens CnnMDB on the file JALRIVIA.mmm in the startup folder through the Access ODBC driver.
    ''' When the connection is already open it returns True before touching the connection string.
    ''' Errors are shown with the full exception text, and the method then returns False.
    ''' </summary>
    Public Function MDB_Connection() As Boolean
        Dim ConStr As String

        ConStr = "DBQ=" & Application.StartupPath & "\JALRIVIA.mmm;DefaultDir=" & Application.StartupPath & ";Driver={Microsoft Access Driver (*.mdb)};DriverId=25;FIL=MS Access;" & "FILEDSN=" & Application.StartupPath & "\Temp.dsn;MaxBufferSize=2048;MaxScanRows=8;PageTimeout=5;PWD=" & "YOUR_MDB_PASSWORD;SafeTransactions=0;Threads=3;UID=admin;UserCommitSync=Yes;"

        Try
            If CnnMDB.State = ConnectionState.Open Then Return True
            CnnMDB.ConnectionString = ConStr
            If CnnMDB.State <> ConnectionState.Open Then
                CnnMDB.Open()
                Return True
            End If
        Catch ex As Exception
            MsgBox("[" & ex.ToString & "]" & vbCrLf & " Error in MDB Connection.", MsgBoxStyle.Critical, GLMDATitle & ":- Information")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Works the same way as MDB_Connection, but opens CnnHelp on MDAHELP.mdb in the startup
    ''' folder.
    ''' </summary>
    Public Function CnnHelp_Connection() As Boolean
        Dim ConStr As String

        ConStr = "DBQ=" & Application.StartupPath & "\MDAHELP.mdb;DefaultDir=" & Application.StartupPath & ";Driver={Microsoft Access Driver (*.mdb)};DriverId=25;FIL=MS Access;" & "FILEDSN=" & Application.StartupPath & "\Temp.dsn;MaxBufferSize=2048;MaxScanRows=8;PageTimeout=5;PWD=" & "YOUR_MDB_PASSWORD;SafeTransactions=0;Threads=3;UID=admin;UserCommitSync=Yes;"

        Try
            If CnnHelp.State = ConnectionState.Open Then Return True
            CnnHelp.ConnectionString = ConStr
            If CnnHelp.State <> ConnectionState.Open Then
                CnnHelp.Open()
                Return True
            End If
        Catch ex As Exception
            MsgBox("[" & ex.ToString & "]" & vbCrLf & " Error in JalriviaHelp Connection.", MsgBoxStyle.Critical, GLMDATitle & ":- Information")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads Setting.ini line by line and returns the last line read, because each pass of the loop
    ''' overwrites TempSvr. Example: a file with the lines a and b returns b. If the file is missing
    ''' or cannot be read, the exception is caught and TempSvr is returned as it stood.
    ''' </summary>
    Private Function GetSvrName() As String
        Dim FilePath As String
        Dim FileObj As System.IO.FileInfo
        Dim TextFile As System.IO.FileStream
        Dim SvrText As System.IO.StreamReader
        Dim SvrName As String
        Dim TempSvr As String = ""

        FilePath = Application.StartupPath & "\Setting.ini"
        FileObj = New System.IO.FileInfo(FilePath)
        SvrName = ""
        Try
            TextFile = New System.IO.FileStream(FilePath, IO.FileMode.Open)
            SvrText = New System.IO.StreamReader(TextFile)

            Do While SvrText.Peek > -1
                TempSvr = SvrText.ReadLine
            Loop
            SvrText.Close()
            TextFile.Close()
            Return TempSvr
        Catch ex As Exception
            Return TempSvr
        End Try
    End Function
    ''' <summary>
    ''' Loads LoginNM and LoginPwd from the last line of Login.ini, split on #. Example: the line
    ''' user#secret gives a name of user and a password of secret. When the file does not exist, the
    ''' login becomes sa with an empty password.
    ''' </summary>
    Private Sub GetUserName()
        Dim FilePath As String
        Dim FileObj As System.IO.FileInfo
        Dim TextFile As System.IO.FileStream
        Dim UsrText As System.IO.StreamReader
        Dim UsrName As String
        Dim TempUsr() As String = {}

        FilePath = Application.StartupPath & "\Login.ini"
        FileObj = New System.IO.FileInfo(FilePath)
        UsrName = ""
        Try
            If Not FileObj.Exists Then
                LoginNM = "sa"
                LoginPwd = ""
            Else
                TextFile = New System.IO.FileStream(FilePath, IO.FileMode.Open)
                UsrText = New System.IO.StreamReader(TextFile)

                Do While UsrText.Peek > -1
                    TempUsr = Split(UsrText.ReadLine, "#")
                Loop
                ' A last line with no # leaves TempUsr with a single entry, so reading TempUsr(1)
                ' throws. The catch then keeps the name that was just set and leaves LoginPwd
                ' unchanged. An empty file leaves TempUsr empty, so neither value changes.
                LoginNM = TempUsr(0)
                LoginPwd = TempUsr(1)
                UsrText.Close()
                TextFile.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Settings.ini is the file read at the end of the method. When it is missing, it is either
    ''' created with default values or filled from Setting.ini and Login.ini, depending on whether
    ''' Setting.ini exists. The variable names are crossed: objfileInfo1 refers to Setting.ini and
    ''' objfileInfo refers to Settings.ini.
    ''' </summary>
    Public Sub Set_SettingsFile()
        Dim setIni As New clsIniFile
        Dim sPath As String
        Dim sPath1 As String
        Dim objfileInfo As System.IO.FileInfo
        Dim objfileInfo1 As System.IO.FileInfo
        Dim fs As System.IO.FileStream
        Dim CharValue As String = ""

        sPath = Application.StartupPath & "\Setting.ini"
        sPath1 = Application.StartupPath & "\Settings.ini"

        objfileInfo1 = New System.IO.FileInfo(sPath)
        objfileInfo = New System.IO.FileInfo(sPath1)

        Try
            If Not objfileInfo.Exists Then
                If Not objfileInfo1.Exists Then
                    ' Neither ini file exists, so a new Settings.ini is written with this
                    ' machine's name as the server, the login sa with an empty password, and the
                    ' startup folder as the server path.
                    fs = New System.IO.FileStream(sPath1, IO.FileMode.CreateNew)
                    fs.Close()
                    fs = Nothing

                    setIni.INIFileName = sPath1
                    setIni.WriteValue("Server", "ServerNM", System.Environment.MachineName)
                    setIni.WriteValue("Login", "LogName", "sa")
                    setIni.WriteValue("Login", "LogPwd", "")
                    setIni.WriteValue("Server", "ServerPath", Application.StartupPath)
                    setIni = Nothing
                Else
                    ' Only Setting.ini exists, so its server name and the Login.ini credentials
                    ' are carried into the new Settings.ini. GetUserName must run before LoginNM
                    ' and LoginPwd are written.
                    fs = New System.IO.FileStream(sPath1, IO.FileMode.CreateNew)
                    fs.Close()
                    fs = Nothing

                    Call GetUserName()

                    setIni.INIFileName = sPath1
                    ' A server name of (local) is replaced with this machine's name, so the stored
                    ' value names the machine explicitly.
                    setIni.WriteValue("Server", "ServerNM", Replace(GetSvrName(), "(local)", System.Environment.MachineName))
                    setIni.WriteValue("Login", "LogName", LoginNM)
                    ' The startup folder is written as the server path only when Settings.ini does
                    ' not already hold one.
                    If Trim(setIni.GetValue("Server", "ServerPath")) = "" Then
                        setIni.WriteValue("Server", "ServerPath", Application.StartupPath)
                    End If
                    setIni.WriteValue("Login", "LogPwd", LoginPwd)
                    setIni = Nothing
                End If
            End If

            ' The globals are cleared before they are read again, so a failed read leaves them
            ' blank instead of holding stale values. A blank GLSvrName makes SQL_Connection skip
            ' connecting.
            GLSvrPath = ""
            GLSvrName = ""
            LoginNM = ""
            LoginPwd = ""

            Dim rsIniObj As New clsIniFile
            rsIniObj.INIFileName = sPath1
            GLSvrName = rsIniObj.GetValue("Server", "ServerNM")
            GLSvrPath = rsIniObj.GetValue("Server", "Serverpath")
            LoginNM = rsIniObj.GetValue("Login", "LogName")
            LoginPwd = rsIniObj.GetValue("Login", "LogPwd")
            ' GLFarVi and GLMDAxls are read from the JALRIVIA section of Settings.ini. Any error
            ' in this method is swallowed, so these and the globals above may stay blank.
            GLFarVi = rsIniObj.GetValue("JALRIVIA", "Farvision")
            GLMDAxls = rsIniObj.GetValue("JALRIVIA", "MDAxls")
            rsIniObj = Nothing
        Catch ex As Exception
        End Try
    End Sub
End Class
