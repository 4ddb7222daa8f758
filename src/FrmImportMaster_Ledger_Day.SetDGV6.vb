Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Public Sub SetDGV6()
        DGV6.Rows.Clear()
        DGV6.Columns.Clear()
        DGV6.Columns.Add("Blk1", "GrpNo")
        DGV6.Columns.Add("Name", "AccGrp")
        DGV6.Columns.Add("Text1", "ParentGrp")
        DGV6.Columns.Add("Text2", "Text2")
        DGV6.Columns.Add("Text3", "Text3")
        ' Set before the Name column width below, which reads these.
        DGV6.Columns(2).Width = 120
        DGV6.Columns(3).Width = 120
        ' Name fills the width left after columns 0, 2 and 3, less 12, and at least its minimum
        ' width (Windows takes the minimum for a smaller width; Mono throws).
        DGV6.Columns(1).Width = Math.Max(DGV6.Columns(1).MinimumWidth, DGV6.Width - DGV6.Columns(0).Width - DGV6.Columns(2).Width - DGV6.Columns(3).Width - 12)
        DGV6.AllowUserToAddRows = False
    End Sub

End Class
