Imports System.IO

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans the file as text, line by line, for group entries. A "&lt;GROUP NAME=" line gives the
    ''' name, a "&lt;PARENT" line gives the parent, and "&lt;/TALLYMESSAGE&gt;" commits the pair.
    ''' All MAACCT2 rows for the code are removed first, then each group gets a sequential pos. The
    ''' name and pos are also kept in TAcc and TAccPos at the same index. The return value is the
    ''' next unused pos.
    ''' </summary>
    Public Function ProcessMaster_TXT(ByVal rpath As String, PBMx As Double) As Double

        Dim myCount As Integer = 0
        Dim Flag As Boolean = False
        Dim path As String = rpath
        Dim f As New FileInfo(path)
        Dim line As String = ""
        Dim cols() As String = {}
        Dim Str As String = ""
        Dim Status As Object
        Dim GroupID As Double
        Dim CNT As Integer = 0
        ' With the old rows gone, the max query normally yields 1 as the first pos.
        ExecuteSQL("DELETE from MAACCT2 where code='" & GlCode & "'")

        Dim RsMaxM_id As New VallavexTable
        RsMaxM_id.OpenTable("SELECT isnull(max(pos)+1,1) as mID FROM MAACCT2 WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
        If RsMaxM_id.Rows.Count > 0 Then GroupID = Val(RsMaxM_id.Value(0, "mID") & "")
        RsMaxM_id.Dispose() : RsMaxM_id = Nothing

        If f.Exists = False Then
        End If
        PB2.Minimum = 0
        PB2.Maximum = PBMx
        PB2.Step = 1

        Dim Str1 As String = ""
        Dim tmp As Integer
        Dim fs As System.IO.FileStream
        Dim ln As String

        ' FileMode.Open raises an error if the file does not exist.
        fs = New System.IO.FileStream(path, IO.FileMode.Open)
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(fs)
        While reader.Peek() > -1

            ln = reader.ReadLine()

            ' For `<GROUP NAME="Sundry Debtors" RESERVEDNAME="">`, the name starts 2 past the
            ' first "=" (14) and ends 2 before RESERVEDNAME (28), giving Mid(ln,14,14) = "Sundry
            ' Debtors". Without RESERVEDNAME, InStr gives 0, tmpEnd becomes -2, and the next quote
            ' after the start is used as the end.
            If InStr(ln, "<GROUP NAME=", CompareMethod.Binary) > 0 Then
                Dim tmpStart As Integer = InStr(ln, "=", CompareMethod.Binary) + 2
                Dim tmpEnd As Integer = InStr(ln, "RESERVEDNAME", CompareMethod.Binary) - 2
                If tmpEnd < 0 Then tmpEnd = InStr(tmpStart, ln, """", CompareMethod.Binary)
                ' &amp; is decoded, but &apos; and line-break entities are removed rather than
                ' turned into characters.
                line = Replace(Mid(ln, tmpStart, tmpEnd - tmpStart), "&amp;", "&")
                line = Replace(line, "&apos;", "")
                line = Replace(line, "&#13;&#10;", "")
                line = Replace(line, "&#13;", "")
                line = Replace(line, "&#10;", "")
                line = Replace(line, vbLf, "")

                Status = 1
            End If

            ' A PARENT line counts only after a group name has been read. A self-closing tag means
            ' no parent. Otherwise the parent is the text between the first ">" and the first
            ' "</".
            If InStr(ln, "<PARENT", CompareMethod.Binary) > 0 And Status = 1 Then
                If InStr(ln, "<PARENT/>", CompareMethod.Binary) > 0 Then
                    Str1 = ""
                Else
                    Dim tmpStart As Integer = InStr(ln, ">", CompareMethod.Binary) + 1
                    Dim tmpEnd As Integer = InStr(ln, "</", CompareMethod.Binary)
                    Str1 = Replace(Mid(ln, tmpStart, tmpEnd - tmpStart), "&amp;", "&")
                    Str1 = Replace(Str1, "&apos;", "")
                    Str1 = Replace(Str1, "&#13;&#10;", "")
                    Str1 = Replace(Str1, "&#13;", "")
                    Str1 = Replace(Str1, "&#10;", "")
                    Str1 = Replace(Str1, vbLf, "")
                    Str1 = Replace(Str1, "'", "''")
                End If

                Status = 1
            End If

            If InStr(ln, "</TALLYMESSAGE>", CompareMethod.Binary) > 0 And Status = 1 Then
                Status = 2
            End If

            If Status = 2 Then
                ' Each group becomes one VALUES tuple with a trailing comma, which is cut off
                ' before sending.
                Str = Str & "('" & Replace(Replace(line, "'", ""), "|", "\") & "'," & Val(GroupID) & ",'" & GlCode & "','" & Str1 & "'),"
                TAcc(CNT) = line
                TAccPos(CNT) = Val(GroupID)

                CNT = CNT + 1
                myCount = myCount + 1
                ' Rows are inserted 500 per statement.
                If myCount >= 500 Then
                    Str = Mid(Str, 1, Len(Str) - 1) : Str = "INSERT INTO MAACCT2(name,pos,code,Parent) values " & Str & "" : ExecuteSQL(Str) : Str = ""
                    myCount = 0
                End If
                GroupID = GroupID + 1
                PB2.Value = tmp + 1
                ' Resetting Status makes PARENT and closing tags ignored until the next group
                ' name.
                Status = 0
                line = "" : Str1 = ""
            End If
            PB2.Refresh()
        End While
        PB2.Value = PB2.Maximum : PB2.Refresh()
        If Str <> "" Then
            Str = Mid(Str, 1, Len(Str) - 1) : Str = "INSERT INTO MAACCT2(name,pos,code,Parent) values " & Str & "" : ExecuteSQL(Str) : Str = ""
        End If
        reader.Close()
        fs.Close()
        ' After 3 groups numbered from 1, this returns 4. Callers use it as the pos of the
        ' "General Group" fallback.
        Return GroupID

    End Function
    ''' <summary>
    ''' Both this and ProcessMaster take the path from TxtMaster.Text. They load groups, add
    ''' "General Group" at the returned pos, then import ledgers that fall back to that pos. This
    ''' one uses the _New ledger routine.
    ''' </summary>
    Private Sub ProcessMaster_New(ByVal rpath As String)
        Dim maxID = ProcessMaster_TXT(TxtMaster.Text, 10000)
        ExecuteSQL("INSERT INTO MAACCT2(name,pos,code) values('General Group'," & Val(maxID) & ",'" & GlCode & "')")
        PB2.Visible = True
        ProcessMaster_Ledger_TXT_New(TxtMaster.Text, maxID)
    End Sub
    Private Sub ProcessMaster(ByVal rpath As String)
        Dim maxID = ProcessMaster_TXT(TxtMaster.Text, 10000)
        ExecuteSQL("INSERT INTO MAACCT2(name,pos,code) values('General Group'," & Val(maxID) & ",'" & GlCode & "')")
        PB2.Visible = True
        ProcessMaster_Ledger_TXT(TxtMaster.Text, maxID)
    End Sub

    ''' <summary>
    ''' Scans for ledger entries: name, parent group and GSTIN. An existing MAACCT account (matched
    ''' on trimmed, upper-cased name) gets its pos and GSTIN updated. A missing account is inserted
    ''' with type 1 and amount 0. Pos comes from the MAACCT2 group named as parent, else maxID. So
    ''' groups and "General Group" must already be loaded.
    ''' </summary>
    Public Sub ProcessMaster_Ledger_TXT(ByVal rpath As String, ByVal maxID As Double)
        Dim myCount As Integer = 0
        Dim Flag As Boolean = False
        Dim path As String = rpath
        Dim f As New FileInfo(path)
        Dim line As String = ""
        Dim cols() As String = {}
        If f.Exists = False Then
        End If
        PB2.Minimum = 0
        PB2.Maximum = 10000
        PB2.Step = 1
        PB2.Visible = True

        Dim RavGSTIN As String = ""
        Dim fs As System.IO.FileStream
        Dim Str1, ln As String
        fs = New System.IO.FileStream(path, IO.FileMode.Open)
        Dim reader As System.IO.StreamReader = New System.IO.StreamReader(fs)
        Dim Status As Byte = 0
        Dim Status2 As Byte = 0
        Str1 = ""
        While reader.Peek() > -1

            ln = reader.ReadLine()

            ' Status = 0 means a new name is taken only when no entry is open. Quotes are doubled
            ' for the SQL lookups.
            If InStr(ln, "<LEDGER NAME=", CompareMethod.Binary) > 0 And Status = 0 Then
                Dim tmpStart As Integer = InStr(ln, "=", CompareMethod.Binary) + 2
                Dim tmpEnd As Integer = InStr(ln, "RESERVEDNAME", CompareMethod.Binary) - 2
                ' When RESERVEDNAME is missing, the rest of the line after the opening quote is
                ' taken.
                If tmpEnd > 0 Then
                    line = Replace(Mid(ln, tmpStart, tmpEnd - tmpStart), "&amp;", "&")
                Else
                    line = Replace(Mid(ln, tmpStart), "&amp;", "&")
                End If
                line = Replace(line, "&apos;", "")
                line = Replace(line, "&#13;&#10;", "")
                line = Replace(line, "&#13;", "")
                line = Replace(line, "&#10;", "")
                line = Replace(line, vbLf, "")
                line = Replace(line, "|", "\")
                line = Replace(line, "'", "''")
                Status = 1
            End If

            If InStr(ln, "<PARENT", CompareMethod.Binary) > 0 And Status = 1 Then
                If InStr(ln, "<PARENT/>", CompareMethod.Binary) > 0 Then
                    Str1 = ""
                Else
                    Dim tmpStart As Integer = InStr(ln, ">", CompareMethod.Binary) + 1
                    Dim tmpEnd As Integer = InStr(ln, "</", CompareMethod.Binary)
                    Str1 = Replace(Mid(ln, tmpStart, tmpEnd - tmpStart), "&amp;", "&")
                    Str1 = Replace(Str1, "&apos;", "")
                    Str1 = Replace(Str1, "&#13;&#10;", "")
                    Str1 = Replace(Str1, "&#13;", "")
                    Str1 = Replace(Str1, "&#10;", "")
                    Str1 = Replace(Str1, vbLf, "")
                    Str1 = Replace(Str1, "'", "''")
                End If
            End If

            ' A GSTIN line marks the entry complete at once. Any PARENT line after it belongs to
            ' no entry, because Status returns to 0.
            If InStr(ln, "<PARTYGSTIN>", CompareMethod.Binary) > 0 Then
                Dim tmpStart As Integer = InStr(ln, ">", CompareMethod.Binary) + 1
                Dim tmpEnd As Integer = InStr(ln, "</", CompareMethod.Binary)
                RavGSTIN = Replace(Mid(ln, tmpStart, tmpEnd - tmpStart), "'", "''")
                Status2 = 1
            End If
            If InStr(ln, "</LEDGER>", CompareMethod.Binary) > 0 And Status = 1 Then
                Status2 = 1
            End If

            ' An entry is written when a name is open and either a GSTIN or the closing tag has
            ' been seen.
            If Status = 1 And Status2 = 1 Then
                Dim RsCheck As New VallavexTable, RsCheck2 As New VallavexTable, RsMaxM_id As New VallavexTable
                RsCheck.OpenTable("SELECT M_id from MAACCT where code='" & GlCode & "' and upper(rtrim(Name))='" & UCase(Trim(line)) & "'", CnnSQL)
                If RsCheck.Rows.Count > 0 Then
                    ' A blank parent sends the account to "General Group".
                    If Trim(Str1) = "" Then
                        ExecuteSQL("UPDATE MAACCT Set pos=" & Val(maxID) & ",GSTIN='" & RavGSTIN & "' where code='" & GlCode & "' and m_id=" & Val(RsCheck.Value(0, "m_id") & ""))
                    Else
                        ' If the parent group is not found, the existing account is left
                        ' unchanged.
                        RsCheck2.OpenTable("SELECT pos from MAACCT2 where code='" & GlCode & "' and upper(rTrim(Name))='" & UCase(Trim(Str1)) & "'", CnnSQL)
                        If RsCheck2.Rows.Count > 0 Then
                            ExecuteSQL("UPDATE MAACCT Set pos=" & Val(RsCheck2.Value(0, "pos") & "") & " , GSTIN='" & RavGSTIN & "' where code='" & GlCode & "' and m_id=" & Val(RsCheck.Value(0, "m_id") & ""))
                        End If
                        RsCheck2.Clear()
                    End If
                Else
                    ' Each new account takes max(M_id)+1 for the code at the time of its insert.
                    RsMaxM_id.OpenTable("SELECT isnull(max(M_id)+1,1) as MID FROM MAACCT WHERE rtrim(code) = '" & Trim(GlCode) & "' ", CnnSQL)
                    If RsMaxM_id.Rows.Count > 0 Then
                        If UCase(Trim(Str1)) = "" Then
                            ' The stored name has apostrophes removed, matching how ProcessLedger
                            ' stores names.
                            ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount,pos,GSTIN) values(" & Val(RsMaxM_id.Value(0, "MID") & "") & ",'" & GlCode & "','" & Replace(Replace(Trim(line), "'", ""), "|", "\") & "',1,0," & Val(maxID) & ",'" & RavGSTIN & "')")
                        Else
                            RsCheck2.OpenTable("SELECT pos from MAACCT2 where code='" & GlCode & "' and upper(Name)='" & UCase(Trim(Str1)) & "'", CnnSQL)
                            If RsCheck2.Rows.Count > 0 Then
                                ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount,pos,GSTIN) values(" & Val(RsMaxM_id.Value(0, "MID") & "") & ",'" & GlCode & "','" & Replace(Replace(Trim(line), "'", ""), "|", "\") & "',1,0," & Val(RsCheck2.Value(0, "pos") & "") & ",'" & RavGSTIN & "')")
                            Else
                                ' A parent not found in MAACCT2 places the new account under
                                ' "General Group".
                                ExecuteSQL("INSERT INTO MAACCT(M_id,code,name,type,amount,pos,GSTIN) values(" & Val(RsMaxM_id.Value(0, "MID") & "") & ",'" & GlCode & "','" & Replace(Replace(Trim(line), "'", ""), "|", "\") & "',1,0," & Val(maxID) & ",'" & RavGSTIN & "')")
                            End If
                            RsCheck2.Clear()
                        End If
                    End If
                    RsMaxM_id.Clear()
                End If
                ' Clears the per-entry values so the next ledger starts empty.
                line = "" : Str1 = "" : RavGSTIN = ""
                Status = 0 : Status2 = 0
                myCount = myCount + 1
            End If
            ' The counter wraps to 1 at 10000, so the bar cycles instead of overflowing its
            ' maximum.
            If myCount >= PB2.Maximum Then myCount = 1
            PB2.Value = myCount
            PB2.Refresh() : PB2.Visible = True
            Application.DoEvents()
        End While
        PB2.Value = PB2.Maximum
        PB2.Refresh()
        reader.Close()
        fs.Close()
    End Sub
End Class
