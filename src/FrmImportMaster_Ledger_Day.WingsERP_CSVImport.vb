Imports System.IO
Imports System.Data.OleDb
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the company's masters, vouchers and setup, then reads WingsAcc.csv, built from the
    ''' TxtMaster workbook, adding groups to Maacct2 and their accounts to Maacct_&lt;GlCode&gt;
    ''' through batched multi-row INSERTs.
    ''' </summary>
    Public Sub WingsERP_CSVImport()
        Dim MasterAdded As Boolean

        CreateCSVFor_Wings()

        ' Every table here is emptied for the code before the file is read.
        ExecuteSQL("Delete from Maacct Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from Trvchr_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from setup Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(GlCode) & "'", CnnSQL)
        ExecuteSQL("Delete from U_Misc Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & GlCode & "'", CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & GlCode & "'", CnnSQL)

        Dim AllLines As String() = IO.File.ReadAllLines(Application.StartupPath & "\WingsAcc.csv")
        Pb1.Visible = True
        Pb1.Maximum = AllLines.Length + 1
        Pb1.Minimum = 1
        Pb1.Step = 1
        Pb1.Value = 1
        Dim MdbBankCodeSrl = 1
        Dim RT As VallavexTable
        RT = New VallavexTable
        Dim RT2 As VallavexTable
        RT2 = New VallavexTable

        Dim MsrlMaster As Double = 1
        Dim MsrlAcc As Double = 1

        Dim objReader As System.IO.StreamReader
        objReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\WingsAcc.csv")
        Dim PreMaster As String = ""
        Dim MMId As Double = 0
        Dim StrSQL As String = ""
        Dim ValueInsert As Double = 1
        Do Until objReader.EndOfStream
            Dim strline As String
            Dim CSVLine As String()
            ' Lines are skipped until the one with "Master" in column 3, and the line after that
            ' header is taken; once the header has been seen, each further line with more than one
            ' field is taken.
            Do
                strline = objReader.ReadLine()
                CSVLine = Split(Replace(strline, "'", ""), ",")

                If CSVLine.Length <= 1 Then Continue Do
                If Trim(CSVLine(2)) = "Master" Then
                    MasterAdded = True
                    strline = objReader.ReadLine()
                    CSVLine = Split(Replace(strline, "'", ""), ",")
                    Exit Do
                End If
                If MasterAdded = True Then Exit Do
            Loop Until objReader.EndOfStream
            ' A line with fewer than 10 fields is taken as a record broken across lines and is
            ' joined with the following lines until it reaches 10 fields or the file ends.
            Do
                If CSVLine.Length >= 10 Or objReader.EndOfStream Then Exit Do
                strline = strline & objReader.ReadLine()
                CSVLine = Split(Replace(strline, "'", ""), ",")
            Loop
            ' The file ended before the header or within a record.
            If MasterAdded = False Or CSVLine.Length < 10 Then Continue Do


            ''===========================
            If PreMaster = UCase(Trim(CSVLine(3))) Then GoTo NxtRec
            ' Consecutive rows of one group skip this lookup through PreMaster. The group in
            ' column 4 is matched case-insensitively, and a new one takes the next MsrlMaster as
            ' POS and column 8 as Parent.
            RT.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and upper(rtrim(Name))='" & UCase(Trim(CSVLine(3))) & "'", CnnSQL)
            If RT.Rows.Count = 0 Then
                ExecuteSQL("Insert Into Maacct2 (Name,POS,Code,Parent) VALUES ( '" & Trim(CSVLine(3)) & "'," & MsrlMaster & ",'" & GlCode & "','" & Trim(CSVLine(7)) & "')", CnnSQL)
                MMId = MsrlMaster
                MsrlMaster += 1
            Else
                ' MMId is the group's POS, written into every account that follows until the group
                ' changes.
                MMId = RT.Rows(0)("POS")
            End If
NxtRec:
            PreMaster = UCase(Trim(CSVLine(3)))

            If Trim(CSVLine(2)) = "" Then Continue Do 'Skip Master Lines

            Dim AccountBal As Double = 0

            Dim ContraName As String = ""

            ' Each account becomes one value tuple with M_Id from MsrlAcc, an empty GSTIN and an
            ' amount of 0.
            StrSQL = StrSQL & "(" & MsrlAcc & ",'" & Replace(Replace(Trim(CSVLine(2)), "'", ""), "|", "\") & "'," & MMId & ",'" & GlCode & "',''," & Val(AccountBal) & "),"
            ValueInsert += 1
            ' ValueInsert starts at 1, so the first batch is sent after 999 accounts and each
            ' later batch after 1000.
            If ValueInsert >= 1000 Then
                ' Drops the trailing comma of the last tuple.
                StrSQL = Mid(StrSQL, 1, Len(StrSQL) - 1)
                ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,GSTIN,Amount) values" & StrSQL & "")
                StrSQL = ""
                ValueInsert = 0
            End If
            MsrlAcc += 1
        Loop


        ' Sends the accounts left over after the last full batch.
        If StrSQL <> "" Then
            StrSQL = Mid(StrSQL, 1, Len(StrSQL) - 1)
            ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_Id,Name,POS,Code,GSTIN,Amount) values" & StrSQL & "")
        End If

        PB2.Value = PB2.Maximum
        PB2.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
