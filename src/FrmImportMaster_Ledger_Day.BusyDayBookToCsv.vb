' Converts the Excel workbook named in TxtPath1 into DataMigration.csv in the application's
' startup folder, deleting any earlier copy first. Both routines open the workbook through Excel
' automation, edit Sheet1 and save it as CSV. The first uses late binding and reshapes the sheet.
' The second checks that Excel is registered and shows numbered message boxes between steps.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Private Sub CreateCSVFor_BusyDayBook()
        'delete temporary csv file if exists
        If System.IO.File.Exists(Application.StartupPath + "\DataMigration.csv") = True Then
            System.IO.File.Delete(Application.StartupPath + "\DataMigration.csv")
        End If

        Dim xlApp As Object
        Dim wkBk As Object
        Dim blnFound As Boolean
        Dim strSaveFile As String
        Dim wsht As Object
        Dim i As Integer

        xlApp = CreateObject("Excel.Application")
        xlApp.DisplayAlerts = False
        'convert excel file to csv
        wkBk = xlApp.Workbooks.Open(TxtPath1.Text)

        wsht = wkBk.Sheets("Sheet1")
        blnFound = False
        ' Looks for a DATE header in column A within the first 50 rows, ignoring case and
        ' surrounding spaces.
        For i = 1 To 50
            If Not IsNothing(wsht.cells(i, 1).value) Then
                If UCase(Trim(wsht.cells(i, 1).value)) = "DATE" Then
                    blnFound = True
                    Exit For
                End If
            End If
        Next

        ' Without that header, column A is treated as surplus and deleted, so the columns shift
        ' left; for example, dates in B move to A.
        If blnFound = False Then
            wsht.Columns("A").delete()
        End If
        ' Removes commas from columns C and D, so 1,250.00 becomes 1250.00 and cannot split a CSV
        ' field.
        wsht.Range("C1", "D" & wsht.usedRange.rows.count).Replace(",", "")
        wsht.Range("A1", "A" & wsht.usedRange.rows.count).NumberFormat = "dd/mm/yyyy;@"

        strSaveFile = Application.StartupPath + "\DataMigration.csv"
        ' With DisplayAlerts off, an existing file is overwritten without a prompt.
        wkBk.SaveAs(strSaveFile, Excel.XlFileFormat.xlCSV)
        wkBk.Close()
        xlApp.Quit()
    End Sub
    Private Sub CreateCSVFor_BusyDayBook_Ok()
        MsgBox("1")
        If System.IO.File.Exists(Application.StartupPath + "\DataMigration.csv") = True Then
            System.IO.File.Delete(Application.StartupPath + "\DataMigration.csv")
        End If
        ' If Excel is not registered, the sub returns without creating a CSV.
        Dim t As Type = Type.GetTypeFromProgID("Excel.Application")
        MsgBox("2")
        If t Is Nothing Then
            Return
        End If
        MsgBox("3")
        Dim xlApp As Excel.Application = New Excel.ApplicationClass
        xlApp.DisplayAlerts = False

        Dim wkBk As Excel.Workbook
        'convert excel file to csv
        wkBk = xlApp.Workbooks.Open(Me.TxtPath1.Text)
        MsgBox("4")
        Dim mysheet As Object = wkBk.Sheets("Sheet1")
        ' Here commas become spaces instead, so 1,250 becomes 1 250.
        mysheet.Range("C1", "D" & mysheet.usedRange.rows.count).Replace(",", " ")
        MsgBox("5")
        Dim strSaveFile As String
        strSaveFile = Application.StartupPath + "\DataMigration.csv"
        wkBk.SaveAs(strSaveFile, Excel.XlFileFormat.xlCSV)
        MsgBox("6")
        wkBk.Close()
        xlApp.Quit()
    End Sub
End Class
