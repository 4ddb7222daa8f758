Partial Module mdAnnReport

    ''' <summary>
    ''' Fills dTable for the annexure type through its fill routine; False when no row was added.
    ''' </summary>
    Private Function FillReportTable(ByVal AnnType As String, ByVal FormText As String) As Boolean
        Select Case UCase(AnnType)
            Case "ANN_IT"
                ' The purchase/sale rows (F100 "ANN_IT_SUB") go in the same dTable: SetSubReport
                ' gives it to Rpt_FixAssets_IT_Sub.rpt too.
                FillReport("I")
                FillRepANN_IT_SUB("I")
            Case "ANN_FT"
                FillReport("G")
            Case "ANN_PARTREMU"
                FILL_ParRemu(FormText)
        End Select
        Return dTable.Rows.Count > 0
    End Function
End Module
