Partial Module mdAnnReport

    ''' <summary>
    ''' Fills dTable for the annexure type through its fill routine; False when no row was added.
    ''' </summary>
    Private Function FillReportTable(ByVal AnnType As String, ByVal FormText As String) As Boolean
        Select Case UCase(AnnType)
            Case "ANN_IT"
                FillReport("I")
            Case "ANN_FT"
                FillReport("F")
            Case "ANN_IT_SUB"
                FillRepANN_IT_SUB("I")
            Case "ANN_PARTREMU"
                FILL_ParRemu(FormText)
        End Select
        Return dTable.Rows.Count > 0
    End Function
End Module
