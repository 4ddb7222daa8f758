Imports SelviNo.BusinessLogic
Imports SelviNo.SQLDB
Imports SelviNo.Models.Entity
Imports SelviNo.Models.ViewModels
Imports System.Data.SqlClient
Imports System.Transactions
Imports System.Net.Mail
Imports System.Web
Imports Newtonsoft
Imports Newtonsoft.Json
Imports SelviNo.Models.ServiceModel

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

#Region "BILLTNGXLS"

    ''' <summary>
    ''' Replaces the company's account master with the first worksheet of the workbook named in
    ''' TxtMaster. It clears the company's rows from many tables, adds each new group name from
    ''' column 7 to Maacct2, then writes one Maacct_ row per account, linked to its group by POS.
    ''' </summary>
    Public Sub Saral_xlsImport()

        Dim MSql As String
        Dim mCnt As Double
        Dim POS As Double
        Dim xlApp, xlBook, xlSheet As Object
        Dim Id As Double
        Dim RsData As VallavexTable
        Dim RsM As VallavexTable
        Dim i, Sno As Integer
        Dim mSub As Double

        ' Excel is driven late-bound through COM, so member calls are resolved only at run time.
        xlApp = CreateObject("Excel.Application")
        xlApp.Workbooks.Open(Me.TxtMaster.Text)
        xlBook = xlApp.ActiveWorkbook
        xlSheet = xlBook.ActiveSheet
        ' Worksheet 1 replaces the active sheet, so the first sheet is read whatever sheet was
        ' active when the file was saved.
        xlSheet = xlBook.Worksheets.Item(1)

        ' Every table is cleared for ModMain.GlCode first, so a re-import replaces the company's
        ' data rather than adding to it.
        MSql = "Delete from Maacct_" & ModMain.GlCode & " Where Code='" & ModMain.GlCode & "'"
        ExecuteSQL(MSql, ModMain.CnnSQL)


        ExecuteSQL("Delete from Maacct2 Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from ProcessTable Where Proc_Comp='" & ModMain.GlCode & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from Maacct22 Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)


        MSql = "Delete from Trvchr" & ModMain.GlCode & " Where Code='" & ModMain.GlCode & "'"
        ExecuteSQL(MSql, ModMain.CnnSQL)


        ExecuteSQL("Delete from setup Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from AccDateWiseDetail where  code = '" & Trim(ModMain.GlCode) & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from AccSmry where  code = '" & Trim(ModMain.GlCode) & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from U_Misc Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from U_GSTR2 Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
        ExecuteSQL("Delete from ProcessRSF Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)


        PB2.Maximum = xlSheet.UsedRange.Rows.Count
        PB2.Minimum = 11
        PB2.Visible = True


        RsData = New VallavexTable
        RsM = New VallavexTable

        Dim k As Double

        POS = 0

        With RsM
            ' Maacct2 was just cleared for this code, so the maximum is normally NULL and POS
            ' starts at isnull(NULL,0)+1 = 1; mCnt below starts the same way.
            .OpenTable("Select isnull(Max(POS),0) + 1  as [POS] from Maacct2 Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
            If .Rows.Count > 0 Then
                POS = .Rows(0)("Pos")
            End If
        End With

        mCnt = 0
        With RsM
            .OpenTable("Select isnull(Max(M_ID),0) + 1  as [Mid] from Maacct_" & ModMain.GlCode & "  Where Code='" & ModMain.GlCode & "'", ModMain.CnnSQL)
            If .Rows.Count > 0 Then
                mCnt = .Rows(0)("Mid")
            End If
        End With


        PB2.Maximum = xlSheet.UsedRange.Rows.Count + 1
        PB2.Minimum = 1
        PB2.Step = 0
        PB2.Value = 1


        k = 1
        Id = 1
        Dim RowNo As Integer

        ' Finds the header row whose column 1 reads "Account Name", and data starts on the next
        ' row; if none is found, Id stays 1 and rows are read from the top.
        For RowNo = 1 To xlSheet.UsedRange.Rows.Count - 1
            If Not (IsNothing(xlSheet.cells(RowNo, 1).value)) Then
                If xlSheet.cells(RowNo, 1).value = "Account Name" Then
                    Id = RowNo + 1
                    Exit For
                End If
            End If
        Next


        k = Id
        ' In the first pass, each new column-7 group name gets the next POS so the second pass can
        ' look it up; a row with an empty column 1 adds no group.
        For i = k To xlSheet.UsedRange.Rows.Count

            With RsData
                .OpenTable("Select * from Maacct2 Where Code='" & ModMain.GlCode & "' and Name='" & Replace(Trim(xlSheet.cells(i, 7).value), "'", "''") & "'", ModMain.CnnSQL)
                If .Rows.Count = 0 Then
                    If Not (IsNothing(xlSheet.cells(i, 1).value)) Then
                        ExecuteSQL("Insert Into Maacct2 (Name,POS,Code) VALUES ( '" & Replace(Trim(xlSheet.cells(i, 7).value), "'", "''") & "'," & POS & ",'" & ModMain.GlCode & "')", ModMain.CnnSQL)
                        POS = POS + 1
                    End If
                End If
            End With
            ' Each pass steps the bar on even rows only, so the two passes together cover about
            ' the row count.
            If i Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next i

        Sno = 0
        MSql = ""
        For i = k To xlSheet.UsedRange.Rows.Count

            If Not (IsNothing(xlSheet.cells(i, 1).value)) Then
                With RsData
                    .OpenTable("Select * from Maacct2 Where Code='" & ModMain.GlCode & "' and Name='" & Replace(Trim(xlSheet.cells(i, 7).value), "'", "''") & "'", ModMain.CnnSQL)
                    If .Rows.Count > 0 Then
                        mSub = 0
                        ' Column 4 holds the balance with a side tag: "1,234.50 (Dr)" becomes
                        ' 1234.5, while text without "Dr", such as "500 (Cr)", becomes -500.
                        If Not (IsNothing(xlSheet.cells(i, 4).value)) Then
                            If InStr(xlSheet.cells(i, 4).value, "Dr") > 0 Then
                                mSub = Val(Replace(Replace(Replace(xlSheet.cells(i, 4).value & "", " (Dr)", ""), " ", ""), ",", ""))
                            Else
                                mSub = Val(Replace(Replace(Replace(xlSheet.cells(i, 4).value & "", " (Cr)", ""), " ", ""), ",", "")) * -1
                            End If
                        End If

                        ' Apostrophes are dropped from name, GSTIN and PAN so the quoted literals
                        ' stay intact, and the tuple order matches the column list of the insert.
                        MSql = MSql + "(" & mCnt & ",'" & Replace(xlSheet.cells(i, 1).value, "'", "") & "','" & RsData.Rows(0)("POS").ToString & "','" & ModMain.GlCode & "','" & Replace(xlSheet.cells(i, 9).value, "'", "") & "','" & Replace(xlSheet.cells(i, 10).value, "'", "") & "'," & Val(mSub) & "),"
                        Sno = Sno + 1
                        ' Tuples are flushed in batches of exactly 1000, with the remainder sent
                        ' after the loop, each time after the trailing comma is trimmed.
                        If Sno >= 1000 Then
                            MSql = Mid(MSql, 1, Len(MSql) - 1)
                            ExecuteSQL("Insert Into Maacct_" & ModMain.GlCode & "  (M_Id,Name,POS,Code,GSTIN,PAN,Amount) VALUES " & MSql & "")
                            MSql = ""
                            Sno = 0
                        End If
                        mCnt = mCnt + 1
                    End If
                End With
            End If
            If i Mod 2 = 0 Then
                PB2.Value = PB2.Value + 1
            End If
        Next

        If MSql <> "" Then
            MSql = Mid(MSql, 1, Len(MSql) - 1)
            ExecuteSQL("Insert Into Maacct_" & ModMain.GlCode & "  (M_Id,Name,POS,Code,GSTIN,PAN,Amount) VALUES " & MSql & "")
        End If

        ' Closing and quitting Excel ends the COM session, then the bar is forced full and
        ' DoEvents lets the form repaint.
        xlApp.Application.Workbooks.Close()
        xlApp.Quit()
        PB2.Value = PB2.Maximum
        PB2.Refresh()
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' An empty string returns the default Date. Otherwise it checks where "8" falls in the text
    ''' Format returns for "01 August, 2005" with the Short Date style. Past position 2, as in
    ''' "01-08-2005", the date is reformatted MM-dd-yyyy, and otherwise dd-MM-yyyy, before CType
    ''' parses that text back into a Date.
    ''' </summary>
    Public Function JALRIVIADate2(rDate As String) As Date
        Dim DtFormat, ShortDate, n
        If rDate = "" Then Exit Function
        ShortDate = Format("01 August, 2005", "Short Date")
        n = InStr(1, ShortDate, "8")
        If n > 2 Then
            DtFormat = "MM-dd-yyyy"
            JALRIVIADate2 = CType(Format(CDate(rDate), "MM-dd-yyyy"), Date)
        Else
            DtFormat = "dd-MM-yyyy"
            JALRIVIADate2 = CType(Format(CDate(rDate), DtFormat), Date)
        End If
    End Function

#End Region
End Class
