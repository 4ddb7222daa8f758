Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Public Sub ProcessMaster_Ledger_TXT_New(ByVal rpath As String, ByVal maxID As Double)
        Dim strPath As String
        Dim fsa As System.IO.FileStream
        Dim sr As System.IO.StreamReader
        Dim str As String
        Dim rRow As Double
        Dim tPNO As String
        Dim test As String
        Dim NameStart As Object
        Dim NameEnd As Object
        Dim ParentStart As Object
        Dim ParentEnd As Object
        Dim GstinEnd As Object
        Dim GstinStart As Object
        Dim rst As VallavexTable
        Dim m As Integer = 0
        Dim str_field As String()
        Dim varPosi As Object
        Dim SGSTIN As String
        Dim c As Byte
        Dim InLedger As Byte
        Dim fs As System.IO.FileInfo

        strPath = rpath
        fs = New System.IO.FileInfo(strPath)

        rRow = 0
        str_field = New String() {}

        Dim noOfRecord As Integer = 0
        test = ""

        ' Old rows for this code are removed first, so the import replaces the ledger list rather
        ' than adding to it.
        ExecuteSQL("DELETE from MAACCT where code='" & GlCode & "'")

        rst = New VallavexTable

        ' M_id numbering starts one past the highest M_id still present for the code, which after
        ' the delete above is normally 1; isnull covers the empty case, where max() yields NULL.
        rst.OpenTable("SELECT isnull(max(M_id)+1,1) as MID FROM MAACCT WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)

        If rst.Rows.Count > 0 Then
            rRow = Val(rst.Value(0, "MID") & "")
        End If

        Dim Nadd As String

        If fs.Exists = False Then
        End If

        'display progress bar status
        PB2.Minimum = 0
        ' The bar does not follow file size; it shows the count of ledgers written, wrapping back
        ' to 1 every 10000 (see the progress step at the end of the loop).
        PB2.Maximum = 10000
        PB2.Step = 1
        PB2.Visible = True


        SGSTIN = ""
        fsa = New System.IO.FileStream(strPath, System.IO.FileMode.Open)
        sr = New System.IO.StreamReader(fsa)
        ' InLedger is 1 from a ledger's name line until its row is emitted, and c becomes 1 when
        ' that row should be emitted.
        InLedger = 0

        tPNO = ""
        ' Peek returns -1 at end of stream, so each line of the file is read once.
        Do While sr.Peek() > -1
            str = sr.ReadLine()

            ' Only the first name line opens a ledger; further "<LEDGER NAME=" lines are ignored
            ' while InLedger is 1, so nested elements cannot replace the name.
            If InStr(str, "<LEDGER NAME=") > 0 And InLedger = 0 Then
                'Record Name
                NameStart = InStr(str, "=") + 2
                ' NameStart skips the '=' and the opening quote, and NameEnd stops two characters
                ' before RESERVEDNAME, before the closing quote and space. For <LEDGER NAME="Cash"
                ' RESERVEDNAME=""> the '=' is at 13, so NameStart is 15; RESERVEDNAME is at 21, so
                ' NameEnd is 19, and Mid takes 4 characters, "Cash".
                NameEnd = InStr(str, "RESERVEDNAME") - 2
                If NameEnd > 0 Then
                    Nadd = Replace(Mid(str, NameStart, (NameEnd - NameStart)), "&amp;", "&")
                Else

                    ' Without a RESERVEDNAME attribute InStr returns 0, NameEnd is -2, and
                    ' everything from NameStart to the end of the line is taken.
                    Nadd = Replace(Mid(str, NameStart), "&amp;", "&")

                End If
                ' XML escapes are undone by hand: &amp; becomes &, apostrophes and encoded or
                ' literal line feeds are dropped, and '|' becomes '\'.
                Nadd = Replace(Nadd, "&apos;", "")
                Nadd = Replace(Nadd, "&#13;&#10;", "")
                Nadd = Replace(Nadd, "&#13;", "")
                Nadd = Replace(Nadd, "&#10;", "")
                Nadd = Replace(Nadd, vbLf, "")
                Nadd = Replace(Nadd, "|", "\")

                'Check condition
                InLedger = 1
            End If

            'check Parent
            If InStr(str, "<PARENT") > 0 And InLedger = 1 Then
                ' A self-closing <PARENT/> means no group, which later selects maxID as the
                ' position.
                If InStr(str, "<PARENT/>") > 0 Then
                    tPNO = ""
                Else
                    'Pno
                    ParentStart = InStr(str, ">") + 1
                    ' The parent text is read between the first '>' and the first "</" on the same
                    ' line.
                    ParentEnd = InStr(str, "</")
                    tPNO = Replace(Mid(str, ParentStart, (ParentEnd - ParentStart)), "&amp;", "&")
                    tPNO = Replace(tPNO, "&apos;", "")
                    tPNO = Replace(tPNO, "&#13;&#10;", "")
                    tPNO = Replace(tPNO, "&#13;", "")
                    tPNO = Replace(tPNO, "&#10;", "")
                    tPNO = Replace(tPNO, vbLf, "")

                End If
            End If


            'Get Voucher GSTIn No.

            If InStr(str, "<PARTYGSTIN>") > 0 Then
                GstinStart = InStr(str, ">") + 1
                GstinEnd = InStr(str, "</")
                ' The GSTIN is taken raw between the first '>' and the first "</"; its apostrophes
                ' are doubled only when the row text is built.
                SGSTIN = Mid(str, GstinStart, (GstinEnd - GstinStart))
                ' Setting c here emits the row on the GSTIN line itself, so the row holds only
                ' what was read before it; the later </LEDGER> line then finds InLedger 0 and does
                ' nothing.
                c = 1
            End If

            If InStr(str, "</LEDGER>") > 0 And InLedger = 1 Then
                ' For a ledger with no PARTYGSTIN line, the closing tag is what triggers the row.
                c = 1
            End If


            ' Each branch below appends one tuple "(M_id,'code','name',1,0,pos,'gstin')," to test,
            ' in the column order of the INSERT, so type is 1 and amount 0; name apostrophes are
            ' removed while GSTIN apostrophes are doubled.
            If InLedger = 1 And c = 1 Then
                Dim rs, rs1 As VallavexTable
                rs = New VallavexTable
                rs1 = New VallavexTable


                If UCase(Trim(tPNO)) = "" Then
                    ReDim str_field(11)
                    str_field(0) = test
                    str_field(1) = "("
                    str_field(2) = Val(rRow)
                    str_field(3) = ",'"
                    str_field(4) = GlCode
                    str_field(5) = "','"
                    str_field(6) = Replace(Replace(Trim(Nadd), "'", ""), "|", "\")

                    str_field(7) = "',1,0,"
                    str_field(8) = Val(maxID)
                    str_field(9) = ",'"
                    str_field(10) = Replace(SGSTIN, "'", "''")
                    str_field(11) = "'),"

                    test = Join(str_field, "")
                Else

                    ' Array.IndexOf does an exact, case-sensitive match against TAcc, and the
                    ' position is read from TAccPos at the same index, so the two arrays are used
                    ' as parallel lists.
                    varPosi = Array.IndexOf(TAcc, Trim(tPNO))
                    If varPosi >= 0 Then
                        ReDim str_field(11)
                        str_field(0) = test
                        str_field(1) = "("
                        str_field(2) = Val(rRow)
                        str_field(3) = ",'"
                        str_field(4) = GlCode
                        str_field(5) = "','"
                        str_field(6) = Replace(Replace(Trim(Nadd), "'", ""), "|", "\")

                        str_field(7) = "',1,0,"
                        str_field(8) = Val(TAccPos(varPosi))
                        str_field(9) = ",'"
                        str_field(10) = Replace(SGSTIN, "'", "''")
                        str_field(11) = "'),"

                        test = Join(str_field, "")
                    Else
                        ' A parent not found in TAcc falls back to maxID, the same position as a
                        ' ledger with no parent.
                        ReDim str_field(11)
                        str_field(0) = test
                        str_field(1) = "("
                        str_field(2) = Val(rRow)
                        str_field(3) = ",'"
                        str_field(4) = GlCode
                        str_field(5) = "','"
                        str_field(6) = Replace(Replace(Trim(Nadd), "'", ""), "|", "\")


                        str_field(7) = "',1,0,"
                        str_field(8) = Val(maxID)
                        str_field(9) = ",'"
                        str_field(10) = Replace(SGSTIN, "'", "''")
                        str_field(11) = "'),"

                        test = Join(str_field, "")
                    End If

                    rs1.Clear()

                End If
                noOfRecord = noOfRecord + 1

                ' Rows are flushed in batches of 500 tuples; Mid drops the trailing comma so the
                ' VALUES list ends on a tuple.
                If noOfRecord >= 500 Then
                    test = Mid(test, 1, Len(test) - 1)
                    ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount,pos,GSTIN) values " & test & "")
                    test = ""
                    noOfRecord = 0
                End If

                ' Per-ledger state is reset here, so the next name line opens a new ledger and its
                ' row cannot inherit this one's parent or GSTIN.
                rRow = rRow + 1
                Nadd = ""
                tPNO = ""
                SGSTIN = ""
                InLedger = 0
                c = 0
                m = m + 1
            End If
            ' Incrament progress bar

            If m >= PB2.Maximum Then
                m = 1
            End If
            PB2.Value = m
            PB2.Refresh()

            PB2.Visible = True
            ' DoEvents on every line lets the form repaint while a long file is read.
            System.Windows.Forms.Application.DoEvents()
        Loop

        ' The final partial batch, fewer than 500 rows, is written here; an empty test means
        ' nothing is left.
        If test <> "" Then
            test = Mid(test, 1, Len(test) - 1)
            ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount,pos,GSTIN) values " & test & "")
            test = ""
        End If

        PB2.Value = PB2.Maximum
        PB2.Refresh()

        sr.Close()
        fsa.Close()
    End Sub

    ''' <summary>
    ''' Recomputes closing balances in the code's trvchr_ and maacct_ tables (suffixed with GlCode)
    ''' through a fixed series of set-based updates. The order matters: master voucher types are set
    ''' before vouchers are filtered by them, missing accounts are created before accounts are
    ''' linked by name, and accountid is set before POS and Amount1 are derived from it. The
    ''' CmdCloseBalance caption serves as the status display.
    ''' </summary>
    Public Sub Update_ClosingBalance()
        Dim RF As Integer
        Dim Z As Integer

        CmdCloseBalance.Refresh()

        CmdCloseBalance.Text = "Balances Updating..."
        System.Windows.Forms.Application.DoEvents()
        CmdCloseBalance.Refresh()
        System.Windows.Forms.Application.DoEvents()

        Dim JRs As New VallavexTable

        ' A voucher's type may match either the V_Tran or the V_Mstr name in VoucherTypeLink; both
        ' resolve to V_Mstr.
        ExecuteSQL("UPDATE trvchr_" & GlCode & "  " & _
                                 "SET VTypeMstr = t.V_Mstr  " & _
                                 "FROM  trvchr_" & GlCode & "  c " & _
                                 "INNER JOIN VoucherTypeLink t ON (c.V_Type  = t.V_Tran or c.V_Type  = t.V_Mstr ) " & _
                                 " AND c.code=t.code " & _
                                 " WHERE c.code ='" & GlCode & "' and t.code='" & GlCode & "'", CnnSQL)

        Dim Vrs As New VallavexTable
        ' Vouchers whose master type is one of these order, note, memorandum or challan types are
        ' deleted whole, one DELETE per distinct Vno, so none of their entries reach the balances.
        Vrs.OpenTable("Select distinct Vno From Trvchr_" & GlCode & " Where Code='" & GlCode & "' and (VtypeMstr='Job Work In Order' or VtypeMstr='Job Work Out Order'  or VtypeMstr='Delivery Note' or VtypeMstr='Material In' or VtypeMstr='Material Out'  or VtypeMstr='Memorandum'  or VtypeMstr='Purchase Order'  or VtypeMstr='Rejections In' or VtypeMstr='Rejections Out'  or VtypeMstr='Receipt Note'  or VtypeMstr='Sales Order'  OR  VTypeMstr ='Delivery Challan' OR  VTypeMstr ='PO' OR  VTypeMstr ='SO')", CnnSQL)
        If Vrs.Rows.Count > 0 Then
            For RF = 0 To Vrs.Rows.Count - 1
                ExecuteSQL("Delete From Trvchr_" & GlCode & " Where Code='" & GlCode & "' and Vno='" & Replace(Vrs.Rows(RF)("Vno").ToString, "'", "''") & "'", CnnSQL)
            Next
        End If

        Dim VCrs As New VallavexTable
        ' These are names used in vouchers but absent from the account master for this code; blank
        ' names are skipped.
        VCrs.OpenTable("SELECT distinct Code,Name FROM trvchr_" & GlCode & " WHERE code ='" & GlCode & "' " & " AND name <>'' AND name NOT IN (SELECT name FROM maacct_" & GlCode & " WHERE code ='" & GlCode & "')", CnnSQL)
        If VCrs.Rows.Count > 0 Then
            Dim BRS As New VallavexTable
            Dim MaxAcID As Double
            ' isnull sits inside Max, so with no master rows for the code Max returns NULL, Val of
            ' the empty text gives 0, and numbering starts at 0; otherwise it continues after the
            ' highest M_ID.
            BRS.OpenTable("Select Max(isnull(M_ID,0))+1 as [MaxID] from Maacct_" & GlCode & " Where Code='" & GlCode & "'", CnnSQL)
            If BRS.Rows.Count > 0 Then
                MaxAcID = Val(BRS.Rows(0)("MaxID").ToString & "")
            End If
            For RF = 0 To VCrs.Rows.Count - 1
                ' New accounts start with Amount 0, so their closing balance comes from voucher
                ' totals alone.
                ExecuteSQL("Insert Into Maacct_" & GlCode & " (M_ID,Code,Name,Amount) VALUES (" & MaxAcID & ",'" & GlCode & "','" & Replace(VCrs.Rows(RF)("Name").ToString, "'", "''") & "',0)", CnnSQL)
                MaxAcID = MaxAcID + 1
            Next
        End If

        ' Vouchers are linked to accounts by exact name within the same code; the POS and Amount1
        ' steps below rely on accountid being set here.
        ExecuteSQL("UPDATE Trvchr_" & GlCode & " SET accountid = maacct_" & GlCode & ".M_ID " & _
                  "FROM Trvchr_" & GlCode & " INNER JOIN Maacct_" & GlCode & " on Trvchr_" & GlCode & ".Name = Maacct_" & GlCode & ".Name  AND trvchr_" & GlCode & ".code =maacct_" & GlCode & ".code " & _
                  "Where Trvchr_" & GlCode & ".Code='" & GlCode & "'", CnnSQL)


        ExecuteSQL("UPDATE Trvchr_" & GlCode & " SET POS = maacct_" & GlCode & ".pos " & _
                  "FROM Trvchr_" & GlCode & " INNER JOIN Maacct_" & GlCode & " on Trvchr_" & GlCode & ".accountid = Maacct_" & GlCode & ".M_id  AND trvchr_" & GlCode & ".code =maacct_" & GlCode & ".code " & _
                  "Where Trvchr_" & GlCode & ".Code='" & GlCode & "'", CnnSQL)

        ' Sale and purchase rows take the master voucher type of the voucher row with the same Vno
        ' and code.
        ExecuteSQL("UPDATE CentPlantSaleData SET VTypeMstr = Trvchr_" & GlCode & ".VTypeMstr " & _
                  "FROM CentPlantSaleData INNER JOIN Trvchr_" & GlCode & " on CentPlantSaleData.Vno = Trvchr_" & GlCode & ".Vno  AND CentPlantSaleData.code =Trvchr_" & GlCode & ".code " & _
                  "Where CentPlantSaleData.Code='" & GlCode & "'", CnnSQL)

        ExecuteSQL("UPDATE CentPlantPurData SET VTypeMstr = Trvchr_" & GlCode & ".VTypeMstr " & _
                  "FROM CentPlantPurData INNER JOIN Trvchr_" & GlCode & " on CentPlantPurData.Vno = Trvchr_" & GlCode & ".Vno  AND CentPlantPurData.code =Trvchr_" & GlCode & ".code " & _
                  "Where CentPlantPurData.Code='" & GlCode & "'", CnnSQL)


        ' MX is the highest M_Id, and the Amount1 update below runs in windows of 1000 ids, so
        ' each statement covers at most 1001 ids.
        JRs.OpenTable("Select Isnull(max(M_Id),0) as MX from Maacct_" & GlCode & " Where  code='" & GlCode & "'", CnnSQL)
        If Val(JRs.Rows(0)("MX")) > 0 Then
            For Z = 1 To Val(JRs.Rows(0)("MX")) Step 1000
                If Z = 1 And Val(JRs.Rows(0)("MX")) < 1000 Then
                    CmdCloseBalance.Text = "Updating (" & Val(JRs.Rows(0)("MX")) & "/" & Val(JRs.Rows(0)("MX")) & ")"
                    CmdCloseBalance.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                Else
                    ' For MX = 2500 the passes start at Z = 1, 1001 and 2001, and the captions
                    ' read 1001/2500, 2001/2500 and, since 3001 is not below 2500, 2500/2500;
                    ' below 1000 a single pass shows MX/MX.
                    If Z + 1000 < Val(JRs.Rows(0)("MX")) Then
                        CmdCloseBalance.Text = "Updating(" & Z + 1000 & "/" & Val(JRs.Rows(0)("MX")) & ")"
                        CmdCloseBalance.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        CmdCloseBalance.Text = "Updating(" & Val(JRs.Rows(0)("MX")) & "/" & Val(JRs.Rows(0)("MX")) & ")"
                        CmdCloseBalance.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
                ' Amount1 is the opening Amount plus the sum of all Type 1 voucher amounts for the
                ' account, with isnull adding zero for an account with no vouchers. The window is
                ' inclusive at both ends, so boundary ids such as 1001 are computed twice with the
                ' same result.
                ExecuteSQL("UPDATE maacct_" & GlCode & " SET Amount1 = (SELECT Amount+(SELECT isnull(sum(amount),0) as TotDr FROM  Trvchr_" & GlCode & " WHERE Type=1 and code =MA.code  AND (AccountID) =MA.M_ID  )) FROM maacct_" & GlCode & " MA WHERE code ='" & GlCode & "'  and (M_id>=" & Z & " and M_id<=" & Z + 1000 & ")  ", CnnSQL)
            Next
        End If

        ' PosType is copied from maacct22's Type for the matching pos and code.
        ExecuteSQL("UPDATE Maacct_" & GlCode & " SET PosType = t.Type " & _
                          "FROM  Maacct_" & GlCode & " c " & _
                         "INNER JOIN maacct22 t ON c.Pos = t.pos AND c.code=t.code " & _
                         " WHERE c.code ='" & GlCode & "'", CnnSQL)


        CmdCloseBalance.Text = "Update Completed..."
        System.Windows.Forms.Application.DoEvents()
        CmdCloseBalance.Refresh()
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Recomputes Amount1 in maacct_Temp one account at a time: opening amount plus the Type 1
    ''' voucher total minus the Type 0 total from trvchr_Temp, matching names case-insensitively.
    ''' For amount 100, a Type 1 total of 50 and a Type 0 total of 30, Amount1 becomes 120.00.
    ''' Progress is shown on PB11, LB11 and the CmdCloseBalance caption, all reset at the end.
    ''' </summary>
    Public Sub Update_ClosingBalance_New()
        Dim Cramt As Double = 0
        Dim DrAmt As Double = 0
        Me.Cursor = Cursors.WaitCursor

        Dim rs1 As New VallavexTable
        Dim rsTot As New VallavexTable
        rs1.OpenTable("SELECT * FROM maacct_Temp WHERE code = '" & Trim(GlCode) & "' order by name", CnnSQL)

        Dim i As Integer
        If rs1.Rows.Count > 0 Then
            LB11.Visible = True
            LB11.Refresh()
            PB11.Visible = True

            PB11.Minimum = 0
            PB11.Maximum = rs1.Rows.Count
            PB11.Step = 1

            For i = 0 To rs1.Rows.Count - 1
                Cramt = 0
                DrAmt = 0
                ' DrAmt holds the opening balance; Cramt collects the net voucher movement and
                ' then the closing figure.
                DrAmt = Val(rs1.Value(i, "amount") & "")
                ' A sum over no rows returns NULL, which Val turns into 0, so an account without
                ' vouchers keeps its opening amount; upper() on the column and ToUpper on the
                ' value make the match case-insensitive.
                rsTot.OpenTable(("SELECT sum(amount) as TotDr FROM trvchr_Temp WHERE Type=1 and code = '" & Trim(GlCode) & "' AND upper(name) = '" & Replace(Trim(rs1.Value(i, "Name") & "").ToUpper, "'", "''") & "'"), CnnSQL)

                If rsTot.Rows.Count > 0 Then
                    Cramt = Val(rsTot.Value(0, "TotDr") & "")
                End If
                rsTot.Clear()

                rsTot.OpenTable(("SELECT sum(amount) as TotCr FROM trvchr_Temp WHERE Type=0 and code = '" & Trim(GlCode) & "' AND upper(name) = '" & Replace(Trim(rs1.Value(i, "Name") & "").ToUpper, "'", "''") & "'"), CnnSQL)
                If rsTot.Rows.Count > 0 Then
                    Cramt = Cramt - Val(rsTot.Value(0, "TotCr") & "")
                End If
                rsTot.Clear()
                ' Format rounds to two decimals as text, which is converted back into the Double
                ' Cramt.
                Cramt = Format(DrAmt + Cramt, "0.00")
                ExecuteSQL("UPDATE maacct_Temp set amount1=" & Val(Cramt) & " where code = '" & Trim(GlCode) & "' and m_id=" & Val(rs1.Value(i, "m_id") & ""))

                PB11.Value = i
                PB11.Refresh()
                ' The caption counts from 0 to Rows.Count - 1, so the last row shows equal numbers
                ' on both sides.
                CmdCloseBalance.Text = "(" & i & "/" & rs1.Rows.Count - 1 & ")"
                CmdCloseBalance.Refresh()
                System.Windows.Forms.Application.DoEvents()
            Next
        End If
        rsTot.Dispose()
        rs1.Dispose()

        PB11.Value = PB11.Maximum
        PB11.Visible = False
        LB11.Visible = False
        PB11.Refresh()
        LB11.Refresh()
        CmdCloseBalance.Text = "Update Closing Balances"
        CmdCloseBalance.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub Delete_LicCode()
        ' Removes the IMP_RND entry for this code whose M_Desc is the trimmed GLLicCode and whose
        ' M_F1 is GLLicCode from its 13th character onward.
        ExecuteSQL("Delete from M_Misc Where T_Type='IMP_RND'  and Code='" & GlCode & "' and M_Desc='" & Trim(GLLicCode) & "' and M_F1='" & Mid(GLLicCode, 13) & "'", CnnSQL)
    End Sub

End Class
