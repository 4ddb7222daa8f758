''' <summary>
''' Wraps a DataGridView supplied by the caller so that forms can set up, style, fill and read a
''' grid through one object. The constructors take over the caller's grid and run the shared setup
''' in SETGrid. The other methods act on that same grid. Cells are addressed by column first and
''' then row, and a row of -1 means the column header. A column's data type is kept as a numeric
''' string in its Tag. Fill loads rows from a VallavexTable, either given directly or opened from an
''' ODBC query, and writes each value through SetText as text.
''' </summary>
Friend Class VallavexGrid

    ''' <summary>
    ''' Every method works on this grid, and each constructor replaces it with the caller's grid, so
    ''' styling and data changes show on the form's own control.
    ''' </summary>
    Private GObj As New DataGridView

    Enum rPoperty
        BackColor = 1
        ForeColor = 2
    End Enum
    ''' <summary>
    ''' SetColumnType stores these values in a column's Tag as "1", "2" or "3", and GetColumnType
    ''' maps them back to "DATE", "NUMBER" or "STRING".
    ''' </summary>
    Enum ColType
        Col_Date = 1
        Col_Number = 2
        Col_String = 3
    End Enum

    Public Sub New(ByRef GridObj As DataGridView)
        GObj = GridObj
    End Sub
    ''' <summary>
    ''' A row count of 0 is raised to 1, so after this constructor the grid has at least one row.
    ''' </summary>
    Public Sub New(ByRef GridObj As DataGridView, ByVal rRows As Integer)
        GObj = GridObj
        GObj.Rows.Clear()
        GObj.RowCount = IIf(rRows = 0, 1, rRows)
    End Sub

    ''' <summary>
    ''' A read-only grid gets whole-row selection and an editable one gets single-cell selection.
    ''' The optional arguments here come in a different order (rHeader before rReadOnly) than in the
    ''' next overload, so check positional calls.
    ''' </summary>
    Public Sub New(ByRef GridObj As DataGridView, ByVal rCols As Integer, ByVal rRows As Integer, Optional ByVal rHeader As Boolean = True, Optional ByVal rReadOnly As Boolean = True, Optional ByVal AllowUserAddRow As Boolean = True, Optional ByVal rHeight As Double = 15)
        SETGrid(GridObj, rCols, rRows, rHeader, AllowUserAddRow, rHeight)
        GObj.ReadOnly = rReadOnly
        GObj.SelectionMode = IIf(rReadOnly, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
    End Sub

    ''' <summary>
    ''' The grid itself stays editable and each column decides. With rReadOnly True every column
    ''' starts editable, and with False every column starts read-only. Then each listed column is
    ''' locked. Example: with 3 columns and rReadOnlyCols {0, 5}, only column 0 is locked and 5 is
    ''' skipped as out of range.
    ''' </summary>
    Public Sub New(ByRef GridObj As DataGridView, ByVal rCols As Integer, ByVal rRows As Integer, ByVal rReadOnlyCols() As Integer, Optional ByVal rReadOnly As Boolean = True, Optional ByVal rHeader As Boolean = True, Optional ByVal AllowUserAddRow As Boolean = True, Optional ByVal rHeight As Double = 15)
        SETGrid(GridObj, rCols, rRows, rHeader, AllowUserAddRow, rHeight)
        GObj.SelectionMode = DataGridViewSelectionMode.CellSelect
        GObj.ReadOnly = False
        Dim C As Integer
        For C = 0 To GObj.Columns.Count - 1
            GObj.Columns(C).ReadOnly = IIf(rReadOnly, False, True)
        Next
        For R = 0 To rReadOnlyCols.Length - 1
            C = rReadOnlyCols(R)
            If C > -1 And C < GObj.Columns.Count Then GObj.Columns(C).ReadOnly = True
        Next
    End Sub
    ''' <summary>
    ''' Rows are cleared before ColumnCount changes. The default rRows of -1 leaves the grid with no
    ''' rows after the clear, and 0 is raised to 1. Row height is rHeight plus 2, so the default 15
    ''' gives 17.
    ''' </summary>
    Private Sub SETGrid(ByRef GridObj As DataGridView, ByVal rCols As Integer, Optional ByVal rRows As Integer = -1, Optional ByVal rHeader As Boolean = True, Optional ByVal AllowUserAddRow As Boolean = True, Optional ByVal rHeight As Double = 15)
        FormBkColor = Color.FromArgb(224, 245, 221)

        GObj = GridObj
        GObj.Rows.Clear()
        GObj.MultiSelect = False
        GObj.ColumnCount = rCols
        GObj.ColumnHeadersVisible = rHeader
        GObj.RowHeadersVisible = False

        GObj.RowTemplate.Height = rHeight + 2
        GObj.RowsDefaultCellStyle.SelectionBackColor = mdColor.GridSelColor
        GObj.RowsDefaultCellStyle.SelectionForeColor = Color.Black
        GObj.BackgroundColor = mdColor.FormBkColor
        GObj.RowTemplate.Resizable = DataGridViewTriState.False

        GObj.AllowUserToAddRows = AllowUserAddRow
        GObj.Rows.Clear()
        If rRows > -1 Then GObj.RowCount = IIf(rRows = 0, 1, rRows)

    End Sub

    ''' <summary>
    ''' Indices outside 0 to Columns.Count-1 are skipped without error. Example: Col_Number tags a
    ''' column with "2".
    ''' </summary>
    Public Sub Set_ColumnType(ByVal Cols() As Integer, ByVal rType As ColType)
        Dim Col As Integer
        For argCol = 0 To Cols.Length - 1
            Col = Cols(argCol)
            If Col >= 0 And Col < GObj.Columns.Count Then
                GObj.Columns(Col).Tag = CStr(CInt(rType))
            End If
        Next
    End Sub
    Public Sub Set_ColumnType(ByVal Col As Integer, ByVal rType As ColType)
        If Col >= 0 And Col < GObj.Columns.Count Then
            GObj.Columns(Col).Tag = CStr(CInt(rType))
        End If
    End Sub
    ''' <summary>
    ''' A Tag that is not 1, 2 or 3 gives an empty string.
    ''' </summary>
    Public Function Get_ColumnType(ByVal col As Integer) As String
        Dim RetStr As String = ""
        Select Case Val(GObj.Columns(col).Tag)
            Case 1 : RetStr = "DATE"
            Case 2 : RetStr = "NUMBER"
            Case 3 : RetStr = "STRING"
        End Select
        Return RetStr
    End Function
    ''' <summary>
    ''' With no myDate given, it reads the current row's cell in col. It converts only DATE columns
    ''' with non-blank text. newDate is not cleared first, so a non-empty value passed in makes it
    ''' return True even when nothing was converted.
    ''' </summary>
    Public Function CheckDate(ByVal col As Integer, ByRef newDate As String, Optional ByVal myDate As String = "") As Boolean
        If myDate = "" Then myDate = GetText(col, RowIndex)
        If Trim(Get_ColumnType(col)) = "DATE" And Trim(myDate) <> "" Then newDate = Trim(Dateval(myDate))
        Return IIf(newDate = "", False, True)
    End Function
    Public Sub RowBackColor(ByVal Row As Integer, ByVal Colour As Color)
        GObj.Rows(Row).DefaultCellStyle.BackColor = Colour
    End Sub

    Public Sub RowForeColor(ByVal Row As Integer, ByVal Colour As Color)
        GObj.Rows(Row).DefaultCellStyle.ForeColor = Colour
    End Sub
    Public Sub ColBackColor(ByVal Col As Integer, ByVal Colour As Color)
        GObj.Columns(Col).DefaultCellStyle.BackColor = Colour
    End Sub
    Public Sub CellBackColor(ByVal row As Integer, ByVal col As Integer, ByVal Colour As Color)
        GObj.Rows(row).Cells(col).Style.BackColor = Colour
    End Sub
    Public Sub CellForeColor(ByVal row As Integer, ByVal col As Integer, ByVal Colour As Color)
        GObj.Rows(row).Cells(col).Style.ForeColor = Colour
    End Sub

    Public Sub ColForeColor(ByVal Col As Integer, ByVal Colour As Color)
        GObj.Columns(Col).DefaultCellStyle.ForeColor = Colour
    End Sub
    ''' <summary>
    ''' Negative counts are ignored and 0 becomes 1, as in the constructors.
    ''' </summary>
    Public Sub SetRows(ByVal Rows As Integer)
        If Rows > -1 Then GObj.RowCount = IIf(Rows = 0, 1, Rows)
    End Sub
    Public Sub SetColumns(ByVal Column As Integer)
        GObj.ColumnCount = Column
    End Sub
    ''' <summary>
    ''' Column 0 can't be replaced, because the check is col &gt; 0. The new column goes in at col,
    ''' which shifts the old one to col+1 where it is removed. Its header text and width are not
    ''' copied.
    ''' </summary>
    Public Sub Set_CheckedColumn(ByVal col As Integer)
        If col > 0 And col < GObj.ColumnCount Then
            Dim ChkclmBox As New DataGridViewCheckBoxColumn
            With ChkclmBox
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                .FlatStyle = FlatStyle.Standard
                .CellTemplate = New DataGridViewCheckBoxCell
            End With
            GObj.Columns.Insert(col, ChkclmBox)
            GObj.Columns.RemoveAt(col + 1)
        End If
    End Sub
    ''' <summary>
    ''' The Collection is read 1-based. Only the old column's width carries over to the combo
    ''' column, not its header text or tag.
    ''' </summary>
    Public Sub Create_ComboBox(ByVal col As Integer, ByRef rValues As Collection)
        Dim ComboBox1 As New DataGridViewComboBoxColumn
        With ComboBox1
            For Itm = 1 To rValues.Count
                .Items.Add(rValues.Item(Itm))
            Next
            .DropDownWidth = GObj.Columns(col).Width
            .Width = GObj.Columns(col).Width
            .MaxDropDownItems = 3
            .FlatStyle = FlatStyle.Flat
        End With

        GObj.Columns.Insert(col, ComboBox1)
        GObj.Columns.RemoveAt(col + 1)

    End Sub
    ''' <summary>
    ''' Same insert-then-remove swap as the combo column, with width kept but no range check on col.
    ''' </summary>
    Public Sub Create_CheckBox(ByVal col As Integer)

        Dim chk As New DataGridViewCheckBoxColumn
        With chk
            .Width = GObj.Columns(col).Width
            .FlatStyle = FlatStyle.Flat
        End With

        GObj.Columns.Insert(col, chk)
        GObj.Columns.RemoveAt(col + 1)

    End Sub

    Private Sub Clear()
        GObj.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Exchanges the two rows' cell values column by column through GetText and SetText, so the
    ''' values come back as text. Cell styles stay with their row.
    ''' </summary>
    Public Sub Swap(ByVal src As Double, ByVal trget As Double)
        Dim col As Integer = 0
        Dim tt As String = ""
        For col = 0 To GObj.ColumnCount - 1
            tt = GetText(col, src)
            SetText(GetText(col, trget), col, src)
            SetText(tt, col, trget)
        Next
    End Sub
    Public Sub RowHeight(ByVal row As Integer, ByVal rHeight As Double)
        GObj.Rows(row).Height = rHeight
    End Sub
    Public Sub RowHeight(ByVal rHeight As Double)
        GObj.RowTemplate.Height = rHeight
    End Sub
    ''' <summary>
    ''' The flag is switched on only around Rows.Add and always ends False, whatever it was before.
    ''' </summary>
    Public Sub RowAdd()
        GObj.AllowUserToAddRows = True
        GObj.Rows.Add()
        GObj.AllowUserToAddRows = False
    End Sub
    Public Function RowNewIndex() As Integer
        Return GObj.NewRowIndex
    End Function
    ''' <summary>
    ''' With no row given, it removes the current row, which RowIndex reports as 0 when there is
    ''' none. The last row (Row + 1 = Count) is never removed. With user row adding on, that is the
    ''' uncommitted new row, which RemoveAt does not allow.
    ''' </summary>
    Public Sub RowRemove(Optional ByVal Row As Integer = -1)
        If Row < 0 Then Row = RowIndex()
        If GObj.Rows.Count <> Row + 1 Then
            GObj.Rows.RemoveAt(Row)
            GObj.Refresh()
        End If
    End Sub
    Public Sub ColEditAllow(ByVal col As Integer, Optional ByVal Allow As Boolean = True)
        GObj.Columns(col).ReadOnly = IIf(Allow, False, True)
    End Sub
    ''' <summary>
    ''' rRow -1 writes the header text instead of a cell. rWidth -1 leaves the column as is, 0 hides
    ''' it, and any other value sets the width and shows it. Example: SetText("Qty", 2, -1, 80)
    ''' titles column 2 and makes it 80 wide.
    ''' </summary>
    Public Sub SetText(ByVal rValue As String, ByVal rCol As Integer, Optional ByVal rRow As Integer = -1, Optional ByVal rWidth As Double = -1)
        If rRow > -1 Then
            GObj.Rows(rRow).Cells(rCol).Value = rValue
        Else
            GObj.Columns(rCol).HeaderText = rValue
        End If
        If rWidth > -1 Then
            If rWidth = 0 Then
                GObj.Columns(rCol).Visible = False
            Else
                GObj.Columns(rCol).Width = rWidth
                GObj.Columns(rCol).Visible = True
            End If

        End If

    End Sub
    ''' <summary>
    ''' A database null reads as an empty string, and rRow -1 reads the header text.
    ''' </summary>
    Public Function GetText(ByVal rCol As Integer, Optional ByVal rRow As Integer = -1) As String
        If rRow > -1 Then
            Return IIf(IsDBNull(GObj.Rows(rRow).Cells(rCol).Value), "", GObj.Rows(rRow).Cells(rCol).Value)
        Else
            Return GObj.Columns(rCol).HeaderText
        End If
    End Function
    Public Sub AllowUserAddRow(ByVal Allow As Boolean)
        GObj.AllowUserToAddRows = Allow
    End Sub
    ''' <summary>
    ''' It first selects the row's cell in the first visible column, and skips this if no column is
    ''' visible. With RowEnd given, only RowIndex and RowEnd are set, not the rows between them.
    ''' </summary>
    Public Sub RowsSelected(ByVal RowIndex As Integer, Optional ByVal RowEnd As Integer = -1, Optional ByVal rSelect As Boolean = True)
        Dim col As Integer
        For col = 0 To GObj.Columns.Count - 1
            If GObj.Columns(col).Visible Then Exit For
        Next
        If col <> GObj.Columns.Count Then
            GObj.Rows(RowIndex).Cells(col).Selected = True
        End If
        If RowEnd > -1 Then
            GObj.Rows(RowIndex).Selected = False
            GObj.Rows(RowIndex).Selected = rSelect
            GObj.Rows(RowEnd).Selected = rSelect
        Else
            GObj.Rows(RowIndex).Selected = rSelect
        End If

    End Sub
    Public Sub ColSelected(ByVal ColIndex As Integer, Optional ByVal rSelect As Boolean = True)

        GObj.Columns(ColIndex).Selected = rSelect

    End Sub
    ''' <summary>
    ''' When there is no current row, CurrentRow is Nothing. The exception is caught and 0 is
    ''' returned, so callers can't tell "no row" from row 0.
    ''' </summary>
    Public Function RowIndex() As Integer
        Dim row As Integer
        Try
            row = GObj.CurrentRow.Index
        Catch ex As Exception
            row = 0
        End Try
        Return row
    End Function
    Public Function ColIndex() As Integer
        Dim col As Integer
        Try
            col = GObj.CurrentCell.ColumnIndex
        Catch ex As Exception
            col = 0
        End Try
        Return col
    End Function
    ''' <summary>
    ''' The count includes the new-row placeholder when user row adding is on.
    ''' </summary>
    Public Function Rows() As Integer
        Return GObj.Rows.Count
    End Function
    Public Function Columns() As Integer
        Return GObj.Columns.Count
    End Function
    ''' <summary>
    ''' Goes through RowTemplate, so it affects rows created afterwards, not existing ones. The same
    ''' holds for RowAlign.
    ''' </summary>
    Public Sub RowWrapMode(Optional ByVal WrapMode As DataGridViewTriState = DataGridViewTriState.NotSet)
        GObj.RowTemplate.DefaultCellStyle.WrapMode = WrapMode
    End Sub
    Public Sub RowAlign(Optional ByVal Alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft)
        GObj.RowTemplate.DefaultCellStyle.Alignment = Alignment
    End Sub

    ''' <summary>
    ''' Disposes the caller's DataGridView itself, since the wrapper holds that same object.
    ''' </summary>
    Public Sub Dispose()
        GObj.Dispose()
    End Sub
    ''' <summary>
    ''' Opens a temporary table from the query, copies it into the grid and disposes the table.
    ''' </summary>
    Public Sub Fill(ByVal Qry As String, ByVal CNN As Odbc.OdbcConnection)
        Dim VallavexDT As New VallavexTable
        VallavexDT.OpenTable(Qry, CNN)
        Fill(VallavexDT)
        VallavexDT.Dispose()
    End Sub
    ''' <summary>
    ''' Grid row count is set to the table's row count, and values go to the same column index. The
    ''' grid therefore needs at least as many columns as the table. DateTime values are written as
    ''' dd-MM-yyyy and nulls as empty text, and other types use ToString.
    ''' </summary>
    Public Sub Fill(ByRef rS As VallavexTable)
        Dim temp As String

        GObj.Rows.Clear()
        If rS.Rows.Count > 0 Then
            GObj.RowCount = rS.Rows.Count
            For n1 = 0 To rS.Rows.Count - 1
                For I = 0 To rS.Columns.Count - 1
                    temp = ""
                    If UCase(Trim(rS.Columns(I).DataType.Name)) = "DATETIME" Then
                        If Not IsDBNull(rS.Rows(n1).Item(I)) Then temp = Format(rS.Rows(n1).Item(I), "dd-MM-yyyy")
                    Else

                        temp = rS.Rows(n1).Item(I).ToString
                    End If
                    SetText(temp, I, n1)
                Next
            Next

        End If
    End Sub
    Public Sub RowFont(ByVal Row As Integer, Optional ByVal Style As FontStyle = Nothing, Optional ByVal Size As Single = -1)
        SetFONT(True, Row, Style, Size)
    End Sub
    Public Sub ColFont(ByVal Col As Integer, Optional ByVal Style As FontStyle = Nothing, Optional ByVal Size As Single = -1)
        SetFONT(False, Col, Style, Size)
    End Sub
    ''' <summary>
    ''' Size -1 takes the grid's own font size. A Style left as Nothing is 0, which is
    ''' FontStyle.Regular. The family comes from the grid's default cell font.
    ''' </summary>
    Private Sub SetFONT(ByVal IsRow As Boolean, ByVal n As Integer, Optional ByVal Style As FontStyle = Nothing, Optional ByVal Size As Single = -1)
        If Size = -1 Then Size = Val(GObj.Font.Size)
        Dim MyFont As New Font(GObj.DefaultCellStyle.Font.FontFamily, Size, Style)
        If IsRow Then GObj.Rows(n).DefaultCellStyle.Font = MyFont Else GObj.Columns(n).DefaultCellStyle.Font = MyFont
    End Sub
    ''' <summary>
    ''' The header cell gets the same alignment, so the title lines up with the data.
    ''' </summary>
    Public Sub ColAlignment(ByVal col As Integer, ByVal Aling As DataGridViewContentAlignment)
        GObj.Columns(col).DefaultCellStyle.Alignment = Aling
        GObj.Columns(col).HeaderCell.Style.Alignment = Aling

    End Sub
    Public Sub RowAlignment(ByVal row As Integer, ByVal Aling As DataGridViewContentAlignment)
        GObj.Rows(row).DefaultCellStyle.Alignment = Aling
    End Sub
End Class
