' Converts the day-book text report in the application folder into an Excel 97-2003 workbook saved
' beside it, with one sheet row per voucher leg: book, voucher number, date, debit account and
' amount, credit account and amount, and remarks. ReadTxtFileToExcel drives Excel by late binding,
' writes a heading row, then walks the text line by line. A flag turns parsing on at a
' column-heading line and off at a page heading. Each parsed line is treated as a wrapped remark,
' a voucher's first line or a further leg. The row counter and the voucher's running debit and
' credit totals are shared by every branch and decide which row a line lands on. The text file
' must exist before the call, and a workbook of the same name is replaced.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Text

Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Globalization
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices


Partial Public Class FrmImportMaster_Ledger_Day
    Inherits Form


    Public Sub ReadTxtFileToExcel()

        ' The Excel objects are typed Object, so every call on them is late bound and resolved
        ' only at run time.
        Dim xlApp, xlBookBk, xlSheetBk As Object

        xlApp = CreateObject("Excel.Application")
        Dim iRowCntBk As Integer = 1
        ' Workbooks.Add makes the new book active, and every Cells call below goes through the
        ' application object, so all output lands on that book's active sheet.
        xlBookBk = xlApp.Workbooks.Add
        xlSheetBk = xlBookBk.ActiveSheet

        Dim iExcelRowBk As Integer = 1
        ' Row 1 holds the eight column titles, and these column numbers are the ones every branch
        ' below writes to.
        xlApp.Cells(iExcelRowBk, 1) = "Book"
        xlApp.Cells(iExcelRowBk, 2) = "Vou No."
        xlApp.Cells(iExcelRowBk, 3) = "Vou.Date"
        xlApp.Cells(iExcelRowBk, 4) = "Debit A/c."
        xlApp.Cells(iExcelRowBk, 5) = "Debit Amount"
        xlApp.Cells(iExcelRowBk, 6) = "Credit A/c."
        xlApp.Cells(iExcelRowBk, 7) = "Credit Amount"
        xlApp.Cells(iExcelRowBk, 8) = "Remarks"


        Dim datefrmt, formatstr As String

        datefrmt = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        If datefrmt = "dd-MM-yyyy" Or datefrmt = "dd/MM/yyyy" Then
            formatstr = "DMY"
        ElseIf datefrmt = "MM-dd-yyyy" Or datefrmt = "MM/dd-yyyy" Then
            formatstr = "MDY"
        End If

        ' The counter points at the next empty row from here on. Leg lines write to it and advance
        ' it, while wrapped remarks go to the row above it.
        iExcelRowBk += 1

        Dim filePath As String = Application.StartupPath + "\TempSaralDayBook.txt"

        Dim lines As String() = File.ReadAllLines(filePath)

        ' IsMatch is 1 from a column-heading line until the next line containing "Day Book". Only
        ' lines in that span are parsed, so page headings and anything before the first column
        ' heading are never written.
        Dim IsMatch As Integer = 0

        ' Running totals of the current voucher. A voucher's first line resets them and each
        ' further leg adds to them. They are compared when the next voucher starts and when a leg
        ' carries only one amount.
        Dim DebitAmt, CrAmt As Double

        DebitAmt = 0
        CrAmt = 0

        For Each line As String In lines

            ' Blank lines are dropped before the flag logic, so they never end a voucher or add
            ' text to remarks.
            If line Is Nothing OrElse line.Trim() = "" Then
                Continue For
            End If

            ' The heading test runs first, so a line holding both a column heading and "Day Book"
            ' turns parsing on. Heading lines themselves are not written.
            If InStr(line, "Debit A/c. Credit A/c. Amount Remarks") > 0 Or InStr(line, "No. Date Amount Amount") > 0 Then
                IsMatch = 1
            ElseIf InStr(line, "Day Book") > 0 Then
                IsMatch = 0
            Else

                If IsMatch = 1 Then

                    ' Splitting on one space keeps an empty entry for each extra space in a run of
                    ' spaces. Those entries count in words.Length and shift the word positions
                    ' used below.
                    Dim words() As String = line.Trim().Split(" ")

                    ' A line of one or two words is taken as wrapped remarks and appended to the
                    ' last row written, unless its second word is an amount with decimals
                    ' ("Cash 200.00" is a leg). It does not advance the row counter.
                    If words.Length <= 2 And Not (words.Length = 2 AndAlso IsNumeric(words(1)) AndAlso InStr(words(1), ".") > 0) Then

                        xlApp.Cells(iExcelRowBk - 1, 8) = xlApp.Cells(iExcelRowBk - 1, 8).value & " " & line.Trim()

                    ElseIf Regex.IsMatch(line.Trim(), "\d[\d,]*\.?\d*") = False Then

                        ' This test only needs one digit somewhere, so a longer line with no
                        ' digits at all is also joined to the previous row's remarks.
                        xlApp.Cells(iExcelRowBk - 1, 8) = xlApp.Cells(iExcelRowBk - 1, 8).value & " " & line.Trim()

                    ElseIf words.Length > 1 Then

                        ' The third word decides the kind of line. A date there, or any
                        ' ten-character word containing a slash, marks a voucher's first line,
                        ' which carries book, voucher number and date before the accounts.
                        If words.Length > 2 AndAlso (IsDate(words(2)) = True Or (InStr(words(2), "/") > 0 And Len(words(2)) = 10)) Then


                            ' If the previous voucher's totals differ after rounding to whole
                            ' units, the counter steps back and the new voucher overwrites the
                            ' last row written. For example, 100.40 against 100.00 rounds to 100
                            ' both ways and keeps the row, while 150 against 100 does not. Both
                            ' totals start at zero, so the first voucher lands on row 2.
                            If Math.Round(DebitAmt, 0) <> Math.Round(CrAmt) Then
                                iExcelRowBk = iExcelRowBk - 1
                            End If

                            DebitAmt = 0
                            CrAmt = 0

                            xlApp.Cells(iExcelRowBk, 1) = words(0)
                            xlApp.Cells(iExcelRowBk, 2) = words(1)
                            ' Characters 1-2 go first, characters 4-5 pass through ChkMonth into
                            ' the middle, and characters 7-10 go last. The leading apostrophe
                            ' makes Excel keep the result as text instead of converting it.
                            xlApp.Cells(iExcelRowBk, 3) = "'" & Mid(words(2), 1, 2) & "-" & ChkMonth(Mid(words(2), 4, 2)) & "-" & Mid(words(2), 7, 4)


                            Dim textBeforeDebitAmount As String = ""

                            ' ''Loop through the words and build the textBeforeDebitAmount variable
                            For j = 3 To words.Length - 1

                                ' An amount has decimals, so a number in the account name
                                ' ("SBI 50200") stays part of the name.
                                If IsNumeric(words(j)) = False Or InStr(words(j), ".") = 0 Then

                                    textBeforeDebitAmount = textBeforeDebitAmount & words(j) & " "


                                    ' The collected text is re-checked after each word, so an
                                    ' amount glued to a word ("Sales1,250.00") is still found even
                                    ' though the word as a whole is not numeric.
                                    Dim input As String = textBeforeDebitAmount

                                    ''pattern matches the numeric part of the input string using a regular expression pattern
                                    Dim pattern As String = "^(.*?)(\d[\d,]*\.\d+)(.*)$"

                                    ' Group 1 is the shortest text before the first amount, group 2
                                    ' is the digit run with commas and its decimals, and group 3 is
                                    ' the rest. "Sales 1,250.00Cash " gives "Sales", "1,250.00" and
                                    ' "Cash". Digits without decimals inside an account name
                                    ' ("HDFC-50100") do not match.
                                    Dim match As Match = System.Text.RegularExpressions.Regex.Match(input, pattern)

                                    ' ''Check if a match is found
                                    If match.Success = True Then
                                        ''Get the debit amount and the string before it
                                        Dim debitAmount As String = match.Value
                                        Dim debitAmountIndex As Integer = match.Index
                                        Dim debitCreditAccount As String = match.Groups(1).Value.Trim()
                                        Dim debitAmtText As String = match.Groups(2).Value.Trim()
                                        Dim crAcmt As String = match.Groups(3).Value.Trim()


                                        ' Column 6 gets the text after the amount only as a first
                                        ' guess at the credit account. The credit scan that
                                        ' follows overwrites it when it finds a credit amount.
                                        xlApp.Cells(iExcelRowBk, 4) = debitCreditAccount
                                        xlApp.Cells(iExcelRowBk, 5) = Replace(debitAmtText, ",", "")
                                        ' Val stops at the first character it cannot read, so
                                        ' commas are removed first: "1,250.00" becomes 1250. Val
                                        ' always reads a dot as the decimal point, whatever the
                                        ' culture.
                                        DebitAmt = Val(Replace(debitAmtText, ",", ""))
                                        xlApp.Cells(iExcelRowBk, 6) = crAcmt
                                        textBeforeDebitAmount = ""

                                        ' Jumps into the credit scan after word j, which is shared
                                        ' with the case where the debit amount is a word on its
                                        ' own.
                                        GoTo Nextline3
                                    End If
                                Else

                                    ' Word j is a standalone decimal amount, so everything
                                    ' collected so far is the debit account. The amount is written
                                    ' as a number here, but as text in the glued-amount branch
                                    ' above.
                                    xlApp.Cells(iExcelRowBk, 4) = textBeforeDebitAmount
                                    xlApp.Cells(iExcelRowBk, 5) = Val(Replace(words(j), ",", ""))
                                    DebitAmt = Val(Replace(words(j), ",", ""))
                                    textBeforeDebitAmount = ""

Nextline3:
                                    ' Text words after the debit amount build the credit account.
                                    ' The first numeric word, with or without decimals, ends the
                                    ' scan as the credit amount.
                                    For cnt1 = j + 1 To words.Length - 1

                                        If IsNumeric(words(cnt1)) = False Then
                                            textBeforeDebitAmount = textBeforeDebitAmount & words(cnt1) & " "

                                        Else


                                            ' Before the numeric word is used, the collected text
                                            ' is checked for an amount of its own, with optional
                                            ' decimals. If one is found, the text is split into
                                            ' credit account, amount and remarks, and the numeric
                                            ' word itself is not used.
                                            Dim input2 As String = textBeforeDebitAmount

                                            ''pattern matches the numeric part of the input string using a regular expression pattern
                                            Dim pattern2 As String = "^(.*?)(\d[\d,]*\.?\d*)(.*)$"

                                            Dim match2 As Match = System.Text.RegularExpressions.Regex.Match(input2, pattern2)

                                            ' ''Check if a match is found
                                            If match2.Success = True Then

                                                Dim creditAmount As String = match2.Value
                                                Dim creditAmountIndex As Integer = match2.Index
                                                Dim crCreditAccount As String = match2.Groups(1).Value.Trim()
                                                Dim creditAmt As String = match2.Groups(2).Value.Trim()
                                                Dim crlastAcmt As String = match2.Groups(3).Value.Trim()


                                                xlApp.Cells(iExcelRowBk, 6) = crCreditAccount
                                                xlApp.Cells(iExcelRowBk, 7) = Replace(creditAmt, ",", "")
                                                CrAmt = Val(Replace(creditAmt, ",", ""))
                                                xlApp.Cells(iExcelRowBk, 8) = crlastAcmt

                                                GoTo Nextline4
                                            End If
                                            ' The collected text holds no amount, so it is the
                                            ' credit account and the numeric word is the credit
                                            ' amount.
                                            xlApp.Cells(iExcelRowBk, 6) = textBeforeDebitAmount
                                            xlApp.Cells(iExcelRowBk, 7) = Replace(words(cnt1), ",", "")

                                            CrAmt = Val(Replace(words(cnt1), ",", ""))
                                            textBeforeDebitAmount = ""

                                            ' Every word after the credit amount is joined,
                                            ' space-separated, into the remarks column.
                                            For cnt2 = cnt1 + 1 To words.Length - 1
                                                textBeforeDebitAmount = textBeforeDebitAmount & words(cnt2) & " "

                                                cnt1 = cnt2
                                                j = cnt2
                                            Next
                                            xlApp.Cells(iExcelRowBk, 8) = textBeforeDebitAmount
                                            textBeforeDebitAmount = ""

                                            GoTo Nextline4
                                        End If
                                    Next

Nextline4:
                                    ' Text is still collected here when no numeric word followed
                                    ' the debit amount. It is also left in place by the split
                                    ' above, which is then redone with the same result. An amount
                                    ' glued into the text, such as "Cash500.00", is split into
                                    ' credit account, amount and remarks. Text without digits
                                    ' leaves the columns unchanged.
                                    If textBeforeDebitAmount <> "" Then
                                        Dim input3 As String = textBeforeDebitAmount

                                        ''pattern matches the numeric part of the input string using a regular expression pattern
                                        Dim pattern3 As String = "^(.*?)(\d[\d,]*\.?\d*)(.*)$"

                                        Dim match3 As Match = System.Text.RegularExpressions.Regex.Match(input3, pattern3)

                                        ' ''Check if a match is found
                                        If match3.Success = True Then
                                            Dim debitAmount As String = match3.Value
                                            Dim debitAmountIndex As Integer = match3.Index
                                            Dim debitCreditAccount As String = match3.Groups(1).Value.Trim()
                                            Dim debitAmtText As String = match3.Groups(2).Value.Trim()
                                            Dim crAcmt As String = match3.Groups(3).Value.Trim()


                                            xlApp.Cells(iExcelRowBk, 6) = debitCreditAccount
                                            xlApp.Cells(iExcelRowBk, 7) = Replace(debitAmtText, ",", "")
                                            CrAmt = Val(Replace(debitAmtText, ",", ""))
                                            xlApp.Cells(iExcelRowBk, 8) = crAcmt

                                            textBeforeDebitAmount = ""
                                        End If
                                    End If

                                    ' Only one debit and credit pair is read from a voucher's
                                    ' first line, so the word loop ends once the debit amount has
                                    ' been handled.
                                    Exit For
                                End If
                            Next

                        Else


                            ' A line with two or more words, some digit and no date in the third
                            ' word is a further leg of the current voucher. It gets its own row,
                            ' and its amounts are added to the running totals instead of replacing
                            ' them.
                            Dim textBeforeDebitAmount As String = ""
                            ' n1 marks that a debit amount was placed and n2 that a credit amount
                            ' was. A leg with only a debit is reconsidered after the scans.
                            Dim n1 As Integer = 0
                            Dim n2 As Integer = 0
                            ' ''Loop through the words and build the textBeforeDebitAmount variable
                            For j = 0 To words.Length - 1

                                ' Unlike the first-line scan, any numeric word counts as the debit
                                ' amount here, with or without decimals. The glued-amount check
                                ' also accepts digits without decimals, so a digit run inside an
                                ' account name is read as an amount.
                                If IsNumeric(words(j)) = False Then

                                    textBeforeDebitAmount = textBeforeDebitAmount & words(j) & " "


                                    Dim input As String = textBeforeDebitAmount

                                    ''pattern matches the numeric part of the input string using a regular expression pattern
                                    Dim pattern As String = "^(.*?)(\d[\d,]*\.?\d*)(.*)$"

                                    Dim match As Match = System.Text.RegularExpressions.Regex.Match(input, pattern)

                                    ' ''Check if a match is found
                                    If match.Success = True Then
                                        ''Get the debit amount and the string before it
                                        Dim debitAmount As String = match.Value
                                        Dim debitAmountIndex As Integer = match.Index
                                        Dim debitCreditAccount As String = match.Groups(1).Value.Trim()
                                        Dim debitAmtText As String = match.Groups(2).Value.Trim()
                                        Dim crAcmt As String = match.Groups(3).Value.Trim()


                                        xlApp.Cells(iExcelRowBk, 4) = debitCreditAccount
                                        xlApp.Cells(iExcelRowBk, 5) = Replace(debitAmtText, ",", "")
                                        ' Legs add to the totals rather than replacing them, so
                                        ' the totals hold the sum of every leg of the voucher
                                        ' written so far.
                                        DebitAmt += Val(Replace(debitAmtText, ",", ""))
                                        xlApp.Cells(iExcelRowBk, 6) = crAcmt
                                        textBeforeDebitAmount = ""

                                        GoTo Nextline2

                                    End If
                                Else
                                    xlApp.Cells(iExcelRowBk, 4) = textBeforeDebitAmount
                                    xlApp.Cells(iExcelRowBk, 5) = Val(Replace(words(j), ",", ""))
                                    DebitAmt += Val(Replace(words(j), ",", ""))

Nextline2:
                                    n1 = 1
                                    textBeforeDebitAmount = ""

                                    ' Same credit scan as on a voucher's first line, except that
                                    ' credit amounts add to CrAmt and set n2.
                                    For cnt1 = j + 1 To words.Length - 1

                                        If IsNumeric(words(cnt1)) = False Then
                                            textBeforeDebitAmount = textBeforeDebitAmount & words(cnt1) & " "


                                        Else


                                            Dim input2 As String = textBeforeDebitAmount

                                            ''pattern matches the numeric part of the input string using a regular expression pattern
                                            Dim pattern2 As String = "^(.*?)(\d[\d,]*\.?\d*)(.*)$"

                                            Dim match2 As Match = System.Text.RegularExpressions.Regex.Match(input2, pattern2)

                                            ' ''Check if a match is found
                                            If match2.Success = True Then

                                                Dim creditAmount As String = match2.Value
                                                Dim creditAmountIndex As Integer = match2.Index
                                                Dim crCreditAccount As String = match2.Groups(1).Value.Trim()
                                                Dim creditAmt As String = match2.Groups(2).Value.Trim()
                                                Dim crlastAcmt As String = match2.Groups(3).Value.Trim()


                                                xlApp.Cells(iExcelRowBk, 6) = crCreditAccount
                                                xlApp.Cells(iExcelRowBk, 7) = Replace(creditAmt, ",", "")
                                                CrAmt += Val(Replace(creditAmt, ",", ""))
                                                xlApp.Cells(iExcelRowBk, 8) = crlastAcmt
                                                n2 = 1
                                                textBeforeDebitAmount = ""
                                                GoTo Nextline

                                            End If
                                            xlApp.Cells(iExcelRowBk, 6) = textBeforeDebitAmount

                                            xlApp.Cells(iExcelRowBk, 7) = Replace(words(cnt1), ",", "")

                                            CrAmt += Val(Replace(words(cnt1), ",", ""))
                                            n2 = 1
                                            textBeforeDebitAmount = ""
                                            For cnt2 = cnt1 + 1 To words.Length - 1

                                                textBeforeDebitAmount = textBeforeDebitAmount & words(cnt2) & " "

                                                cnt1 = cnt2
                                                j = cnt2
                                            Next

                                            xlApp.Cells(iExcelRowBk, 8) = textBeforeDebitAmount
                                            textBeforeDebitAmount = ""
                                            GoTo Nextline

                                        End If
                                    Next
Nextline:
                                    ' A credit amount glued into the leftover text is split out
                                    ' here. The jump then skips the single-amount rule, because
                                    ' this leg has both sides.
                                    If textBeforeDebitAmount <> "" Then
                                        Dim input3 As String = textBeforeDebitAmount

                                        ''pattern matches the numeric part of the input string using a regular expression pattern
                                        Dim pattern3 As String = "^(.*?)(\d[\d,]*\.?\d*)(.*)$"

                                        Dim match3 As Match = System.Text.RegularExpressions.Regex.Match(input3, pattern3)

                                        ' ''Check if a match is found
                                        If match3.Success = True Then
                                            Dim debitAmount As String = match3.Value
                                            Dim debitAmountIndex As Integer = match3.Index
                                            Dim debitCreditAccount As String = match3.Groups(1).Value.Trim()
                                            Dim debitAmtText As String = match3.Groups(2).Value.Trim()
                                            Dim crAcmt As String = match3.Groups(3).Value.Trim()


                                            xlApp.Cells(iExcelRowBk, 6) = debitCreditAccount
                                            xlApp.Cells(iExcelRowBk, 7) = Replace(debitAmtText, ",", "")
                                            CrAmt += Val(Replace(debitAmtText, ",", ""))
                                            xlApp.Cells(iExcelRowBk, 8) = crAcmt

                                            textBeforeDebitAmount = ""

                                            GoTo Nextline1
                                        End If
                                    End If
                                    ' A leg that yielded only a debit amount moves to the credit
                                    ' side when the voucher's debits already exceed its credits.
                                    ' For example, a first line with debit 500 and credit 300,
                                    ' followed by "Bank 200.00", gives debit 700 against 300. The
                                    ' 200 then moves to columns 6 and 7, leaving 500 against 500.
                                    ' When debits do not exceed credits, the amount stays a debit.
                                    If n1 = 1 And n2 = 0 Then
                                        If DebitAmt <> CrAmt Then
                                            If DebitAmt > CrAmt Then
                                                ' Copies the account and amount across and shifts
                                                ' the amount from the debit total to the credit
                                                ' total. Then it clears the debit cells so the row
                                                ' shows a single credit.
                                                xlApp.Cells(iExcelRowBk, 6) = xlApp.Cells(iExcelRowBk, 4).value
                                                xlApp.Cells(iExcelRowBk, 7) = xlApp.Cells(iExcelRowBk, 5).value
                                                CrAmt = CrAmt + Val(xlApp.Cells(iExcelRowBk, 7).value)
                                                DebitAmt = DebitAmt - Val(xlApp.Cells(iExcelRowBk, 7).value)
                                                xlApp.Cells(iExcelRowBk, 4) = ""
                                                xlApp.Cells(iExcelRowBk, 5) = ""
                                            End If
                                        End If
                                    End If
                                    GoTo Nextline1
                                End If
                            Next
                        End If
' Each line reaching this branch ends here, whether by a jump, by Exit For or by its loops running
' out, so it advances the counter exactly once after any step back above.
Nextline1:
                        iExcelRowBk += 1

                    End If
                End If
            End If

        Next
        ' With alerts off, SaveAs replaces an existing file of the same name without a prompt.
        xlApp.DisplayAlerts = False
        ' Format 56 is Excel's 97-2003 workbook format, matching the .xls extension.
        xlBookBk.Saveas(Application.StartupPath + "\TempSaralDayBook.xls", 56)
        ' Quit closes the Excel instance started at the top, after the workbook has been saved.
        xlApp.Quit()

    End Sub


End Class
