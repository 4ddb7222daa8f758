' Two helpers: SetDGV5 rebuilds DGV5 as an empty five-column grid with a hidden first column, and
' releaseObject frees a COM object.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows and columns are both cleared, so any earlier data is dropped on each call.
    ''' </summary>
    Sub SetDGV5()
        DGV5.Rows.Clear()
        DGV5.Columns.Clear()
        DGV5.Columns.Add("Blk1", "Blk1")
        DGV5.Columns.Add("Name", "AccGrp")
        DGV5.Columns.Add("Text1", "Text1")
        DGV5.Columns.Add("Text2", "Text2")
        DGV5.Columns.Add("Text3", "Text3")
        DGV5.Columns(0).Width = 5
        DGV5.Columns(0).Visible = False
        DGV5.Columns(2).Width = 120
        DGV5.Columns(3).Width = 120
        ' The Name column takes the remaining width. For example, a 600-pixel grid gives 600 - 5 -
        ' 120 - 120 - 12 = 343.
        DGV5.Columns(1).Width = DGV5.Width - DGV5.Columns(0).Width - DGV5.Columns(2).Width - DGV5.Columns(3).Width - 12
        ' Turning off user-added rows stops the grid from showing a blank new-row line at the end.
        DGV5.AllowUserToAddRows = False
        DGV5.AllowUserToResizeColumns = True
    End Sub
    Private Sub releaseObject(ByVal obj As Object)
        Try
            ' Any exception from the release is caught and ignored.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' The collection runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub
End Class
