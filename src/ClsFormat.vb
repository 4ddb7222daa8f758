''' <summary>
''' Changes text case and adds thousands separators to numeric strings. dFormatCASE sends text to
''' the proper-case or upper-case helper, and dFormatNUM sends a numeric string to Indian grouping,
''' three-digit grouping, or returns it unchanged. Both grouping helpers use the same steps: split
''' off any fraction at the first dot, set aside the last three integer digits, then group the
''' remaining digits from the right. No state carries over between calls.
''' </summary>
Public Class ClsFormat
    Public Enum ftypestr
        ProperCase = 1
        UpperCase = 2
    End Enum
    Public Enum fTypeNum
        Def = 1
        Indian = 2
        Million = 3
    End Enum
    Dim mvarsValue As String
    Public Function dFormatCASE(ByVal strText As String, ByVal fType As ftypestr) As String
        ' An enum value that matches no Case gets an empty string back.
        dFormatCASE = ""
        Select Case fType
            Case ftypestr.ProperCase
                dFormatCASE = dProperCase(strText)
            Case ftypestr.UpperCase
                dFormatCASE = dUpperCase(strText)
        End Select
    End Function

    Public Function dFormatNUM(ByVal dvalue As String, Optional ByVal fTypeNum As fTypeNum = fTypeNum.Def) As String
        Dim sVal As String
        dFormatNUM = ""
        If IsNumeric(Val(dvalue)) Then
            ' The string is formatted as the caller typed it, not as a parsed number.
            sVal = dvalue
            Select Case fTypeNum
                Case SelviNo.ClsFormat.fTypeNum.Indian
                    dFormatNUM = IndianFormat(sVal)
                Case SelviNo.ClsFormat.fTypeNum.Million
                    dFormatNUM = MillionFormat(sVal)
                Case SelviNo.ClsFormat.fTypeNum.Def
                    dFormatNUM = sVal
            End Select
        End If
    End Function
    Private Function IndianFormat(ByVal SValue As String) As String
        Dim N_Val, C_Val As String
        Dim Loop_k As Integer
        Dim LastGroup As String
        IndianFormat = ""
        LastGroup = ""
        C_Val = ""
        N_Val = ""
        ' InStr gives 0 when there is no dot, which reads as False. N_Val keeps the dot itself, so
        ' "1234.50" splits into "1234" and ".50".
        If InStr(SValue, ".") Then
            N_Val = Mid(SValue, InStr(SValue, "."))
            SValue = Mid(SValue, 1, InStr(SValue, ".") - 1)
        End If
        Loop_k = Len(SValue)
        ' Indian grouping splits off the last three digits, then takes pairs: "1234567" becomes
        ' "567", then "34", then "12", giving "12,34,567".
        If Loop_k > 3 Then
            LastGroup = Mid(SValue, Loop_k - 2)
            SValue = Mid(SValue, 1, Loop_k - 3)
            Loop_k = Len(SValue)
            Do While Loop_k > 0
                ' When one digit is left over, as in "123" before the last group, it becomes the
                ' leading group: "1,23".
                If Loop_k = 1 And C_Val <> "" Then
                    C_Val = SValue & "," & C_Val
                    Exit Do
                ElseIf Loop_k = 1 And C_Val = "" Then
                    C_Val = SValue
                    Exit Do
                Else
                    If C_Val = "" Then
                        C_Val = Mid(SValue, Loop_k - 1)
                    Else
                        C_Val = Mid(SValue, Loop_k - 1) & "," & C_Val
                    End If
                    SValue = Mid(SValue, 1, Loop_k - 2)
                End If
                Loop_k = Len(SValue)
            Loop
        End If
        ' With three or fewer integer digits, both parts stay empty and the integer part is kept
        ' as is, so "999" stays "999".
        If C_Val = "" And LastGroup = "" Then
            C_Val = SValue
        Else
            C_Val = C_Val & "," & LastGroup
        End If
        If N_Val <> "" Then IndianFormat = C_Val & N_Val Else IndianFormat = C_Val
    End Function
    Private Function MillionFormat(ByVal SValue As String) As String
        Dim N_Val, C_Val As String
        Dim Loop_k As Integer
        Dim LastGroup As String
        MillionFormat = ""
        LastGroup = ""
        C_Val = ""
        N_Val = ""
        If InStr(SValue, ".") Then
            N_Val = Mid(SValue, InStr(SValue, "."))
            SValue = Mid(SValue, 1, InStr(SValue, ".") - 1)
        End If
        Loop_k = Len(SValue)
        ' This branch works like the Indian one but takes triples: "1234567" becomes "567", then
        ' "234", then "1", giving "1,234,567".
        If Loop_k > 3 Then
            LastGroup = Mid(SValue, Loop_k - 2)
            SValue = Mid(SValue, 1, Loop_k - 3)
            Loop_k = Len(SValue)
            Do While Loop_k > 0
                ' Any leftover of one to three digits becomes the leading group.
                If Loop_k <= 3 And C_Val <> "" Then
                    C_Val = SValue & "," & C_Val
                    Exit Do
                ElseIf Loop_k <= 3 And C_Val = "" Then
                    C_Val = SValue
                    Exit Do
                Else
                    If C_Val = "" Then
                        C_Val = Mid(SValue, Loop_k - 2)
                    Else
                        C_Val = Mid(SValue, Loop_k - 2) & "," & C_Val
                    End If
                    SValue = Mid(SValue, 1, Loop_k - 3)
                End If
                Loop_k = Len(SValue)
            Loop
        End If
        If C_Val = "" And LastGroup = "" Then
            C_Val = SValue
        Else
            C_Val = C_Val & "," & LastGroup
        End If
        If N_Val <> "" Then MillionFormat = C_Val & N_Val Else MillionFormat = C_Val
    End Function

    Private Function dProperCase(ByVal strText As String) As String
        Dim i As Integer
        Dim ln As String, s As String, sT As String
        dProperCase = ""
        sT = ""
        s = ""
        ln = ""
        ' Empty or whitespace-only input returns an empty string.
        If Trim(strText) <> "" Then
            strText = LCase(strText)

            For i = 1 To Len(strText)
                ln = Mid(strText, i, 1)
                If i = 1 Then
                    ln = UCase(ln)
                End If
                ' After a space or dot, the first character that is neither gets capitalised, so
                ' "hello world.x" becomes "Hello World.X".
                If ln = " " Or ln = "." Then

                    ' The inner loop moves the For counter i itself to use up the whole run. Next
                    ' then steps past the capitalised character.
                    Do While ln = " " Or ln = "."

                        sT = sT & ln
                        i = i + 1
                        ' If the run reaches the end of the text, ln is cleared so that nothing
                        ' extra is added.
                        If i > Len(strText) Then ln = "" : GoTo Part2
                        ln = Mid(strText, i, 1)
                    Loop
Part2:
                    sT = (sT) & UCase(ln)
                Else
                    sT = (sT) & ln
                End If

            Next
            dProperCase = sT
        Else
            dProperCase = ""
        End If
    End Function
    Private Function dUpperCase(ByVal strText As String) As String
        dUpperCase = StrConv(strText, VbStrConv.Uppercase)
    End Function

End Class
