' Stand-in for Crystal Reports (CrystalDecisions.CrystalReports.Engine), which can't be had here.
' It holds only the members mdAnnReport calls: a report keeps its data source, its named sections
' and its formula fields, and prints nothing.
Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Public ReadOnly ReportDefinition As New ReportDefinition
        Public ReadOnly DataDefinition As New DataDefinition
        Public FileName As String
        Public DataSource As Object
        Private ReadOnly Subreports As New Dictionary(Of String, ReportDocument)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Only records the name. The real Crystal Load opens and reads the report file and throws
        ''' when it cannot be loaded, while this stub accepts any name.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            Me.FileName = filename
        End Sub

        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            If Not Subreports.ContainsKey(subreportName) Then
                Subreports(subreportName) = New ReportDocument With {.FileName = subreportName}
            End If
            Return Subreports(subreportName)
        End Function

        Public Sub SetDataSource(ByVal dataSource As Object)
            Me.DataSource = dataSource
        End Sub
    End Class

    Public Class ReportDefinition
        Private ReadOnly Named As New Dictionary(Of String, Section)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Sections(ByVal name As String) As Section
            Get
                If Not Named.ContainsKey(name) Then Named(name) = New Section
                Return Named(name)
            End Get
        End Property
    End Class

    Public Class Section
        Public ReadOnly SectionFormat As New SectionFormat
    End Class

    Public Class SectionFormat
        Public EnableSuppress As Boolean
    End Class

    Public Class DataDefinition
        Public ReadOnly FormulaFields As New List(Of FormulaFieldDefinition)
    End Class

    Public Class FormulaFieldDefinition
        Public Name As String
        Public Text As String
    End Class

End Namespace
