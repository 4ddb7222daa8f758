Partial Friend Class VallavexImport

    ' Tally master XML, read line by line: one row per LEDGER with its opening balance
    ' (Dr negative as Tally writes it) and its PARENT group as Type; XLSErr when it can't be read.
    Private Sub ReadTallyXMLFile(ByRef rS As VallavexTable, ByVal rPath As String)
        Dim ln As String
        Dim _name As String = "", _parent As String = ""
        Dim _ob As Double = 0
        Dim _inLedger As Boolean = False

        XLSErr = False
        SetFields_Tally(rS)
        Try
            Using _rd As New IO.StreamReader(rPath)
                While _rd.Peek() > -1
                    ln = _rd.ReadLine()
                    If InStr(ln, "<LEDGER NAME=""") > 0 Then
                        Dim _st As Integer = InStr(ln, "NAME=""") + 6
                        _name = TallyText(Mid(ln, _st, InStr(_st, ln, """") - _st))
                        _parent = "" : _ob = 0 : _inLedger = True
                    ElseIf _inLedger And InStr(ln, "<PARENT>") > 0 Then
                        _parent = TallyText(Mid(ln, InStr(ln, ">") + 1, InStr(ln, "</") - InStr(ln, ">") - 1))
                    ElseIf _inLedger And InStr(ln, "<OPENINGBALANCE>") > 0 Then
                        _ob = Val(Mid(ln, InStr(ln, ">") + 1))
                    ElseIf _inLedger And InStr(ln, "</LEDGER>") > 0 Then
                        rS.Rows.Add(_name, IIf(_ob < 0, _ob, 0), IIf(_ob > 0, _ob, 0), _parent)
                        _inLedger = False
                    End If
                End While
            End Using
        Catch ex As Exception
            XLSErr = True
            MsgBox("[Tally] " & ex.Message)
        End Try
    End Sub

    ' Entities decoded, and quotes treated as FillTable_TallyXML treats the trial balance names.
    Private Function TallyText(ByVal s As String) As String
        s = Replace(Replace(Replace(s, "&amp;", "&"), "&apos;", "'"), "&quot;", """")
        Return Replace(Replace(Trim(s), "'", " "), """", "")
    End Function
End Class
