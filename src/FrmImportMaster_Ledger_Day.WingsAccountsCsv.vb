Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts the first sheet of the workbook named in TxtMaster into WingsAcc.csv, with commas
    ''' and line breaks in columns A to J replaced by spaces.
    ''' </summary>
    Private Sub CreateCSVFor_Wings()

        ' Removes a CSV left by an earlier run from the startup folder.
        If File.Exists(Application.StartupPath & "\WingsAcc.csv") Then
            File.Delete(Application.StartupPath & "\WingsAcc.csv")
        End If

        Dim xlApp As Object

        xlApp = CreateObject("Excel.Application")
        ' Keeps Excel from stopping on prompts, such as the overwrite and format warnings SaveAs
        ' can raise.
        xlApp.DisplayAlerts = False
        Dim xlBook As Object
        Dim xlSheet As Object

        xlBook = xlApp.Workbooks.Open(TxtMaster.Text)
        xlSheet = xlBook.Sheets(1)
        ' A comma left in a cell would split it into extra CSV fields. With 250 used rows the
        ' range is A1:J250.
        xlSheet.Range("A1", "J" & xlSheet.usedRange.rows.count).Replace(",", " ")
        ' A line break left in a cell would split one CSV record across lines. One typed in Excel
        ' is a single line feed.
        xlSheet.Range("A1", "J" & xlSheet.usedRange.rows.count).Replace(vbCrLf, " ")
        xlSheet.Range("A1", "J" & xlSheet.usedRange.rows.count).Replace(vbLf, " ")

        ' CSV holds a single sheet.
        xlBook.SaveAs(Application.StartupPath + "\WingsAcc.csv", Excel.XlFileFormat.xlCSV)
        xlBook.Close()
        ' Without Quit the Excel instance started above keeps running.
        xlApp.Quit()

    End Sub

End Class
