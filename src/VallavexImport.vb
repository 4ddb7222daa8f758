Imports System.Data.OleDb
Imports System.Data.Odbc

Partial Friend Class VallavexImport

    ''' <summary>
    ''' Import_Tally checks this right after FillTable_TallyXML_MASTER. When it is True, the import
    ''' is abandoned before the ledger file is read or any row is stored.
    ''' </summary>
    Public XLSErr As Boolean

    ''' <summary>
    ''' Every FillTable_* and Data_Busy* routine starts here, and all of them call rS.Rows.Add
    ''' positionally, so values must keep the order Name, Dr, Cr, Type. In Type, "G" marks a group
    ''' heading and "A" an account; Store_Import and Store_ImportXML treat only a trimmed "G" as a
    ''' heading.
    ''' </summary>
    Public Sub SetFields_Tally(ByRef rS As VallavexTable)
        rS.Clear()

        rS.Columns.Add("Name", System.Type.GetType("System.String"))
        rS.Columns.Add("Dr", System.Type.GetType("System.Double"))
        rS.Columns.Add("Cr", System.Type.GetType("System.Double"))
        rS.Columns.Add("Type", System.Type.GetType("System.String"))
    End Sub

    ''' <summary>
    ''' A missing file returns at once with rS untouched, and the caller still goes on to store
    ''' whatever rS holds. Excel is started only to learn the first worksheet's name; the rows
    ''' themselves are read through the Jet OLE DB provider.
    ''' </summary>
    Public Sub FillTable_XLS(ByRef rS As VallavexTable, ByVal FilePath As String)
        Dim rFile As New IO.FileInfo(FilePath)
        If rFile.Exists = False Then
            rFile = Nothing
            Exit Sub
        End If
        rFile = Nothing

        Dim dtsXL As DataSet
        Dim oDa As OleDbDataAdapter
        Dim oConnExcel As OleDbConnection


        SetFields_Tally(rS)
        dtsXL = New DataSet
        Dim App, ws As Object
        App = CreateObject("Excel.Application")
        Dim sheetname As String = ""

        ''Open the desired workbook
        ws = App.Workbooks.Open(FilePath).Worksheets.Item(1)
        sheetname = ws.name
        ' The workbook is closed and Excel quit before the Jet connection below opens the same
        ' file.
        App.Workbooks.Close()
        App.Quit()
        App = Nothing
        ws = Nothing
        ''End of Excel Loading CODE to find first sheet name

        oConnExcel = New OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0;data source=" & FilePath & ";Extended Properties=Excel 8.0;")
        oConnExcel.Open()
        ' The Jet Excel driver exposes a worksheet as a table named with a trailing "$", so
        ' "[Sheet1$]" selects the whole first sheet, with its first row taken as column names.
        oDa = New OleDbDataAdapter("select * from [" & sheetname & "$]", oConnExcel)
        oDa.Fill(dtsXL)
        Dim i As Integer

        For i = 0 To dtsXL.Tables(0).Rows.Count - 1
            ' Spreadsheet columns map as 0 to Type, 1 to Name, 2 to Dr and 3 to Cr. Appending ""
            ' turns an empty cell into an empty string, which Val reads as 0.
            rS.Rows.Add(dtsXL.Tables(0).Rows(i).Item(1) & "", Val(dtsXL.Tables(0).Rows(i).Item(2) & ""), Val(dtsXL.Tables(0).Rows(i).Item(3) & ""), dtsXL.Tables(0).Rows(i).Item(0) & "")
        Next

        oConnExcel.Close()
        dtsXL.Dispose()
        oDa.Dispose()
    End Sub

    ''' <summary>
    ''' Each line is fixed width: one character for Type, 30 for Name, 14 for Dr, and the rest of
    ''' the line (width -1) for Cr. TextFieldParser trims fields by default, so padding around the
    ''' name or amounts does not reach rS.
    ''' </summary>
    Private Sub FillTable_SDF(ByRef rS As VallavexTable, ByVal FilePath As String)

        SetFields_Tally(rS)


        Dim currentRecord() As String

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FilePath)

            MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.FixedWidth
            MyReader.SetFieldWidths(1, 30, 14, -1)


            While Not MyReader.EndOfData
                Try
                    currentRecord = MyReader.ReadFields()
                    rS.Rows.Add(currentRecord(1), Val(currentRecord(2)), Val(currentRecord(3)), currentRecord(0))
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    ' A line that does not fit the widths raises MalformedLineException. The
                    ' message box is shown and the loop goes on with the next line, so one bad
                    ' line does not stop the import.
                    MsgBox("[SDF] Line " & ex.Message & " is not valid and will be skipped.")
                End Try
            End While
        End Using


    End Sub

    ''' <summary>
    ''' Removes every "Rs." from the file in place and keeps the untouched original as ClientPath
    ''' &amp; "_1", which FillTable_IIT copies back once it has read the cleaned file. For example,
    ''' "Cash Rs.1200" becomes "Cash 1200".
    ''' </summary>
    Private Sub CreateNewCSVFile(ByVal ClientPath As String)
        Dim mSrcFS As New IO.FileStream(ClientPath, IO.FileMode.Open, IO.FileAccess.Read)
        Dim _sp As New System.IO.FileInfo(ClientPath)
        ' The backup is taken before anything is rewritten; the True flag overwrites a backup left
        ' by an earlier run.
        _sp.CopyTo(ClientPath + "_1", True)

        ' Windows file names ignore case, so "_dup" here and "_Dup" below name the same file;
        ' deleting it first lets FileMode.CreateNew succeed.
        Dim mFI As New IO.FileInfo(ClientPath & "_dup")
        If mFI.Exists Then
            mFI.Delete()
        End If

        Dim mFS As New IO.FileStream(ClientPath & "_Dup", IO.FileMode.CreateNew)
        Dim mSW As New IO.StreamWriter(mFS)
        Dim mSR As New IO.StreamReader(mSrcFS)
        Dim LineReadFromFile As String

        While mSR.Peek > -1
            LineReadFromFile = mSR.ReadLine()
            mSW.WriteLine(Replace(LineReadFromFile, "Rs.", ""))

        End While
        ' Closing the reader also releases mSrcFS, and closing the writer flushes the cleaned
        ' text. Both must happen before CopyTo overwrites ClientPath with the cleaned copy.
        mSR.Close()
        mSW.Close()

        mFI.CopyTo(ClientPath, True)
        mFI.Delete()
    End Sub

    ''' <summary>
    ''' Reads a comma-separated report through the ODBC text driver, with the folder acting as the
    ''' database and the file name as the table. Each change in column 3 opens a new "G" group row,
    ''' and each row's columns 6 and 7 become one account row under it holding the net balance. The
    ''' file is cleaned by CreateNewCSVFile first and restored from its "_1" backup at the end.
    ''' </summary>
    Private Sub FillTable_IIT(ByRef rS As VallavexTable, ByVal rPath As String, ByRef flg As Boolean)

        ' This must run before the connection opens, because the driver reads the file as it
        ' stands on disk.
        CreateNewCSVFile(rPath)
        flg = True
        Dim _cn As New System.Data.Odbc.OdbcConnection()
        Dim _dat As VallavexTable
        Dim _str As String = ""

        SetFields_Tally(rS)

        Dim rFile As New IO.FileInfo(rPath)
        Dim _fn As String = rFile.Name
        rFile = Nothing

        ' DirectoryInfo on the file path lets Parent give the folder holding the file. From here
        ' on rPath is that folder, both for dbq and for locating the backup at the end.
        Dim rDir As New IO.DirectoryInfo(rPath)
        rPath = rDir.Parent.FullName

        Dim _cs As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};dbq=" & rPath & ";defaultdir=" & rPath & ";driverid=27;extensions=txt,csv,tab,asc;fil=text;filedsn=" & Application.StartupPath & "\Tempcsv.dsn;maxbuffersize=2048;maxscanrows=25;pagetimeout=5;safetransactions=0;threads=3;uid=admin;usercommitsync=Yes"

        _cn.ConnectionString = _cs
        If _cn.State <> ConnectionState.Open Then _cn.Open()
        _dat = New VallavexTable
        ' The table name is the bare file name, for example "tb.csv" inside the folder above.
        _dat.OpenTable("SELECT * from " & _fn, _cn)

        If (_dat.Rows.Count > 0) Then
            Dim _s As String
            Dim _org_drAmt As Double
            Dim _org_crAmt As Double
            Dim _org_bal As Double
            Dim i As Integer


            For i = 0 To _dat.Rows.Count - 1
                ' A group row is emitted whenever the trimmed column 3 differs, ignoring case,
                ' from the previous group, so rows must arrive grouped together. A group that
                ' reappears after another one yields a second "G" row with the same name.
                If _str = "" Then
                    _str = Trim(_dat.Value(i, 3))
                    rS.Rows.Add(_str, 0, 0, "G")
                ElseIf _str.Trim.ToUpper <> Trim(_dat.Value(i, 3)).ToUpper Then
                    _str = Trim(_dat.Value(i, 3))
                    rS.Rows.Add(_str, 0, 0, "G")
                End If
                _s = Trim(_dat.Value(i, 5))
                _org_drAmt = Val(_dat.Value(i, 6))
                _org_crAmt = Val(_dat.Value(i, 7))

                ' Only the net amount is kept, on the side of its sign. Dr 500 and Cr 200 give 300
                ' in Dr; Dr 100 and Cr 400 give -300, stored as 300 in Cr; equal amounts give 0 in
                ' Cr.
                _org_bal = _org_drAmt - _org_crAmt
                If Val(_org_bal) > 0 Then
                    rS.Rows.Add(_s, Val(_org_bal), 0, "")
                Else
                    rS.Rows.Add(_s, 0, Val(_org_bal) * -1, "")
                End If
            Next
            _dat.Dispose()
        End If

        _cn.Close()
        _cn = Nothing

        ' Puts the original file, with its "Rs." text, back in place and removes the backup made
        ' by CreateNewCSVFile.
        Dim _bakFile As New IO.FileInfo(rPath & "\" & _fn & "_1")
        _bakFile.CopyTo(rPath & "\" & _fn, True)
        _bakFile.Delete()
        _bakFile = Nothing

    End Sub

    ''' <summary>
    ''' Works out the column widths for FillTable_Tally, with the name column fixed at 30
    ''' characters. For each non-blank line whose trimmed length exceeds 30 and which has leading or
    ''' trailing blanks, L2 becomes the trimmed length minus 30 and L3 the number of blanks trimmed
    ''' off. The last such line wins; if no line qualifies, L2 and L3 come back as 0.
    ''' </summary>
    Private Sub FieldLength(ByVal rPath As String, ByRef L1 As Integer, ByRef L2 As Integer, ByRef L3 As Integer)
        Dim _str As String = ""
        Dim LineReadFromFile As String = ""

        Dim SumCol As Integer = 30
        Dim sm1, sm2 As Integer
        Dim lineLen As Integer = 0
        sm1 = 0
        sm2 = 0
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(rPath)

            MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited

            While Not MyReader.EndOfData
                Try

                    LineReadFromFile = MyReader.ReadLine.ToString
                    ' Commas and apostrophes count as blanks here, so a line ending in "," loses
                    ' that character when trimmed and adds one to L3.
                    _str = Replace(LineReadFromFile, ",", " ")
                    _str = Replace(_str, "'", " ")
                    lineLen = Len(_str)


                    If Trim(_str) <> "" Then
                        If Len(Trim(_str)) > SumCol Then
                            If Len(Trim(_str)) < lineLen Then
                                ' Example: a 60-character line with 10 leading blanks trims to 50
                                ' characters, giving L2 = 20 and L3 = 10.
                                sm1 = Len(Trim(_str)) - SumCol
                                sm2 = lineLen - Len(Trim(_str))
                            End If
                        End If
                    End If

                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    MsgBox("[Tally] Line " & ex.Message & " is not valid and will be skipped.")
                End Try
            End While
            L1 = SumCol
            L2 = sm1
            L3 = sm2
        End Using
    End Sub

    ''' <summary>
    ''' Cuts each line by position using the widths from FieldLength: characters 1 to L1 are the
    ''' name, the next L2 the Dr amount, and everything after them the Cr amount. With widths 30,
    ''' 20, 10, characters 31 to 50 are Dr and 51 onward Cr. Type is left blank for Compare_Tally to
    ''' fill.
    ''' </summary>
    Private Sub FillTable_Tally(ByRef rS As VallavexTable, ByVal rPath As String)

        Dim l1, l2, l3 As Integer
        FieldLength(rPath, l1, l2, l3)

        SetFields_Tally(rS)

        Dim _l1, _op, _cl, _str As String


        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(rPath)

            MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.FixedWidth
            MyReader.SetFieldWidths(l1, l2, l3)

            While Not MyReader.EndOfData
                Try
                    ' The line is read whole and split with Mid rather than ReadFields, and a zero
                    ' L2 makes _op empty, so Dr is 0. Val skips blanks and stops at the first
                    ' other character, so "1,200" reads as 1.
                    _str = MyReader.ReadLine
                    _l1 = Mid(_str, 1, l1)
                    _op = Mid(_str, l1 + 1, l2)
                    _cl = Mid(_str, l1 + l2 + 1)
                    rS.Rows.Add(_l1, Val(_op), Val(_cl), "")
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    MsgBox("[Tally] Line " & ex.Message & " is not valid and will be skipped.")
                End Try
            End While
        End Using


    End Sub

    ''' <summary>
    ''' Reads a ledger XML file whose DataSet tables DSPACCNAME, DSPCLDRAMT and DSPCLCRAMT hold
    ''' names, closing debits and closing credits. Row i of each table is taken to describe the same
    ''' account. When the file also has a DSPOPDRAMT table, importFlag goes False and rS is left
    ''' without rows.
    ''' </summary>
    Private Sub FillTable_TallyXML(ByRef rS As VallavexTable, ByVal rPath As String)
        SetFields_Tally(rS)
        importFlag = True
        Dim _ds As New System.Data.DataSet
        _ds.ReadXml(rPath)

        Dim _dt1 As System.Data.DataTable
        Dim _dt2 As System.Data.DataTable

        Dim _dt0 As System.Data.DataTable = _ds.Tables("DSPACCNAME")
        Dim _t As System.Data.DataTable = _ds.Tables("DSPOPDRAMT")


        ' When DSPOPDRAMT is absent, _t is Nothing and reading TableName throws. The empty Catch
        ' swallows that error, which is how a file without that table carries on to the loop
        ' below.
        Try
            If _t.TableName.ToString() = "DSPOPDRAMT" Then
                importFlag = False
                Exit Sub
            End If

        Catch ex As Exception

        End Try


        _dt1 = _ds.Tables("DSPCLDRAMT")
        _dt2 = _ds.Tables("DSPCLCRAMT")


        For _i As Integer = 0 To _dt0.Rows.Count - 1
            ' An account whose closing Dr and Cr are both zero is not added; its name is shown in
            ' a message box instead.
            If Val(_dt1.Rows(_i)("DSPCLDRAMTA")) <> 0.0 Or Val(_dt2.Rows(_i)("DSPCLCRAMTA")) <> 0.0 Then
                ' The name is trimmed, apostrophes become blanks and double quotes are dropped.
                rS.Rows.Add(Replace(Replace(Trim(_dt0.Rows(_i)("DSPDISPNAME")), "'", " "), """", ""), Val(_dt1.Rows(_i)("DSPCLDRAMTA")), Val(_dt2.Rows(_i)("DSPCLCRAMTA")), "")
            Else
                MsgBox(_dt0.Rows(_i)("DSPDISPNAME"), MsgBoxStyle.OkOnly, Nothing)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Imports a master file and a ledger file. For XML input, the file containing a TALLYMESSAGE
    ''' table is the master, read by FillTable_TallyXML_MASTER, and the other file is read by
    ''' FillTable_TallyXML. Otherwise both are fixed-width text read by FillTable_Tally. A blank
    ''' path for either argument does nothing.
    ''' </summary>
    Public Sub Import_Tally(ByVal FileAccountPath As String, ByVal FileGroupPath As String)

        If Trim(FileAccountPath) = "" Or Trim(FileGroupPath) = "" Then
            Exit Sub
        End If

        Dim rS1 As New VallavexTable
        Dim rS2 As New VallavexTable

        ' Only the last three characters are checked, ignoring case, so "trial.xml" takes this
        ' path. One XML path is enough to make both files be read as XML.
        If UCase(Microsoft.VisualBasic.Right(FileAccountPath, 3)) = "XML" Or UCase(Microsoft.VisualBasic.Right(FileGroupPath, 3)) = "XML" Then
            Dim _dApath As New DataSet
            Dim _dSpath As New DataSet
            Dim _fndFileNormal As Boolean = False
            ' The account file is loaded here only to find out which of the two files is the
            ' master.
            Try
                _dApath.ReadXml(FileAccountPath)
            Catch ex As Exception
                ' On a parse error the file is rewritten by CorrectXML, and FileAccountPath now
                ' points at the cleaned copy, which the master reader also receives below. A
                ' second failure is not caught.
                FileAccountPath = CorrectXML(FileAccountPath)
                _dApath.ReadXml(FileAccountPath)
            End Try


            For i As Integer = 0 To _dApath.Tables.Count - 1
                If _dApath.Tables(i).TableName = "TALLYMESSAGE" Then
                    _fndFileNormal = True
                    Exit For
                End If
            Next

            If _fndFileNormal = True Then

                FillTable_TallyXML_MASTER(rS1, FileAccountPath)
                If XLSErr Then
                    _dApath.Tables(0).Dispose()
                    _dApath.Dispose()
                    _dApath = Nothing
                    Exit Sub
                End If
                FillTable_TallyXML(rS2, FileGroupPath)
            Else
                ' When the account file has no TALLYMESSAGE table the roles swap: the group file
                ' is read as master and the account file as ledger. FileGroupPath is passed as
                ' given, without CorrectXML.
                FillTable_TallyXML_MASTER(rS1, FileGroupPath)
                FillTable_TallyXML(rS2, FileAccountPath)
            End If

            ' importFlag is False when the ledger file had a DSPOPDRAMT table, and nothing is
            ' stored then.
            If Not importFlag Then
                Exit Sub
            End If
            Dim TempNO As Double = 0
            ' Compare_TallyXML gets the ledger as its first argument and counts into TempNO the
            ' ledger names it could not match in the master. Two or more unmatched names send both
            ' tables to Store_ImportXML; 0 or 1 sends them to Store_ImportXML1.
            Compare_TallyXML(rS2, rS1, TempNO)
            If TempNO > 1 Then
                Store_ImportXML(rS2, rS1, "Tally")
            Else
                Store_ImportXML1(rS2, rS1, "Tally")
            End If
        Else
            FillTable_Tally(rS1, FileAccountPath)
            FillTable_Tally(rS2, FileGroupPath)
            ' The table with more rows is typed by Compare_Tally against the other, and only that
            ' table is written. Equal counts take rS1, the account file.
            If rS2.Rows.Count > rS1.Rows.Count Then
                Compare_Tally(rS2, rS1)
                Store_Import(rS2, "Tally")
            Else
                Compare_Tally(rS1, rS2)
                Store_Import(rS1, "Tally")
            End If
        End If


        rS1.Dispose()
        rS2.Dispose()


    End Sub


    ''' <summary>
    ''' Filling is done by ReadTallyXMLFile with both arguments as given; Import_Tally reads XLSErr
    ''' straight after this call.
    ''' </summary>
    Private Sub FillTable_TallyXML_MASTER(ByRef rS As VallavexTable, ByVal rPath As String)
        ReadTallyXMLFile(rS, rPath)
    End Sub

    ''' <summary>
    ''' Writes a filtered copy of RPath to Correct.xml in the program's start-up folder, replacing
    ''' any earlier copy, and returns that path. Each line is trimmed and kept or dropped on its
    ''' own, so the filter relies on one element per line. Kept lines are written with vbNewLine
    ''' endings.
    ''' </summary>
    Public Function CorrectXML(ByVal RPath As String) As String
        ''I can't use old code to import extracted files direclty from tally 
        ''I need to clean the file to prepare it 
        Dim _data As String
        Dim lngPosL As Integer
        Dim lngPosR As Integer

        Dim ObjFileL As New System.IO.FileStream(RPath, IO.FileMode.Open)
        Dim ObjReader As New System.IO.StreamReader(ObjFileL)
        Dim _fName As String = Application.StartupPath & "\Correct.xml"
        Dim ObjFileR As System.IO.FileStream = Nothing
        If (Not System.IO.File.Exists(_fName)) Then
            ObjFileR = System.IO.File.Create(_fName)
        ElseIf System.IO.File.Exists(_fName) Then
            System.IO.File.Delete(_fName)
            ObjFileR = System.IO.File.Create(_fName)
        End If

        Dim ObjWriter As New System.IO.StreamWriter(ObjFileR)
        Dim _closeTag As String = ""
        While Not ObjReader.EndOfStream
            Dim _lineInfo As String = Trim(ObjReader.ReadLine)
            ' lngPosL is the first ">" and lngPosR the first "<" after it, both 1-based. For
            ' "<NAME>Cash</NAME>" they are 6 and 11, and _data becomes "Cash".
            lngPosL = InStr(_lineInfo, ">")
            lngPosR = InStr(lngPosL + 1, _lineInfo, "<")
            ' With no "<" after the first ">", the character before the last one is taken.
            ' "<TAG/>" gives "/" and is dropped below, while "<TAG>" and "</TAG>" give "G" and are
            ' kept.
            If lngPosR = 0 And Len(_lineInfo) > 1 Then
                _closeTag = Mid(_lineInfo, Len(_lineInfo) - 1, 1)
            Else
                _closeTag = ""
            End If
            If lngPosR > lngPosL Then
                _data = Mid(_lineInfo, lngPosL + 1, lngPosR - lngPosL - 1)
            Else
                _data = _lineInfo
            End If
            ' A line is dropped when its element text is blank, "Yes" or "No", when it is
            ' self-closing, or when it contains any of the listed words. InStr matches substrings
            ' case-sensitively, so "DATE" drops every line containing DATE, such as an
            ' INSTRUMENTDATE tag, and "LIST" drops any tag whose name contains LIST.
            If Trim(_data) = "" Or _
            _data = "No" Or _
            _closeTag = "/" Or _
            _data = "Yes" Or _
            InStr(_lineInfo, "SORTPOSITION") > 0 Or _
            InStr(_lineInfo, "CURRENCYNAME") > 0 Or _
            InStr(_lineInfo, "STARTINGFROM") > 0 Or _
            InStr(_lineInfo, "VATDEALERNATURE") > 0 Or _
            InStr(_lineInfo, "EXCISELEDGERCLASSIFICATION") > 0 Or _
            InStr(_lineInfo, "OLDAUDITENTRYIDS") > 0 Or _
            InStr(_lineInfo, "MAILINGNAME") > 0 Or _
            InStr(_lineInfo, "LIST") > 0 Or _
            InStr(_lineInfo, "LANGUAGE") > 0 Or _
            InStr(_lineInfo, "DATE") > 0 Or _
            InStr(_lineInfo, "INSTRUMENTDATE") > 0 Or _
            InStr(_lineInfo, "TRANSACTIONTYPE") > 0 Or _
            InStr(_lineInfo, "CHEQUECROSSCOMMENT") > 0 Or _
            InStr(_lineInfo, "UNIQUEREFERENCENUMBER") > 0 Or _
            InStr(_lineInfo, "ALTEREDON") > 0 Or _
            InStr(_lineInfo, "ALTEREDBY") > 0 Or _
            InStr(_lineInfo, "TAXTYPE") > 0 Or _
            InStr(_lineInfo, "SERVICECATEGORY") > 0 Then

            Else
                ObjWriter.Write(_lineInfo + vbNewLine)
            End If
        End While
        ObjWriter.Close()
        ObjReader.Close()
        Return _fName
    End Function

    ''' <summary>
    ''' rS1 is the ledger and rS2 the master. Each ledger name found in the master becomes "A" and
    ''' copies its Dr and Cr onto the master row. An unmatched "OPENING STOCK" is appended to the
    ''' master as its own group, and any other unmatched name becomes "G" and adds one to TempNO.
    ''' </summary>
    Private Sub Compare_TallyXML(ByRef rS1 As VallavexTable, ByRef rS2 As VallavexTable, ByRef TempNO As Double)
        ' check was just in R1 names not in R2

        TempNO = 0

        Dim _r1 As Int16
        Dim _Fnd As Boolean = False
        Dim _index As Integer = -1
        Dim i As Integer
        _r1 = 0


        For i = 0 To rS1.Rows.Count - 1
            _Fnd = False

            ' Only the first "OPENING STOCK" after row 0 is renamed "Stock-in-hand", the name
            ' Store_ImportXML1 looks for. Row 0 and any later repeats keep the old name.
            If _r1 = 0 And i <> 0 Then
                If UCase(Trim(rS1.Rows(i).Item("Name"))) = UCase("OPENING STOCK") Then
                    rS1.Rows(i).BeginEdit()
                    rS1.Rows(i).Item("Name") = "Stock-in-hand"
                    rS1.Rows(i).EndEdit()
                    _r1 = 1
                End If
            End If

            ' Find returns the matching master row's index or -1. That index is used to overwrite
            ' the row's amounts, so matched master rows end up with the ledger's closing figures.
            _index = rS2.Find("Name", rS1.Rows(i).Item("Name"), "") ''CHECK IS EXIST IN LARGER TABLE OR NOT
            rS1.Rows(i).BeginEdit()
            If _index <> -1 And _Fnd = False Then
                rS1.Rows(i).Item("Type") = "A"
                rS2.Rows(_index).BeginEdit()
                rS2.Rows(_index).Item("Dr") = Val(rS1.Rows(i).Item("Dr") & "")
                rS2.Rows(_index).Item("Cr") = Val(rS1.Rows(i).Item("Cr") & "")
                rS2.Rows(_index).EndEdit()
            ElseIf UCase(Trim(rS1.Rows(i).Item("Name"))) = UCase("OPENING STOCK") Then
                rS1.Rows(i).Item("Type") = "A"
                ' The appended row's Type is its own name, so the group lookups in
                ' Store_ImportXML1 and Store_ImportXML treat it as a member of a group named after
                ' itself.
                rS2.Rows.Add(Trim(rS1.Rows(i).Item("Name")) _
                    , Val(rS1.Rows(i).Item("Dr") & "") _
                , Val(rS1.Rows(i).Item("Cr") & "") _
                 , Trim(rS1.Rows(i).Item("Name")))
            Else
                rS1.Rows(i).Item("Type") = "G"
                TempNO = TempNO + 1

            End If

            rS1.Rows(i).EndEdit()

        Next

        ' Second pass: a row whose trimmed name appears again further down becomes "G", overriding
        ' the first pass, while the last occurrence keeps its type. Names A, B, A make row 0 "G"
        ' and leave row 2 as it was. TempNO is not changed here.
        Dim _i As Integer = 0
        For i = 0 To rS1.Rows.Count - 1
            For j As Integer = 1 + i To rS1.Rows.Count - 1
                If Trim(rS1.Rows(i).Item("Name") & "") = Trim(rS1.Rows(j).Item("Name") & "") Then
                    rS1.Rows(i).BeginEdit()
                    rS1.Rows(i).Item("Type") = "G"
                    rS1.Rows(i).EndEdit()
                    Exit For
                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' A row becomes "A" only if no later row repeats its name, ignoring case and blanks, and Find
    ''' locates the name in rS2; every other row becomes "G". Names Sundry, Cash, Sundry make row 0
    ''' "G", while row 2 is "A" when rS2 contains Sundry. Store_Import then writes "G" rows as
    ''' headings and files the rows after them underneath.
    ''' </summary>
    Private Sub Compare_Tally(ByRef rS1 As VallavexTable, ByRef rS2 As VallavexTable)
        ' check was just in R1 names not in R2
        Dim _Fnd As Boolean = False
        Dim i As Integer
        For i = 0 To rS1.Rows.Count - 1
            rS1.Rows(i).BeginEdit()
            _Fnd = False
            For j As Integer = i + 1 To rS1.Rows.Count - 1
                If UCase(Trim(rS1.Rows(j).Item("Name"))) = UCase(Trim(rS1.Rows(i).Item("Name"))) Then
                    _Fnd = True
                    Exit For
                End If
            Next
            If rS2.Find("Name", rS1.Rows(i).Item("Name"), "") <> -1 And _Fnd = False Then
                rS1.Rows(i).Item("Type") = "A"
            Else
                rS1.Rows(i).Item("Type") = "G"
            End If

            rS1.Rows(i).EndEdit()

        Next

    End Sub
    ''' <summary>
    ''' Reads the fixed-width file and stores it with the "Tally" import type.
    ''' </summary>
    Public Sub Import_SDF(ByVal FilePath As String)
        If Trim(FilePath) = "" Then
            Exit Sub
        End If

        Dim rS As New VallavexTable
        FillTable_SDF(rS, FilePath)
        Store_Import(rS, "Tally")
        rS.Dispose()

    End Sub
    ''' <summary>
    ''' flg is passed to FillTable_IIT by reference; if it comes back False, storing is skipped.
    ''' </summary>
    Public Sub Import_IIT(ByVal FilePath As String)
        Dim flg As Boolean = True
        If Trim(FilePath) = "" Then
            Exit Sub
        End If

        Dim rS As New VallavexTable
        FillTable_IIT(rS, FilePath, flg)
        If Not flg Then
            Exit Sub
        End If
        Store_Import(rS, "Tally")
        rS.Dispose()

    End Sub
    ''' <summary>
    ''' Uses the same Store_Import path as the text formats, tagged "XLS" in T_Type.
    ''' </summary>
    Public Sub Import_XLS(ByVal FilePath As String)

        If Trim(FilePath) = "" Then
            Exit Sub
        End If

        Dim rS As New VallavexTable
        FillTable_XLS(rS, FilePath)
        Store_Import(rS, "XLS")
        rS.Dispose()

    End Sub

    ''' <summary>
    ''' Writes one "General Group" heading for the current GlCode, files every row with a non-zero
    ''' Dr or Cr under it, then sets the heading's ID3 to the last ID1 used. If the highest Id1 is
    ''' 40, the heading gets 41, three accounts get 42, 43 and 44, and ID3 becomes 44.
    ''' </summary>
    Private Sub Store_Import_XMLLedger(ByRef rS1 As VallavexTable, ByVal ImportType As String)

        Dim _tcount As Double
        Dim _id1 As Double
        _tcount = 0
        _id1 = 0

        Dim _dr1 As System.Data.Odbc.OdbcDataReader
        _dr1 = Nothing
        Dim _tr1Flg As Boolean = False


        ' ISNULL turns the NULL max of a code with no rows into 1, so the first import for a code
        ' starts at ID1 1.
        ExecuteReader("SELECT isnull(max(Id1)+1,1) FROM U_tally WHERE rtrim(code) = '" & Trim(GlCode) & "' ", _dr1, CnnSQL)


        While _dr1.Read
            _tcount = Val(_dr1.Item(0) & "")

        End While

        _id1 = _tcount
        ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", 0, '" & ImportType & "',0,0,'" & Trim(GlCode) & "',1, 'General Group',0,0 )")

        For i As Integer = 0 To rS1.Rows.Count - 1
            If Val(rS1.Rows(i).Item("Dr")) <> 0 Or _
            Val(rS1.Rows(i).Item("Cr")) <> 0 Then
                _tcount = _tcount + 1
                ' Each account's Id2 points at the heading's ID1. The name is trimmed, stripped of
                ' apostrophes and cut to 50 characters; Dr is stored as its absolute value and Cr
                ' as read.
                ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & Val(_id1) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 0 & ", '" & Mid(Replace(Trim(rS1.Value(i, "Name") & ""), "'", ""), 1, 50) & "'," & Math.Abs(Val(rS1.Rows(i).Item("Dr"))) & "," & Val(rS1.Rows(i).Item("Cr")) & " )")
            End If

        Next

        ' Only the heading row has ID1 equal to _id1, so only its ID3 changes.
        ExecuteSQL("UPDATE U_Tally SET ID3=" & Val(_tcount) & " WHERE rtrim(T_Type)='" & Trim(ImportType) & "' AND ID1 = " & Val(_id1) & " AND rtrim(code)='" & Trim(GlCode) & "'")

    End Sub
    ''' <summary>
    ''' A file rejected by FillTable_TallyXML leaves rS without rows, and importFlag is not
    ''' consulted here, so in that case only the "General Group" heading is inserted.
    ''' </summary>
    Public Sub Import_XML_Ledger(ByVal FilePath As String)

        If Trim(FilePath) = "" Then
            Exit Sub
        End If

        Dim rS As New VallavexTable
        FillTable_TallyXML(rS, FilePath)


        Store_Import_XMLLedger(rS, "Tally")
        rS.Dispose()

    End Sub
    ''' <summary>
    ''' rS1 is the ledger and rS2 the master, whose Type holds each account's group name. Each group
    ''' not yet stored for the code gets a heading row followed by its non-zero members, each with
    ''' Id2 set to the heading's ID1. A master row named "Profit &amp; Loss A/c" with no group
    ''' becomes a heading with itself as the only member. All headings of the code then get ID3
    ''' through LastID.
    ''' </summary>
    Private Sub Store_ImportXML1(ByRef rS1 As VallavexTable, ByRef rS2 As VallavexTable, ByVal ImportType As String)

        Dim rT As New VallavexTable

        Dim _tcount, _id2, _id1 As Double
        _tcount = 0
        _id1 = 0
        _id2 = 0

        Dim _dr1 As System.Data.Odbc.OdbcDataReader
        _dr1 = Nothing
        Dim _tr1Flg As Boolean = False

        ExecuteReader("SELECT isnull(max(Id1)+1,1) FROM U_tally WHERE rtrim(code) = '" & Trim(GlCode) & "' ", _dr1, CnnSQL)


        While _dr1.Read
            _tcount = Val(_dr1.Item(0) & "")

        End While

        ' Starting one below the next free ID lets every insert below increment first, so the
        ' first row written still takes the next free ID1.
        _tcount = _tcount - 1
        Dim ct As Integer = 0
        Dim i, j, K, k1 As Integer
        For i = 0 To rS2.Rows.Count - 1
            If rS2.Rows(i).Item("type") <> "" Then

                ' The heading is inserted while handling the group's first member, so later
                ' members find it here and are skipped, and each group is written once. A group
                ' already stored under this code by an earlier import, of any T_Type, is skipped
                ' entirely.
                rT.OpenTable("select * from u_tally where code = '" & Trim(GlCode) & "' and t_name = '" & Replace(rS2.Rows(i).Item("Type") & "", "'", "''") & "' and T_name_type = 1", CnnSQL)


                If rT.Rows.Count = 0 Then

                    _tcount = _tcount + 1
                    _id2 = _tcount

                    ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", 0, '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 1 & ", '" & Replace(Trim(rS2.Rows(i).Item("type")), "'", "") & "'," & 0 & "," & 0 & " )")


                    For K = 0 To rS2.Rows.Count - 1
                        If UCase(Trim(rS2.Value(K, "Type") & "")) = UCase(Trim(rS2.Rows(i).Item("type"))) Then
                            ' Zero-balance members are left out, except in the "CLOSING STOCK"
                            ' group, which is handled below.
                            If Val(rS2.Value(K, "Dr") & "") <> 0 Or Val(rS2.Value(K, "Cr") & "") <> 0 Or rS2.Rows(i).Item("type") = "CLOSING STOCK" Then
                                If rS2.Rows(i).Item("type") = "CLOSING STOCK" Then

                                    ' CLOSING STOCK members are not written themselves. Instead,
                                    ' the first ledger row named exactly "Stock-in-hand" with a
                                    ' non-zero Dr is written, the name Compare_TallyXML gives to
                                    ' "OPENING STOCK".
                                    For k1 = 0 To rS1.Rows.Count - 1

                                        If rS1.Rows(k1).Item("Name") = "Stock-in-hand" Then

                                            If Val(rS1.Value(k1, "Dr") & "") <> 0 Then
                                                _tcount = _tcount + 1
                                                ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & Val(_id2) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 0 & ", '" & Mid(Replace(Trim(rS1.Value(k1, "Name") & ""), "'", ""), 1, 50) & "'," & Math.Abs(Val(rS1.Rows(k1).Item("Dr"))) & "," & Val(rS1.Rows(k1).Item("Cr")) & " )")

                                                Exit For
                                            End If

                                        End If

                                    Next

                                Else

                                    _tcount = _tcount + 1
                                    ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & Val(_id2) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 0 & ", '" & Mid(Replace(Trim(rS2.Value(K, "Name") & ""), "'", ""), 1, 50) & "'," & Math.Abs(Val(rS2.Rows(K).Item("Dr"))) & "," & Val(rS2.Rows(K).Item("Cr")) & " )")

                                End If
                            End If

                        End If

                    Next


                End If

            ElseIf rS2.Rows(i).Item("name") = "Profit & Loss A/c" Then
                _tcount = _tcount + 1
                _id2 = _tcount
                ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & 0 & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 1 & ", '" & Replace(Trim(rS2.Rows(i).Item("name")), "'", "") & "'," & 0 & "," & 0 & " )")

                ' The loop covers row i alone.
                For j = i To i

                    If Val(rS2.Value(j, "Dr") & "") <> 0 Or Val(rS2.Value(j, "Cr") & "") <> 0 Or rS2.Rows(i).Item("type") = "CLOSING STOCK" Then


                        _tcount = _tcount + 1
                        ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & Val(_id2) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 0 & ", '" & Mid(Replace(Trim(rS2.Value(j, "Name") & ""), "'", ""), 1, 50) & "'," & Math.Abs(Val(rS2.Rows(j).Item("Dr"))) & "," & Val(rS2.Rows(j).Item("Cr")) & " )")

                    End If

                Next

            End If
        Next

        Dim rS As New VallavexTable


        Dim _Lid As Integer = 0

        ' The query covers every heading of the code, including those from earlier imports and
        ' other T_Types, so ID3 is recomputed for all of them each time.
        rS.OpenTable("SELECT Id1,T_Type,T_Bal_Dr,T_Bal_Cr FROM u_Tally WHERE T_Name_Type=1 AND rtrim(code)='" & Trim(GlCode) & "' ORDER BY T_Type,Id1,Id2", CnnSQL)
        For K = 0 To rS.Rows.Count - 1

            ' LastID returns the number of rows filed under the heading, or -1 when it has none.
            ' ID3 becomes Id1 plus that count, which is the ID1 of the last member when members
            ' follow their heading with consecutive IDs.
            _Lid = LastID(rS.Rows(K).Item("Id1"), Trim(rS.Rows(K).Item("T_Type") & ""), Val(rS.Rows(K).Item("T_Bal_Dr") & ""), Val(rS.Rows(K).Item("T_Bal_Cr") & ""))
            If _Lid <> -1 Then
                ExecuteSQL("UPDATE U_Tally SET ID3=" & Val(rS.Rows(K).Item("Id1")) + _Lid & " WHERE rtrim(T_Type)='" & Trim(rS.Rows(K).Item("T_Type") & "") & "' AND ID1 = " & Val(rS.Rows(K).Item("Id1") & "") & " AND rtrim(code)='" & Trim(GlCode) & "'")

            End If
        Next
        rS.Dispose()

    End Sub

    ''' <summary>
    ''' rS1 is the ledger, already typed by Compare_TallyXML, and rS2 the master. Each "G" ledger
    ''' row becomes a heading carrying its own amounts, followed by the non-zero master rows whose
    ''' Type names it. Master rows with a blank Type that share the name of an "A" ledger row go
    ''' under one "Extras" heading shared by the whole import. ID3 is then set on every heading of
    ''' the code as in Store_ImportXML1.
    ''' </summary>
    Private Sub Store_ImportXML(ByRef rS1 As VallavexTable, ByRef rS2 As VallavexTable, ByVal ImportType As String)

        Dim Lid As Integer
        Dim _tcount, _id2, _id1 As Double
        _tcount = 0
        _id1 = 0
        _id2 = 0

        Dim _dr1 As System.Data.Odbc.OdbcDataReader
        _dr1 = Nothing
        Dim _tr1Flg As Boolean = False

        ExecuteReader("SELECT isnull(max(Id1)+1,1) FROM U_tally WHERE rtrim(code) = '" & Trim(GlCode) & "' ", _dr1, CnnSQL)


        While _dr1.Read
            _tcount = Val(_dr1.Item(0) & "")

        End While

        Dim i, j, k As Integer
        Lid = 0
        For i = 0 To rS1.Rows.Count - 1
            If Trim(rS1.Rows(i).Item("Type")) = "G" Then
                _id2 = _tcount
                ' Inside this branch Type is always "G", so both IIf calls give a heading: Id2 0
                ' and T_name_type 1.
                ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & IIf(Trim(rS1.Rows(i).Item("Type")) = "G", 0, _id2) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & IIf(Trim(rS1.Rows(i).Item("Type")) = "G", 1, 0) & ", '" & Replace(Trim(rS1.Rows(i).Item("Name")), "'", "") & "'," & Math.Abs(Val(rS1.Rows(i).Item("Dr"))) & "," & Val(rS1.Rows(i).Item("Cr")) & " )")

                For j = 0 To rS2.Rows.Count - 1
                    If UCase(Trim(rS2.Value(j, "Type") & "")) = UCase(Trim(rS1.Rows(i).Item("Name"))) Then
                        If Val(rS2.Value(j, "Dr") & "") <> 0 Or Val(rS2.Value(j, "Cr") & "") <> 0 Then

                            _tcount = _tcount + 1
                            ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & Val(_id2) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 0 & ", '" & Replace(Trim(rS2.Value(j, "Name") & ""), "'", "") & "'," & Math.Abs(Val(rS2.Rows(j).Item("Dr"))) & "," & Val(rS2.Rows(j).Item("Cr")) & " )")

                        End If


                    End If
                Next
            Else

                For k = 0 To rS2.Rows.Count - 1
                    ' Only master rows with no group text are matched here, and the match is by
                    ' name.
                    If UCase(rS2.Value(k, "Type") & "") = "" And UCase(Trim(rS2.Value(k, "Name") & "")) = UCase(Trim(rS1.Rows(i).Item("Name"))) Then
                        If Val(rS2.Value(k, "Dr") & "") <> 0 Or Val(rS2.Value(k, "Cr") & "") <> 0 Then
                            ' _id1 stays 0 until the first such account, so the "Extras" heading
                            ' is created at most once and only when some account needs it.
                            If _id1 = 0 Then
                                _tcount = _tcount + 1
                                _id1 = _tcount
                                'write Extras here, once in each import, before its first account
                                ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & 0 & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 1 & ", 'Extras'," & 0 & "," & 0 & " )")
                            End If
                            _tcount = _tcount + 1
                            ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & Val(_id1) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & 0 & ", '" & Replace(Trim(rS2.Value(k, "Name") & ""), "'", "") & "'," & Math.Abs(Val(rS2.Rows(k).Item("Dr"))) & "," & Val(rS2.Rows(k).Item("Cr")) & " )")

                        End If

                    End If
                Next

            End If
            ' The counter advances after every ledger row, so the next heading never reuses the
            ' ID1 of the last member written. With _tcount 10, a heading at 10 and members at 11
            ' and 12, the next heading takes 13. A row that writes nothing still leaves a gap of
            ' one.
            _tcount = _tcount + 1
        Next

        Dim rS As New VallavexTable


        Dim _Lid As Integer = 0

        rS.OpenTable("SELECT Id1,T_Type,T_Bal_Dr,T_Bal_Cr FROM u_Tally WHERE T_Name_Type=1 AND rtrim(code)='" & Trim(GlCode) & "' ORDER BY T_Type,Id1,Id2", CnnSQL)
        For k = 0 To rS.Rows.Count - 1

            _Lid = LastID(rS.Rows(k).Item("Id1"), Trim(rS.Rows(k).Item("T_Type") & ""), Val(rS.Rows(k).Item("T_Bal_Dr") & ""), Val(rS.Rows(k).Item("T_Bal_Cr") & ""))
            If _Lid <> -1 Then
                ExecuteSQL("UPDATE U_Tally SET ID3=" & Val(rS.Rows(k).Item("Id1")) + _Lid & " WHERE rtrim(T_Type)='" & Trim(rS.Rows(k).Item("T_Type") & "") & "' AND ID1 = " & Val(rS.Rows(k).Item("Id1") & "") & " AND rtrim(code)='" & Trim(GlCode) & "'")

            End If
        Next
        rS.Dispose()
    End Sub
    ''' <summary>
    ''' Returns True when this code already has a "Tally" row with exactly this name. Doubling
    ''' apostrophes keeps the name a valid SQL string literal.
    ''' </summary>
    Private Function CheckGrExists(ByVal GrName As String) As Boolean

        Dim rS As New VallavexTable

        rS.OpenTable("SELECT T_Name from U_Tally where code='" & Trim(GlCode) & "' and T_Type='Tally' and T_Name='" & Replace(GrName, "'", "''") & "'", CnnSQL)
        If rS.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Writes rows in order, giving each the next ID1. A "G" row becomes a heading (Id2 0,
    ''' T_name_type 1), and every other row is filed under the latest heading, or under Id2 0 before
    ''' the first heading. With next ID 5 and rows G Assets, Cash, Bank, G Loans, Loan, the IDs are
    ''' 5 to 9; Cash and Bank have Id2 5, Loan has Id2 8, and Assets later gets ID3 7.
    ''' </summary>
    Private Sub Store_Import(ByRef rS As VallavexTable, ByVal ImportType As String)

        Dim _tcount, _id1 As Double
        _tcount = 0
        _id1 = 0

        Dim _dr1 As System.Data.Odbc.OdbcDataReader
        _dr1 = Nothing

        ExecuteReader("SELECT isnull(max(Id1)+1,1) FROM U_tally WHERE rtrim(code) = '" & Trim(GlCode) & "' ", _dr1, CnnSQL)


        While _dr1.Read
            _tcount = Val(_dr1.Item(0) & "")

        End While


        Dim i, k As Integer

        For i = 0 To rS.Rows.Count - 1
            If Trim(rS.Rows(i).Item("Type")) = "G" Then
                _id1 = _tcount
            End If
            ' The name is trimmed and its apostrophes removed but it is not shortened; Dr is
            ' stored as its absolute value and Cr as read.
            ExecuteSQL("INSERT INTO U_Tally(ID1,Id2,T_Type,T_prebal_dr,T_prebal_cr,code,T_name_type,T_Name,T_bal_dr,T_bal_cr) VALUES(" & Val(_tcount) & ", " & IIf(Trim(rS.Rows(i).Item("Type")) = "G", 0, _id1) & ", '" & ImportType & "',0,0,'" & Trim(GlCode) & "'," & IIf(Trim(rS.Rows(i).Item("Type")) = "G", 1, 0) & ", '" & Replace(Trim(rS.Rows(i).Item("Name")), "'", "") & "'," & Math.Abs(Val(rS.Rows(i).Item("Dr"))) & "," & Val(rS.Rows(i).Item("Cr")) & " )")


            _tcount = _tcount + 1
        Next


        Dim rS1 As New VallavexTable
        Dim _Lid As Integer = 0

        rS1.OpenTable("SELECT Id1,T_Type,T_Bal_Dr,T_Bal_Cr FROM u_Tally WHERE T_Name_Type=1 AND rtrim(code)='" & Trim(GlCode) & "' ORDER BY T_Type,Id1,Id2", CnnSQL)
        For k = 0 To rS1.Rows.Count - 1

            _Lid = LastID(rS1.Rows(k).Item("Id1"), Trim(rS1.Rows(k).Item("T_Type") & ""), Val(rS1.Rows(k).Item("T_Bal_Dr") & ""), Val(rS1.Rows(k).Item("T_Bal_Cr") & ""))
            If _Lid <> -1 Then
                ExecuteSQL("UPDATE U_Tally SET ID3=" & Val(rS1.Rows(k).Item("Id1")) + _Lid & " WHERE rtrim(T_Type)='" & Trim(rS1.Rows(k).Item("T_Type") & "") & "' AND ID1 = " & Val(rS1.Rows(k).Item("Id1") & "") & " AND rtrim(code)='" & Trim(GlCode) & "'")

            End If
        Next

        rS1.Dispose()

    End Sub

    ''' <summary>
    ''' Joins the row T1 whose ID1 is the given heading ID against the rows T2 whose Id2 points at
    ''' it, both limited to this T_Type and code. It returns the number of joined rows, which is the
    ''' count of members filed under the heading, or -1 when there are none.
    ''' </summary>
    Private Function LastID(ByVal ID1 As Double, _
                                  ByVal T_Type As String, _
                                  ByVal DrAmt As Double, ByVal CrAmt As Double _
                                  ) As Integer

        Dim rS As New VallavexTable
        rS.OpenTable("SELECT T1.T_NAME AS DrCount, T1.T_bal_Dr AS DrSum, T1.T_bal_Cr AS CrSum" & _
                     " FROM U_Tally T1, U_Tally T2" & _
                     " WHERE T1.ID1 = T2.ID2" & _
                     " AND rtrim(T2.T_type)='" & Trim(T_Type) & "'" & _
                     " AND rtrim(T2.Code)='" & Trim(GlCode) & "'" & _
                     " AND rtrim(T1.T_Type)='" & Trim(T_Type) & "'" & _
                     " and rtrim(T1.code)='" & Trim(GlCode) & "'" & _
                     " AND T1.ID1 = " & Val(ID1), CnnSQL)

        If rS.Rows.Count > 0 Then
            Return rS.Rows.Count
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' st "D" reads the report as plain text through Data_Busy. Any other value renders the report
    ''' in a WebBrowser and reads it back from Excel through Data_Busy_Window. Both results are
    ''' stored as "Tally".
    ''' </summary>
    Public Sub Import_txtBusy(ByVal FilePath As String, Optional ByVal st As String = "D")
        If Trim(FilePath) = "" Then
            Exit Sub
        End If

        Dim rS As New VallavexTable
        If st = "D" Then
            Data_Busy(rS, FilePath)
        Else
            Data_Busy_Window(rS, FilePath)
        End If

        Store_Import(rS, "Tally")
        rS.Dispose()

    End Sub
    ''' <summary>
    ''' Loads the report in a WebBrowser, copies its whole text to the clipboard and pastes it into
    ''' a new, visible Excel workbook, then scans each cell of the used range by character position.
    ''' "Group :" cells add "G" rows, and the lines after an "Account" heading add "A" rows until a
    ''' line starting with "-".
    ''' </summary>
    Private Sub Data_Busy_Window(ByRef rS As VallavexTable, ByVal FilePath As String)
        Dim amount1, amount2 As Double
        Dim group1, name1 As String
        SetFields_Tally(rS)

        Dim _App, Newws, nnWS As Object


        Dim i1, j1, k1 As Integer
        Dim browser As New WebBrowser
        Dim Dialog As New OpenFileDialog
        Dim f1 As Boolean = False
        _App = CreateObject("Excel.Application")
        amount1 = 0
        amount2 = 0
        group1 = ""
        name1 = ""

        browser.Visible = True
        browser.Show()
        browser.Navigate(FilePath)
        Clipboard.Clear()
        ' DoEvents keeps the message loop running so the page can finish loading. The copy is then
        ' repeated until the clipboard, cleared above, holds text.
        Do
            Application.DoEvents()
        Loop Until browser.ReadyState = WebBrowserReadyState.Complete

        Do
            browser.Document.ExecCommand("SelectAll", False, Nothing)
            browser.Document.ExecCommand("Copy", False, Nothing)
            browser.Document.ExecCommand("Copy", False, Nothing)

        Loop Until Len(Clipboard.GetText) <> 0

        Newws = _App.Workbooks.Add
        nnWS = Newws.ActiveSheet
        ' The text is placed in A1 and the clipboard contents are also pasted onto the active
        ' sheet; the scan then reads from the first worksheet.
        _App.Cells(1, 1) = Clipboard.GetText
        nnWS.Paste()
        nnWS = Newws.Worksheets.Item(1)
        _App.Visible = True

        Try
            ' The last used row is not scanned.
            For i1 = 1 To nnWS.UsedRange.Rows.Count - 1

                name1 = ""
                group1 = ""
                amount1 = 0
                amount2 = 0
                For j1 = 1 To nnWS.UsedRange.Columns.Count

                    ' Up to 40 characters from position 8 become the group name, without trimming,
                    ' so "Group : Assets" gives " Assets".
                    If Mid(Trim(nnWS.Cells(i1, j1).value), 1, 7) = "Group :" Then
                        name1 = "G"
                        group1 = Mid(Trim(nnWS.Cells(i1, j1).value), 8, 40)
                        amount1 = 0
                        amount2 = 0
                        rS.Rows.Add(group1, amount1, amount2, name1)
                    End If

                    ' Raising i1 also moves the For loop. The rest of this pass, including the
                    ' check below, reads the row two down, and the next pass continues after it,
                    ' so the two rows under the heading are never read.
                    If Mid(Trim(nnWS.Cells(i1, j1).value), 8, 7) = "Account" Then
                        i1 = i1 + 2
                        f1 = True
                    End If

                    If f1 Then
                        ' In account mode, a cell starting with "-" ends the block. Otherwise
                        ' characters 8 to 47 hold the name, 49 to 63 the Dr amount and 64 to 79
                        ' the Cr amount, with commas removed before Val.
                        If Mid(Trim(nnWS.Cells(i1, j1).value), 1, 1) <> "-" Then

                            If Trim(Mid(nnWS.Cells(i1, j1).value, 8, 40)) <> "" Then
                                If Trim(Mid(nnWS.Cells(i1, j1).value, 8, 40)) = "Totals b/d" Then
                                    ' DataRow.Delete on a row that has only been added removes it
                                    ' from the table at once, so this drops the row added last.
                                    rS.Rows(rS.Rows.Count - 1).Delete()
                                Else
                                    name1 = "A"
                                    group1 = Mid(nnWS.Cells(i1, j1).value, 8, 40)
                                    amount1 = Val(Replace(Trim(Mid(nnWS.Cells(i1, j1).value, 49, 15)), ",", ""))
                                    amount2 = Val(Replace(Trim(Mid(nnWS.Cells(i1, j1).value, 64, 16)), ",", ""))
                                    rS.Rows.Add(group1, amount1, amount2, name1)
                                End If
                            End If

                        Else
                            f1 = False
                        End If
                    End If

                Next j1

            Next i1

        Catch ex As Exception
            Throw
        End Try
        browser = Nothing
        _App = Nothing
    End Sub

    ''' <summary>
    ''' Parses a plain-text report by column positions. Nothing is read until the first line
    ''' containing "Group :"; from then on every non-blank line is checked as a group line, an
    ''' account line, or both. Commas and apostrophes become blanks first, so "1,200.00" turns into
    ''' "1 200.00", which Val reads as 1200.
    ''' </summary>
    Private Sub Data_Busy(ByRef rS As VallavexTable, ByVal FilePath As String)
        Dim _flg As Boolean = False

        SetFields_Tally(rS)
        Dim group1 As String
        Dim amount1, amount2 As Double
        Dim typ1 As String


        Dim f1, f2 As Boolean
        f1 = False
        f2 = False
        amount2 = 0
        amount1 = 0
        group1 = ""
        typ1 = ""

        Dim aFile As New IO.FileStream(FilePath, IO.FileMode.Open)
        Dim aReader As New System.IO.StreamReader(aFile)

        While aReader.Peek > -1

            Try

                Dim LineReadFromFile As String = aReader.ReadLine

                If Len(Trim(LineReadFromFile)) > 0 Then
                    group1 = ""
                    amount1 = 0
                    amount2 = 0
                    typ1 = ""
                    LineReadFromFile = Replace(LineReadFromFile, ",", " ")
                    LineReadFromFile = Replace(LineReadFromFile, "'", " ")

                    If InStr(LineReadFromFile, "Group :") <> 0 Then
                        f1 = True
                    End If
                    If f1 Then

                        f2 = False
                        _flg = False
                        If InStr(LineReadFromFile, "Group :") <> 0 Then
                            f2 = True
                            typ1 = "G"
                        End If

                        ' An account line has text beyond column 46 and a non-blank column 7, and
                        ' is not the spaced "T R I A L" title, a "--" rule or the "Account"
                        ' heading.
                        If Trim(Mid(LineReadFromFile, 47)) <> "" And Trim(Mid(LineReadFromFile, 10, 9)) <> "T R I A L" And Trim(Mid(LineReadFromFile, 11, 9)) <> "T R I A L" And Trim(Mid(LineReadFromFile, 7, 1)) <> "" And Trim(Mid(LineReadFromFile, 7, 2)) <> "--" And Trim(Mid(LineReadFromFile, 7, 7)) <> "Account" Then
                            _flg = True
                        End If

                        If _flg Or f2 Then
                            If f2 = True Then
                                ' The group name starts 8 characters after the marker, past "Group
                                ' :" and one blank, so "Group : Assets" gives "Assets".
                                group1 = Trim(Mid(LineReadFromFile, InStr(LineReadFromFile, "Group :") + 8, 40))
                            Else
                                ' Account names occupy columns 7 to 46; Dr is read from columns 48
                                ' to 62 and Cr from 65 to 79.
                                group1 = Trim(Mid(LineReadFromFile, 7, 40))
                            End If
                            amount1 = 0
                            amount2 = 0

                            If _flg Then
                                If Val(Mid(LineReadFromFile, 48, 15)) <> 0 Then
                                    amount1 = Val(Mid(LineReadFromFile, 48, 15))
                                Else
                                    amount1 = 0
                                End If

                                If Val(Mid(LineReadFromFile, 65, 15)) <> 0 Then
                                    amount2 = Val(Mid(LineReadFromFile, 65, 15))
                                Else
                                    amount2 = 0
                                End If
                            End If
                        End If
                        ' A line that yields no name, type or amount adds nothing.
                        If group1 = "" And typ1 = "" And amount1 = 0 And amount2 = 0 Then
                        Else
                            rS.Rows.Add(group1, amount1, amount2, typ1)
                        End If


                    End If
                End If
            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                MsgBox("[TXT] Line " & ex.Message & " is not valid and will be skipped.")
            End Try
        End While
        aReader.Close()

    End Sub

End Class
