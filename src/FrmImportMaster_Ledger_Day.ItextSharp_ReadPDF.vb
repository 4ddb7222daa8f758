Partial Public Class FrmImportMaster_Ledger_Day

    ''' <summary>
    ''' Writes the text of the Saral day book PDF (TxtPath1) into TempSaralDayBook.txt beside the
    ''' program, one line per printed line, pages in order, and hands on to ReadTxtFileToExcel.
    ''' The text is read from each page's content stream: the shown strings are placed at their
    ''' positions, gathered into lines by height (top first) and joined left to right with one space.
    ''' </summary>
    Private Sub ItextSharp_ReadPDF()
        ' The reader is opened on the path typed in TxtPath1 and closed only after every page has
        ' been read; Lines collects the rows of all pages in page order.
        Dim Reader As New PdfReader(TxtPath1.Text)
        Dim Lines As New List(Of String)

        For PageNo As Integer = 1 To Reader.NumberOfPages
            ' Piece points at the piece being filled, so show operators that follow each other
            ' without a position change append to the same piece.
            Dim Pieces As New List(Of Object())  ' {x, y, text}
            ' Ctm starts as the identity matrix on every page, and q and Q save and restore it
            ' through the Saved stack.
            Dim Ctm() As Double = {1, 0, 0, 1, 0, 0}
            Dim Saved As New Stack(Of Double())
            Dim Lx, Ly, Leading As Double
            Dim Piece As Object() = Nothing
            Dim Parser As New PdfContentParser(New PrTokeniser(Reader.GetPageContent(PageNo)))
            Dim Operands As New List(Of PdfObject)

            Do
                ' Parse fills Operands with the operands followed by the operator as the last
                ' element; an empty list marks the end of the content stream.
                Parser.Parse(Operands)
                If Operands.Count = 0 Then Exit Do
                Dim Op As String = Operands(Operands.Count - 1).ToString()
                Dim N = Function(i As Integer) CDbl(CType(Operands(i), PdfNumber).DoubleValue)

                Select Case Op
                    ' The clone keeps later cm changes from altering the saved copy.
                    Case "q" : Saved.Push(CType(Ctm.Clone(), Double()))
                    Case "Q" : If Saved.Count > 0 Then Ctm = Saved.Pop()
                    Case "cm"
                        ' The operand matrix is multiplied by the current one in PDF's row-vector
                        ' order; for example, identity followed by cm 1 0 0 1 0 792 gives Ctm(5) =
                        ' 792, so text at Ly = 10 lands at y = 802.
                        Ctm = {N(0) * Ctm(0) + N(1) * Ctm(2), N(0) * Ctm(1) + N(1) * Ctm(3),
                               N(2) * Ctm(0) + N(3) * Ctm(2), N(2) * Ctm(1) + N(3) * Ctm(3),
                               N(4) * Ctm(0) + N(5) * Ctm(2) + Ctm(4), N(4) * Ctm(1) + N(5) * Ctm(3) + Ctm(5)}
                    Case "BT" : Lx = 0 : Ly = 0 : Piece = Nothing
                    Case "TL" : Leading = N(0)
                    ' Only the translation part of Tm is kept; its scale and rotation are not
                    ' applied to positions.
                    Case "Tm" : Lx = N(4) : Ly = N(5) : Piece = Nothing
                    Case "Td", "TD"
                        ' TD also sets the leading to minus ty, so TD 0 -12 moves down 12 and
                        ' makes Leading 12.
                        Lx += N(0) : Ly += N(1) : Piece = Nothing
                        If Op = "TD" Then Leading = -N(1)
                    Case "T*", "'", """" : Ly -= Leading : Piece = Nothing
                End Select

                ' For ' and " the Select above has already moved down a line, so their text starts
                ' a new piece on that line.
                If Op = "Tj" Or Op = "TJ" Or Op = "'" Or Op = """" Then
                    Dim Shown As String = ""
                    ' The string or array is the operand just before the operator; for " this is
                    ' the string that follows the two spacing numbers.
                    Dim Arg As PdfObject = Operands(Operands.Count - 2)
                    If TypeOf Arg Is PdfArray Then
                        For Each Item As PdfObject In CType(Arg, PdfArray).ArrayList
                            If TypeOf Item Is PdfString Then
                                Shown &= CType(Item, PdfString).ToUnicodeString()
                            ElseIf CType(Item, PdfNumber).DoubleValue < -200 Then
                                Shown &= " "
                            End If
                        Next
                    Else
                        Shown = CType(Arg, PdfString).ToUnicodeString()
                    End If
                    If Piece Is Nothing Then
                        ' The position is the line origin mapped through Ctm and is fixed when the
                        ' piece starts.
                        Piece = {Lx * Ctm(0) + Ly * Ctm(2) + Ctm(4), Lx * Ctm(1) + Ly * Ctm(3) + Ctm(5), ""}
                        Pieces.Add(Piece)
                    End If
                    Piece(2) &= Shown
                End If
            Loop

            ' Pieces within two points of height share a line.
            Dim Rows As New List(Of List(Of Object()))
            For Each P In Pieces.OrderByDescending(Function(x) CDbl(x(1)))
                ' Each piece is compared with the first, highest piece of the current row; pieces
                ' at y 700, 698.5 and 697 split, because 697 is 3 from 700.
                If Rows.Count = 0 OrElse Math.Abs(CDbl(Rows(Rows.Count - 1)(0)(1)) - CDbl(P(1))) > 2 Then Rows.Add(New List(Of Object()))
                Rows(Rows.Count - 1).Add(P)
            Next
            For Each Row In Rows
                ' A row whose pieces are all blank still adds an empty line.
                Lines.Add(String.Join(" ", Row.OrderBy(Function(x) CDbl(x(0))).Select(Function(x) CStr(x(2)).Trim()).Where(Function(s) s <> "")))
            Next
        Next
        Reader.Close()

        IO.File.WriteAllLines(Application.StartupPath + "\TempSaralDayBook.txt", Lines)
        ReadTxtFileToExcel()
    End Sub
End Class
