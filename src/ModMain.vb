Imports System.Data.Odbc

Module ModMain
    Public CnnBulk As New SqlClient.SqlConnection
    Public GLImpType As String
    Public GLLicCode As String
    Public GLClientID As String
    Public GLClientNM As String
    Public GLSUNIL As Boolean = False
    Public GLMDAxls As String
    Public GLFarVi As String
    Public GLWHDAY As String
    Public GLPrnProPlant_FixAss As Byte
    Public GLAssYrTF As Byte
    Public GLAuto3CD As Byte
    ''' <summary>
    ''' GLDrive supplies the drive prefix for the ini file written by Chk_PAN_Site, and FTyp is
    ''' overwritten on every non-empty call to SQLDate2.
    ''' </summary>
    Public FontH As String = "", FontD As String = "", FontF As String = "", GLFirmNoType As String, GLPrnSD As String, GLDated As Boolean = False, GLDrive As String = "C:", GLBlock As Boolean = False, FTyp As Byte 'FTyp =0 dd-mm-yyyy FTyp =1 mm-dd-yyyy
    Public GLUserVer As Double = 0.0
    Public GlVertType As String = "1"
    Public GblStatus As Char = "Y"
    Public GlToBy As Boolean = False
    Public TempItem As New ListBox 'comboset 
    Public TempItem2 As New ListBox 'comboset2
    Public GLVer, GLId, GLAssId As Double
    ''' <summary>
    ''' CnnSQL is the fixed connection behind the one-argument ExecuteSQL, ParamCommand, Fill_Combo,
    ''' the sum functions and the temp-table routines; ExecuteSQL and ExecuteReader run commands on
    ''' it directly, so it has to be open before they are called.
    ''' </summary>
    Public CnnSQL As New OdbcConnection
    Public CnnMDB As New OdbcConnection
    Public CnnHelp As New OdbcConnection
    ''' <summary>
    ''' GlCode restricts the account queries and updates in this module to one code; GlpCode is only
    ''' added as a second code when the temp table is copied.
    ''' </summary>
    Public GLCompany As String, GlCode As String, GlpCode As String, GlStatus As String
    Public GlMasCode As Boolean = False 'True  For Purchase and Sales page Mastercode
    Public GLSameGroup As Boolean = False 'True When We drop account in  Same Group
    Public GLSch As Boolean = False
    ''' <summary>
    ''' GLMDATitle forms the title of each date error and information box shown by this module.
    ''' </summary>
    Public GLx As Int32 = 424, GLy As Int32 = 330, GLTitle As String = "An JALRIVIA Software", GLHelp As String = "", GLMDATitle As String = "[Audit Manager]" 'Software  All form tilte bar
    Public GL1, GL2, GL3, GL4, GL5, GL6, GLSvrName, GLSvrPath As String
    Public GLSt_Date, GLEd_Date As Date, GLAss_Yr, GLDbName As String
    Public GLPreYr As Boolean = True
    ''' <summary>
    ''' GlDecimal and GlComma act as switches for FormatN: the first decides whether decimals
    ''' survive, the second whether digit grouping is applied at all.
    ''' </summary>
    Public GlComma As Boolean = True, GlDecimal As Boolean = True, GLDrCr As Boolean = False
    Public LoginNM As String
    Public LoginPwd As String
    Public count As Integer = 1

    Public GLFSch As Boolean = False
    Public GLYear As String
    Public GLFType As Boolean
    ''' <summary>
    ''' Temp_Account holds the name of the table made by Create_Temp_Account and is empty when none
    ''' exists; Drop_TempAccount reads and resets it.
    ''' </summary>
    Public Temp_Account As String
    ''' <summary>
    ''' FormatN casts rF values straight to ClsFormat.fTypeNum, so these numbers are what dFormatNUM
    ''' receives.
    ''' </summary>
    Public Enum rF
        Def = 1
        Indian = 2
        Million = 3
    End Enum
    ''' <summary>
    ''' Only rN.Amount changes FormatN's path; the other members take the same branch.
    ''' </summary>
    Public Enum rN
        Amount = 1
        OnlyNumber = 2
        Dec3 = 3
    End Enum

    ''' <summary>
    ''' Returns the first table the adapter filled, whether it has rows or not, typed as Object; the
    ''' adapter opens and closes a closed connection itself.
    ''' </summary>
    Function GetDataTable(ByVal str As String, ByVal CNN As OdbcConnection)
        Dim dtTEMP As Object, Cmd As New OdbcCommand, da As Object, ds As Object = New DataSet
        Cmd.CommandText = str : Cmd.Connection = CNN
        da = New OdbcDataAdapter(Cmd)
        da.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then dtTEMP = ds.Tables(0) Else dtTEMP = ds.Tables(0)
        Return dtTEMP
    End Function
    Sub ExportTOExcel(ByVal DG As DataGridView, ByVal Txt1 As String, ByVal Txt2 As String)
        Dim XL As Object, WB As Object, SH As Object, rowN As Double = 1, colN As Double = 1
        ' Excel is driven by late-bound COM automation, so Excel must be installed and every
        ' member call is resolved at run time; the workbook is shown before filling and left open
        ' for the user.
        XL = CreateObject("Excel.Application")
        WB = XL.Workbooks.Add : SH = WB.ActiveSheet
        XL.Visible = True
        ' Each non-empty title takes one bold 14-point row, so with both titles the headers land
        ' on row 3 and data starts at row 4; with none, headers are on row 1.
        If Txt1 <> "" Then
            XL.Cells(rowN, 1) = Txt1 : SH.Cells(rowN, 1).Font.Bold = True : SH.Cells(rowN, 1).Font.size = 14 : rowN = rowN + 1
        End If
        If Txt2 <> "" Then
            XL.Cells(rowN, 1) = Txt2 : SH.Cells(rowN, 1).Font.Bold = True : SH.Cells(rowN, 1).Font.size = 14 : rowN = rowN + 1
        End If
        ' Hidden grid columns are skipped in both the header and the data loops, so sheet columns
        ' stay packed from column 1 in grid order.
        For I = 0 To DG.Columns.Count - 1
            If DG.Columns(I).Visible = True Then
                XL.Cells(rowN, colN) = DG.Columns(I).HeaderText : SH.Cells(rowN, colN).Font.Bold = True : SH.Cells(rowN, colN).Font.size = 12 : colN = colN + 1
            End If
        Next
        rowN = rowN + 1
        For Ix = 0 To DG.Rows.Count - 1
            colN = 1
            For I = 0 To DG.Columns.Count - 1
                If DG.Columns(I).Visible = True Then
                    XL.Cells(rowN, colN) = DG.Item(I, Ix).Value : colN = colN + 1
                End If
            Next
            rowN = rowN + 1
        Next
        For I = 0 To DG.Columns.Count - 1
            ' Column sizing runs after all values are written, so widths reflect the exported
            ' data.
            If DG.Columns(I).Width > 0 Then XL.Columns(I + 1).AutoFit()
        Next
    End Sub
    Sub ExecuteReader(ByVal Qry As String, ByRef dReader As OdbcDataReader, ByVal Cnn As OdbcConnection) ' Execute a Reader
        Dim Cmd As OdbcCommand, Reconn As Boolean = False
        Cmd = New OdbcCommand(Qry, Cnn)
10:     Try
            ' On failure the reader is left as passed in; only the driver's "connection is busy"
            ' message triggers recovery, which closes and reopens Cnn and jumps back to label 10
            ' to try once more; Reconn stops a second retry, and any other error is dropped.
            dReader = Cmd.ExecuteReader()
            Cmd.Dispose()
        Catch ex As Exception
            If Err.Description = "ERROR [HY000] [Microsoft][ODBC SQL Server Driver]Connection is busy with results for another hstmt" And Reconn = False Then
                Reconn = True : Cnn.Close() : Cnn.Open() : GoTo 10
            End If
        End Try
    End Sub
    Sub DrawLineFloatNew(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Draws a 1-pixel very light grey line across y = 80 from x = 1 to 500, whatever the size
        ' of the control being painted.
        Dim pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte)), 1.0!)
        e.Graphics.DrawLine(pen, 1.0!, 80.0!, 500, 80.0!)
    End Sub

    Sub DrawBoxFloatNew(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal w As Integer, ByVal h As Integer)
        ' The 4-pixel pen straddles the rectangle's edges, so the 2-pixel inset and the sizes w -
        ' 5 and h - 5 keep the border within a w by h area.
        Dim pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(CType(182, Byte), CType(225, Byte), CType(176, Byte)), 4.0!)
        Dim rectangle As New System.Drawing.Rectangle(2, 2, w - 5, h - 5)
        e.Graphics.DrawRectangle(pen, rectangle)
    End Sub

    '*******************************************************************
    Sub ExecuteSQL(ByVal Qry As String) ' Execute a SQL
        Dim Cmd As OdbcCommand
        ' Runs on CnnSQL with a 360-second timeout; any exception is discarded, so a failed
        ' statement looks the same to the caller as a successful one.
        Try
            Cmd = New OdbcCommand(Qry, CnnSQL)
            Cmd.CommandTimeout = 360
            Cmd.ExecuteNonQuery() : Cmd.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>A command on CnnSQL whose ? marks take the values, in order.</summary>
    Function ParamCommand(ByVal Qry As String, ByVal ParamArray Values() As Object) As OdbcCommand
        ' ODBC binds parameters by position, so the "?" name passed to AddWithValue carries no
        ' meaning; the command is returned unexecuted, for the caller to run and dispose.
        ParamCommand = New OdbcCommand(Qry, CnnSQL)
        For Each Value In Values
            ParamCommand.Parameters.AddWithValue("?", Value)
        Next
    End Function

    ''' <summary>
    ''' Behaves like the one-argument overload but on the given connection; Drop_TempAccount uses it
    ''' with CnnSQL.
    ''' </summary>
    Sub ExecuteSQL(ByVal Qry As String, ByVal cnn As OdbcConnection) ' Execute a SQL
        Dim Cmd As OdbcCommand
        Try
            Cmd = New OdbcCommand(Qry, cnn)
            Cmd.CommandTimeout = 360
            Cmd.ExecuteNonQuery() : Cmd.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fill_Combo relies on this column order: CmbName at index 1 and F1 to F5 at 2 to 6. Adding a
    ''' column name a table already has throws, so this is called once on a table without these
    ''' columns.
    ''' </summary>
    Sub SET_CmbTable(ByRef cmbTable As DataTable)
        cmbTable.Clear()
        cmbTable.Columns.Add("ID", Type.GetType("System.Double"))
        cmbTable.Columns.Add("CmbName", Type.GetType("System.String"))
        cmbTable.Columns.Add("F1", Type.GetType("System.String"))
        cmbTable.Columns.Add("F2", Type.GetType("System.String"))
        cmbTable.Columns.Add("F3", Type.GetType("System.String"))
        cmbTable.Columns.Add("F4", Type.GetType("System.String"))
        cmbTable.Columns.Add("F5", Type.GetType("System.String"))
    End Sub

    ''' <summary>
    ''' cmbTable holds extra fields for several combos at once, keyed by CmbName and by ID, which
    ''' equals the item's index in that combo.
    ''' </summary>
    Sub Fill_Combo(ByVal Qry As String, ByRef cmb As ComboBox, ByRef cmbTable As DataTable)
        Dim dRead As OdbcDataReader = Nothing, dr As DataRow, I As Integer = 0
        cmb.Items.Clear()
        While I < cmbTable.Rows.Count
            If cmbTable.Rows(I).Item(1) = cmb.Name Then
                cmbTable.Rows(I).Delete()
            Else
                I = I + 1
            End If
        End While
        ' If the query fails, ExecuteReader leaves dRead as Nothing and the Read call below
        ' throws.
        ExecuteReader(Qry, dRead, CnnSQL)
        While dRead.Read
            cmb.Items.Add(dRead(0))
            dr = cmbTable.NewRow
            dr.Item("ID") = cmb.Items.Count - 1
            dr.Item("CmbName") = cmb.Name
            If dRead.FieldCount >= 1 Then For I = 1 To dRead.FieldCount - 1 : dr.Item(I + 1) = dRead(I) : Next
            cmbTable.Rows.Add(dr)
        End While
        dRead.Close()
    End Sub

    '****************Locked combo key press
    Private Sub KeyLock(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting KeyChar to Chr(0) swallows the key, keeping the apostrophe, the quote around
        ' text values this module concatenates into SQL, out of typed combo text.
        If e.KeyChar = "'" Then e.KeyChar = Chr(0)
    End Sub

    ''' <summary>
    ''' Only the form's direct controls are visited, so combos inside panels or group boxes get no
    ''' handler; each call attaches the handler again.
    ''' </summary>
    Sub Lock_KeyPress(ByRef Obj As Form)
        For Each ctl As Control In Obj.Controls
            If TypeOf ctl Is ComboBox Then AddHandler ctl.KeyPress, AddressOf KeyLock
        Next
    End Sub

    '************************Clear Control
    Sub ClearControl(ByRef Obj As Form)
        ' Like Lock_KeyPress, this walks only the form's direct child controls; nested text and
        ' combo boxes keep their text.
        For Each ctl As Control In Obj.Controls
            If TypeOf ctl Is TextBox Or TypeOf ctl Is ComboBox Then
                ctl.Text = ""
            End If
        Next
    End Sub

    '*****************reverse date**********************
    Function VallavexDate(ByVal rDate As String) As String
        ' Swaps the first and last parts: "2024-08-05" becomes "05-08-2024". Dots and slashes are
        ' turned into dashes first, and the input must contain two separators.
        If rDate = "" Then Return rDate
        rDate = Replace(Replace(rDate, ".", "-"), "/", "-")
        Dim ps1 As Integer = InStr(1, rDate, "-")
        Dim ps2 As Integer = InStr(ps1 + 1, rDate, "-")
        Dim Mon As String, Year As String
        Dim Day As String
        Mon = Mid(rDate, 1, ps1 - 1)
        Year = Mid(rDate, ps1 + 1, ps2 - ps1 - 1)
        Day = Mid(rDate, ps2 + 1)
        rDate = Day & "-" & Year & "-" & Mon
        Return rDate
    End Function

    ''' <summary>
    ''' The position of the digit 8 in the formatted sample date decides FTyp: found past position 2
    ''' sets it to 1, otherwise 0.
    ''' </summary>
    Function SQLDate2(ByVal rDate As String) As String 'Every Time
        If rDate = "" Then Return ""
        Dim S1, S2, DOM As String, TempVar() As String
        S1 = Format("01 August, 2005", "Short Date")
        S2 = InStr(1, S1, "8")
        ' Either branch swaps the first two dash-separated parts and joins with slashes, so
        ' "05-08-2024" becomes "08/05/2024".
        TempVar = Split(rDate, "-")
        If S2 > 2 Then
            DOM = TempVar(1) & "/" & TempVar(0) & "/" & TempVar(2)
            FTyp = 1
        Else
            DOM = TempVar(1) & "/" & TempVar(0) & "/" & TempVar(2)
            FTyp = 0
        End If
        Return DOM
    End Function
    ''' <summary>
    ''' The child is added to the parent before centring; "/" yields a Double rounded on assignment,
    ''' so parent width 500 and child width 201 give Left 150.
    ''' </summary>
    Sub SetCenter(ByVal ObjParent As Control, ByVal ObjChild As Control)
        ObjParent.Controls.Add(ObjChild)
        ObjChild.Left = (ObjParent.Width - ObjChild.Width) / 2
        ObjChild.Top = (ObjParent.Height - ObjChild.Height) / 2
        ObjChild.BringToFront()
    End Sub
    '-------------SetCenter Function for setting form in center-----------------
    'Parameters Passing in function
    'Me-Parent Form Name , FRM-Child Form Name
    Sub SetCenter(ByVal ObjParent As Form, ByVal ObjChild As Form, Optional ByVal MakeChild As Boolean = False)
        ' The vertical centre is taken over the parent's height less 40 pixels.
        If MakeChild = True Then ObjChild.MdiParent = ObjParent
        ObjChild.Left = (ObjParent.Width - ObjChild.Width) / 2
        ObjChild.Top = (ObjParent.Height - 40 - ObjChild.Height) / 2
    End Sub
    ''' <summary>
    ''' Rows always go into a table named "U_Account" in dSET, whatever the query, so a second call
    ''' adds to that same table.
    ''' </summary>
    Sub FillDataSet(ByRef dSET As DataSet, ByVal Qry As String, ByVal CNN As OdbcConnection)
        Dim Cmd As New OdbcCommand(Qry, CNN), da As OdbcDataAdapter
        da = New OdbcDataAdapter(Cmd)
        da.Fill(dSET, "U_Account")
    End Sub

    ''' <summary>
    ''' Accepts day-month-year with "-", "/" or "." separators, or five or more characters without
    ''' them; shows a message box and returns "" on rejected input, otherwise returns "dd-mm-yyyy".
    ''' </summary>
    Function Dateval(ByVal TempText As String) As String
        Dim I, P As Integer, STempText, RDate, MonStr, Month() As String, MonIndex As Integer, Year As Integer, Day As Integer
        If Trim(TempText) = "" Then Return ""
        RDate = ""
        Month = New String() {"JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}
        MonIndex = 0
        STempText = TempText
        STempText = Replace(STempText, "/", "-") : STempText = Replace(STempText, ".", "-")
        ' Undelimited input is split as two day digits, two month digits and the rest as year:
        ' "010824" becomes "01-08-24".
        If InStr(1, STempText, "-") = 0 Then If Len(STempText) > 4 Then STempText = Mid$(STempText, 1, 2) & "-" & Mid$(STempText, 3, 2) & "-" & Mid$(STempText, 5)
        For I = 1 To Len(STempText)
            If Mid(STempText, I, 1) = "-" Then P = P + 1
        Next I
        ' Rejects text with fewer or more than two dashes.
        If Not InStr(STempText, "-") <> 0 Or InStr(STempText, "-") = InStrRev(STempText, "-") Or P > 2 Then
            MsgBox("Invalid Date Format", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
            Return ""
        Else
            ' The month is the text between the two dashes, numeric or a three-letter
            ' abbreviation: in "12-mar-95", "MAR" maps to 3.
            MonStr = Mid(STempText, InStr(STempText, "-") + 1, InStrRev(STempText, "-") - InStr(STempText, "-") - 1)
            MonStr = UCase(MonStr)
            MonIndex = Val(MonStr)
            If MonIndex = 0 Then
                For I = 0 To 11 : If Month(I) = MonStr Then MonIndex = I + 1 : Exit For
                Next I
            End If
            If MonIndex < 1 Or MonIndex > 12 Then
                MsgBox("Invalid Month", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
                Return ""
            Else
                Day = Val(Mid(STempText, 1, InStr(STempText, "-") - 1))
                Year = Val(Mid(STempText, InStrRev(STempText, "-") + 1, Len(STempText) - InStrRev(STempText, "-")))
                ' Short years are widened: 30 to 99 get 1900 and 0 to 29 get 2000, so "24" becomes
                ' 2024 and "95" becomes 1995; three-digit years pass through unchanged.
                If Len(CStr(Year)) < 4 Then
                    If Year > 29 And Year < 100 Then Year = Year + 1900
                    If Year < 30 Then Year = Year + 2000
                End If
                If Val(Year) > 9999 Then
                    MsgBox("Invalid Year", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
                    Return ""
                ElseIf ((MonIndex = 1 Or MonIndex = 3 Or MonIndex = 5 Or MonIndex = 7 Or MonIndex = 8 Or MonIndex = 10 Or MonIndex = 12) And (Day > 31 Or Day < 1)) Then
                    MsgBox("Invalid Month Days", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
                    Return ""
                ElseIf ((MonIndex = 4 Or MonIndex = 6 Or MonIndex = 9 Or MonIndex = 11) And (Day > 30 Or Day < 1)) Then
                    MsgBox("Invalid Month Days", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
                    Return ""
                ElseIf MonIndex = 2 Then
                    If Year Mod 4 = 0 And (Day > 29 Or Day < 1) Then
                        MsgBox("Invalid month days", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
                        Return ""
                    ElseIf Year Mod 4 <> 0 And (Day > 28 Or Day < 1) Then
                        MsgBox("Invalid month days", MsgBoxStyle.Critical, GLMDATitle & " - Date Error")
                        Return ""
                    End If
                End If
                ' Day and month are padded to two digits, so "5/8/24" returns "05-08-2024".
                Return Format(Day, "00") & "-" & Format(MonIndex, "00") & "-" & Year
            End If
        End If
    End Function
    '**********************************************************
    Sub NotReady_Message()
        MsgBox("This options is not yet ready. It works after some days.", MsgBoxStyle.Information, GLMDATitle & ":- Information")
    End Sub
    Function FormatN(ByVal Num As Double, Optional ByVal NumType As rN = 1, Optional ByVal IsComma As Boolean = True, Optional ByVal nFormat As rF = 2) As String 'Default Indian
        Dim TVar As String = ""
        With New ClsFormat
            Num = ValR(Num)
            ' Three paths: with GlDecimal off the value is rounded to two places then cut at the
            ' point, 1234.567 giving "1234"; with Amount both places are kept, 12.5 giving
            ' "12.50"; otherwise Val drops trailing zeros, 12.50 giving "12.5".
            If Not GlDecimal Then
            ElseIf NumType = rN.Amount Then
                TVar = Format(Num, "###0.00") : GoTo L1
            End If
            TVar = Val(Format(Num, "###0.00") & "")
            If Not GlDecimal Then If InStr(TVar, ".") Then TVar = Mid(TVar, 1, InStr(TVar, ".") - 1)
L1:
            ' Grouping is applied only when IsComma and GlComma are both true; a leading "-," left
            ' by the formatter is collapsed to "-".
            If IsComma And GlComma Then TVar = .dFormatNUM(TVar, CType(nFormat, ClsFormat.fTypeNum))
            If Trim(Mid(TVar, 1, 2)) = "-," Then TVar = Replace(TVar, "-,", "-")
            Return (TVar)
        End With
    End Function
    ''' <summary>
    ''' Parentheses and commas are stripped before Val, so "(1,250.00)" yields 1250, not -1250;
    ''' empty text yields 0.
    ''' </summary>
    Function ValR(ByVal rValue As String) As Double
        rValue = Replace(rValue, "(", "")
        rValue = Replace(rValue, ")", "")
        If rValue = "" Then rValue = "0"
        Return Val(Replace(rValue, ",", ""))
    End Function
    ''' <summary>
    ''' Subtracts the total of rows with a_deb = 0 from the total of rows with a_deb = 1, over
    ''' non-group, unmerged rows under pKey with matching type and code; Assets and Expenditure keep
    ''' that sign and other types are negated, so totals 500 and 200 give 300 for Assets and -300
    ''' for Liabilities.
    ''' </summary>
    Function Sum_Of_Account(ByVal pKey As String, ByVal A_type As String, ByVal FldName As String, Optional ByVal TName As String = "U_Account") As Double               ''''''''   select * from U_Account where A_Key like 05.02%  A_Key Like  eg. 05.04%    A_Type = file,payment
        Dim TQry As New VallavexTable, rValue As Double = 0.0
        ' The pattern pKey & ".%" matches only keys below pKey, not pKey itself; a SUM over no
        ' rows comes back null, which Val turns into 0.
        TQry.OpenTable("SELECT sum(" & Trim(FldName) & ") FROM " & TName & " WHERE A_Group=0 AND rtrim(A_Key) Like '" & Trim(pKey) & ".%' AND A_Merge<>1 AND rtrim(A_Type) ='" & Trim(A_type) & "' AND rtrim(Code)='" & Trim(GlCode) & "' AND T_type='ACCOUNT' and a_deb = 1", CnnSQL)
        If TQry.Rows.Count > 0 Then rValue = Val(TQry.Rows(0).Item(0) & "")
        TQry.OpenTable("SELECT sum(" & Trim(FldName) & ") FROM " & TName & " WHERE A_Group=0 AND rtrim(A_Key) Like '" & Trim(pKey) & ".%' AND A_Merge<>1 AND rtrim(A_Type) ='" & Trim(A_type) & "' AND rtrim(Code)='" & Trim(GlCode) & "' AND T_type='ACCOUNT' and a_deb = 0", CnnSQL)
        If TQry.Rows.Count > 0 Then rValue = Val(rValue) - Val(TQry.Rows(0).Item(0) & "")
        TQry.Dispose()
        Select Case A_type
            Case "Assets", "Expenditure"
                Return Val(rValue)
            Case Else 'Else Case
                Return Val(rValue) * -1
        End Select
    End Function
    '**********************************************************
    Function Sum_Of_Account_ACC(ByVal pKey As String, ByVal A_type As String, ByVal FldName As String, Optional ByVal TName As String = "U_Account") As Double               ''''''''   select * from U_Account where A_Key like 05.02%  A_Key Like  eg. 05.04%    A_Type = file,payment
        Dim TQry As New VallavexTable, rValue As Double = 0.0
        TQry.OpenTable("SELECT sum(" & Trim(FldName) & ") FROM " & TName & " WHERE A_Group=0 AND (rtrim(A_Key) Like '" & Trim(pKey) & ".%' or rtrim(A_Key) Like '" & Trim(pKey) & "') AND A_Merge<>1 AND rtrim(A_Type) ='" & Trim(A_type) & "' AND rtrim(Code)='" & Trim(GlCode) & "' AND T_type='ACCOUNT' and a_deb = 1", CnnSQL)
        If TQry.Rows.Count > 0 Then rValue = Val(TQry.Rows(0).Item(0) & "")
        TQry.OpenTable("SELECT sum(" & Trim(FldName) & ") FROM " & TName & " WHERE A_Group=0 AND (rtrim(A_Key) Like '" & Trim(pKey) & ".%' or rtrim(A_Key) Like '" & Trim(pKey) & "') AND A_Merge<>1 AND rtrim(A_Type) ='" & Trim(A_type) & "' AND rtrim(Code)='" & Trim(GlCode) & "' AND T_type='ACCOUNT' and a_deb = 0", CnnSQL)
        If TQry.Rows.Count > 0 Then rValue = Val(rValue) - Val(TQry.Rows(0).Item(0) & "")
        TQry.Dispose()
        Select Case A_type
            Case "Assets", "Expenditure"
                Return Val(rValue)
            Case Else 'Else Case
                Return Val(rValue) * -1
        End Select
    End Function
    '**********************************************************************************
    Function SUM(ByVal Qry As String) As Double              ''''''''   select * from U_Account where A_Key like 05.02%  A_Key Like  eg. 05.04%    A_Type = file,payment
        Dim TQry As New VallavexTable, rOpen As Double = 0.0
        TQry.OpenTable(Qry, CnnSQL)
        If TQry.Rows.Count > 0 Then rOpen = Val(TQry.Rows(0).Item(0) & "")
        Return rOpen
    End Function
    '**********************************************************************************
    Function SUM(ByVal A_Type As String, ByVal Qry As String) As Double             ''''''''   select * from U_Account where A_Key like 05.02%  A_Key Like  eg. 05.04%    A_Type = file,payment
        Dim rOpen As Double = 0.0, TQry As New VallavexTable
        TQry.OpenTable(Qry & " AND a_deb=1", CnnSQL) : rOpen = Val(TQry.Rows(0).Item("rSum") & "")
        TQry.OpenTable(Qry & " AND a_deb=0", CnnSQL) : rOpen = rOpen - Val(TQry.Rows(0).Item("rSum") & "")
        TQry.Dispose()
        Select Case A_Type
            Case "Assets", "Expenditure"
                Return Val(rOpen)
            Case Else 'Else Case
                Return Val(rOpen) * -1
        End Select
    End Function
    ''' <summary>
    ''' Makes each leaf account's a_deb and a_pdeb flags agree with its type: Assets and Expenditure
    ''' rows flagged 0 are set to 1, Liabilities and Income rows flagged 1 are set to 0, and the
    ''' paired balance is negated each time, so an Assets row with a_bal 100 and a_deb 0 becomes
    ''' -100 and 1.
    ''' </summary>
    Sub RepairTreeBalances(Optional ByVal TName As String = "U_Account")
        Dim TQry As New VallavexTable
        TQry.OpenTable("SELECT id from " & TName & " where a_group=0  and code='" & Trim(GlCode) & "' and t_type='ACCOUNT' and (a_type='Assets' or a_type='Expenditure') and a_deb=0", CnnSQL)
        ' Each row is updated by its own statement through ExecuteSQL, whose errors are discarded,
        ' so a failed update leaves that row as it was.
        If TQry.Rows.Count > 0 Then For I = 0 To TQry.Rows.Count - 1 : ExecuteSQL("UPDATE " & TName & " set a_bal=a_bal*-1,a_deb=1 where code='" & Trim(GlCode) & "' and id=" & Val(TQry.Value(I, "id") & "")) : Next
        TQry.Clear()
        TQry.OpenTable("SELECT id from " & TName & " where a_group=0  and code='" & Trim(GlCode) & "' and t_type='ACCOUNT' and (a_type='Assets' or a_type='Expenditure') and a_pdeb=0", CnnSQL)
        If TQry.Rows.Count > 0 Then For I = 0 To TQry.Rows.Count - 1 : ExecuteSQL("UPDATE " & TName & " set a_pbal=a_pbal*-1,a_pdeb=1 where code='" & Trim(GlCode) & "' and id=" & Val(TQry.Value(I, "id") & "")) : Next
        TQry.Clear()
        TQry.OpenTable("SELECT id from " & TName & " where a_group=0  and code='" & Trim(GlCode) & "' and t_type='ACCOUNT' and (a_type='Liabilities' or a_type='Income') and a_deb=1", CnnSQL)
        If TQry.Rows.Count > 0 Then For I = 0 To TQry.Rows.Count - 1 : ExecuteSQL("UPDATE " & TName & " set a_bal=a_bal*-1,a_deb=0 where code='" & Trim(GlCode) & "' and id=" & Val(TQry.Value(I, "id") & "")) : Next
        TQry.Clear()
        TQry.OpenTable("SELECT id from " & TName & " where a_group=0  and code='" & Trim(GlCode) & "' and t_type='ACCOUNT' and (a_type='Liabilities' or a_type='Income') and a_pdeb=1", CnnSQL)
        If TQry.Rows.Count > 0 Then For I = 0 To TQry.Rows.Count - 1 : ExecuteSQL("UPDATE " & TName & " set a_pbal=a_pbal*-1,a_pdeb=0 where code='" & Trim(GlCode) & "' and id=" & Val(TQry.Value(I, "id") & "")) : Next
        TQry.Dispose()
    End Sub
    ''' <summary>
    ''' Moves the contents of folder Aid1 under folder Aid2, then deletes Aid1's row; both must be
    ''' group rows of type Atype, and nothing changes if either is missing.
    ''' </summary>
    Sub Del_Fol_In_Fol(ByVal Aid1 As Double, ByVal Aid2 As Double, ByVal Atype As String)
        Dim CKey As String
        Dim TQrySrc As New VallavexTable, TQryDes As New VallavexTable, TQryDes1 As New VallavexTable
        TQrySrc.OpenTable("Select distinct A_Name,A_Key,A_Pkey,A_ID from U_Account where A_ID=" & Val(Aid2) & " and A_Type='" & Trim(Atype) & "' and A_Group=1 and code='" & GlCode & "' and T_Type='ACCOUNT' order by A_Pkey", CnnSQL)
        If TQrySrc.Rows.Count > 0 Then
            TQryDes.OpenTable("Select A_Name,A_Key,A_Pkey,A_ID from U_Account where A_ID=" & Val(Aid1) & " and A_Type='" & Trim(Atype) & "' and A_Group=1 and code='" & GlCode & "' and T_Type='ACCOUNT' order by A_Type,A_Pkey", CnnSQL)
            If TQryDes.Rows.Count > 0 Then
                ' Every row whose A_Pkey starts with the removed folder's key gets A_Pkey set to
                ' the kept folder's key and its A_Key rewritten by Replace, so with keys "05.02"
                ' and "05.04" a child "05.02.01" becomes "05.04.01".
                TQryDes1.OpenTable("Select A_Name,A_Key,A_Pkey,A_ID from U_Account where A_Type='" & Trim(Atype) & "' and A_Pkey like'" & Trim(TQryDes.Value(0, "A_Key")) & "%' and code='" & GlCode & "' and T_Type='ACCOUNT' order by A_key", CnnSQL)
                If TQryDes1.Rows.Count > 0 Then
                    For I = 0 To TQryDes1.Rows.Count - 1
                        CKey = Replace(TQryDes1.Value(I, "A_Key"), TQryDes.Value(0, "A_Key"), TQrySrc.Value(0, "A_Key"))
                        ExecuteSQL("Update U_Account set A_Pkey='" & Trim(TQrySrc.Value(0, "A_Key")) & "',A_Key='" & Trim(CKey) & "' where A_ID=" & Val(TQryDes1.Value(I, "A_ID")) & " and A_Type='" & Atype & "' and code='" & GlCode & "' and T_Type='ACCOUNT'")
                    Next
                End If
                ' The delete runs once the folder being removed is found, whether or not it had
                ' children.
                ExecuteSQL("Delete from U_Account where A_ID='" & Trim(TQryDes.Value(0, "A_ID")) & "' and A_Type='" & Trim(Atype) & "' and code='" & GlCode & "' and T_Type='ACCOUNT'")
            End If
        End If
    End Sub
    Sub TEMP_Import(ByVal NewCode As String, Optional ByVal CreateTable As Boolean = True)
        ' Table creation happens only when CreateTable is true.
        If CreateTable = True Then Create_Temp_Account()
    End Sub
    Sub Drop_TempAccount()
        Try
            ' With no recorded name there is nothing to drop; the name is reset after the call,
            ' and since ExecuteSQL discards errors it is reset even if the drop failed.
            If Temp_Account = "" Then Exit Sub
            ExecuteSQL("Drop Table " & Temp_Account, CnnSQL) : Temp_Account = ""
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    Sub Fill_Temp_Account(Optional ByVal PCode As String = "", Optional ByVal CreateTable As Boolean = True)
        Dim LstCode As String = GlCode
        ' An empty PCode falls back to GlCode before being handed on.
        If PCode = "" Then PCode = GlCode
        TEMP_Import(PCode, CreateTable)
    End Sub
    Sub Create_Temp_Account()
        ' Probes TEMP, then TEMP1, TEMP2 and so on, looping back to label 10 until sysobjects
        ' lists no user table of that name.
        Dim TName As String = "TEMP", Cntr As Double = 0.0, MTQry As New VallavexTable, STr As String
10:     MTQry.OpenTable("Select Name from sysobjects where name='" & TName & "' and xtype='U'", CnnSQL)
        If MTQry.Rows.Count > 0 Then Cntr = Cntr + 1 : TName = "TEMP" & Cntr : GoTo 10
        STr = "IF NOT EXISTS (SELECT * from sysobjects where name='" & TName & "' and xtype='U') "
        ' SELECT INTO builds the table from U_Account rows for GlCode or GlpCode; the IF NOT
        ' EXISTS guard repeats the name check on the server, and the chosen name is stored for
        ' Drop_TempAccount.
        ExecuteSQL(STr & " Select * INTO " & TName & " from U_Account where code='" & GlCode & "' or code='" & GlpCode & "'")
        Temp_Account = TName
    End Sub
    Sub Chk_PAN_Site(ByVal TempPAN As String)
        Dim TQry As New clsIniFile
        ' The PAN is written to the CHALLAN section of an ini file on GLDrive before the program
        ' starts; Shell returns without waiting, and a message box appears instead when CheckPath
        ' reports the file missing.
        TQry.INIFileName = GLDrive & "\itaxsite.ini"
        TQry.WriteValue("CHALLAN", "PAN", TempPAN) : TQry = Nothing
        If CheckPath(Application.StartupPath & "\chk_PAn.exe") Then Shell(Application.StartupPath & "\chk_Pan.exe", AppWinStyle.NormalFocus) Else MsgBox("Chk_Pan.exe file not found...")
    End Sub
End Module
