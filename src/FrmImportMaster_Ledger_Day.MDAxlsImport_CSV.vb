Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Performs the same import as MDAxlsImport, but from a '|'-separated text file FN that is read
    ''' twice. The first pass adds missing groups to Maacct2, and the second writes accounts to
    ''' Maacct_GlCode in batches of 1000. Field 0 is the account name, 1 the opening amount, 2 the
    ''' group, 4 the GSTIN and 5 the PAN. Before any reading, the code's rows are deleted from the
    ''' master, group, voucher, setup, summary and related tables.
    ''' </summary>
    Public Sub MDAxlsImport_CSV(ByVal FN As String)
        Dim Recno As Double
        Dim kk As Integer
        Dim GrpReader As System.IO.StreamReader
        Dim AccReader As System.IO.StreamReader
        Dim FileData As String
        Dim MaxId As Double
        Dim POS As Double
        Dim rsTemp As VallavexTable
        Dim rsTemp1 As VallavexTable
        Dim OleLnRd As String
        Dim OleLnRdData() As String
        Dim OleLnRdData_ As String()
        Dim Amount As Double
        ' SqlPart only assembles the DELETE text: GlCode appears once as the table-name suffix and
        ' once in the WHERE filter.
        Dim SqlPart(4) As String
        SqlPart(0) = "Delete from Maacct_"
        SqlPart(1) = GlCode
        SqlPart(2) = " Where Code='"
        SqlPart(3) = GlCode
        SqlPart(4) = "'"
        ExecuteSQL(SqlPart(0) & SqlPart(1) & SqlPart(2) & SqlPart(3) & SqlPart(4), CnnSQL)
        ExecuteSQL("Delete from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        SqlPart(0) = "Delete from Trvchr"
        SqlPart(1) = GlCode
        SqlPart(2) = " Where Code='"
        SqlPart(3) = GlCode
        SqlPart(4) = "'"
        ExecuteSQL(SqlPart(0) & SqlPart(1) & SqlPart(2) & SqlPart(3) & SqlPart(4), CnnSQL)
        ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)

        ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)
        rsTemp = New VallavexTable
        rsTemp1 = New VallavexTable
        POS = 0
        ' POS and MaxId continue after the highest existing values for the code, or start at 1
        ' when none remain.
        rsTemp1.OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        If rsTemp1.Rows.Count > 0 Then POS = rsTemp1.Rows(0).Item("Pos")
        MaxId = 0
        rsTemp1.OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & GlCode & "  Where Code='" & GlCode & "'", CnnSQL)
        If rsTemp1.Rows.Count > 0 Then MaxId = rsTemp1.Rows(0).Item("Mid")
        GrpReader = My.Computer.FileSystem.OpenTextFileReader(FN)
        Do While Not GrpReader.EndOfStream
ReadNextLine:
            OleLnRd = GrpReader.ReadLine
            ' Apostrophes are stripped from the whole line before splitting, so every field used
            ' in the SQL text below is already free of them.
            OleLnRdData = Split(Replace(OleLnRd, "'", ""), "|")

            Recno = Recno + 1
            ' The first line, and any line whose first field is the "Account Name" heading, is
            ' skipped by jumping back to read the next line; Recno counts both.
            If Recno = 1 Or OleLnRdData(0) = "Account Name" Then GoTo ReadNextLine
            ' A line whose first field is empty, such as a blank line, adds no group.
            If OleLnRdData(0) = "" Then Continue Do

            rsTemp.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & OleLnRdData(2) & "'", CnnSQL)
            If rsTemp.Rows.Count = 0 Then
                If OleLnRdData(0) <> "" Then
                    ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES (" & _
                     " '" & OleLnRdData(2) & "'," & _
                              POS & ",'" & GlCode & "')", CnnSQL)
                    POS = POS + 1
                End If
            End If
        Loop
        kk = 0
        ' Recno restarts so the second pass skips the header line again.
        Recno = 0
        FileData = ""
        AccReader = My.Computer.FileSystem.OpenTextFileReader(FN)
        Do While Not AccReader.EndOfStream
ReadNextDataLine:
            OleLnRd = AccReader.ReadLine
            OleLnRdData_ = Split(Replace(OleLnRd, "'", ""), "|")
            Recno = Recno + 1
            ' The same header test as the first pass, so both passes see exactly the same data
            ' lines.
            If Recno = 1 Or OleLnRdData_(0) = "Account Name" Then GoTo ReadNextDataLine
            If OleLnRdData_(0) <> "" Then
                rsTemp.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name='" & OleLnRdData_(2) & "'", CnnSQL)
                If rsTemp.Rows.Count > 0 Then
                    Amount = 0
                    ' An empty amount field leaves Amount at 0; otherwise the text is converted to
                    ' Double on assignment.
                    If OleLnRdData_(1) <> "" Then Amount = OleLnRdData_(1)
                    ' Tuple values follow the INSERT column list, with POS taken from the group's
                    ' Maacct2 row; field 3 is not used.
                    FileData = FileData & "(" & _
                        MaxId & ",'" & Replace(OleLnRdData_(0), "'", "") & "','" & rsTemp.Rows(0).Item("POS").ToString & "','" & GlCode & "','" & Replace(OleLnRdData_(4), "'", "") & "','" & Replace(OleLnRdData_(5), "'", "") & "'," & Val(Amount) & "),"
                    kk = kk + 1
                    ' Every 1000 tuples the list, minus its trailing comma, is inserted and
                    ' cleared.
                    If kk >= 1000 Then
                        FileData = Mid(FileData, 1, Len(FileData) - 1)
                        ExecuteSQL("Insert Into Maacct_" & GlCode & "  (M_Id,Name,POS,Code,GSTIN,PAN,Amount) VALUES " & FileData & "")
                        FileData = ""
                        kk = 0
                    End If

                    MaxId = MaxId + 1
                End If
            End If

        Loop
        ' The last partial batch is written here, once the second read reaches end of stream.
        If Not FileData = "" Then
            FileData = Mid(FileData, 1, Len(FileData) - 1)
            ExecuteSQL("Insert Into Maacct_" & GlCode & "  (M_Id,Name,POS,Code,GSTIN,PAN,Amount) VALUES " & FileData & "")
        End If

        PB2.Value = PB2.Maximum
        PB2.Refresh()
        System.Windows.Forms.Application.DoEvents()

    End Sub


End Class
