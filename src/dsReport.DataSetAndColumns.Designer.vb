Partial Public Class dsReport
    Inherits Global.System.Data.DataSet

    ' The parts of the typed DataSet that its other files call: the table, its columns and its rows.

    Public ReadOnly Property DataTable1 As DataTable1DataTable
        Get
            Return CType(Me.Tables("DataTable1"), DataTable1DataTable)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsReport"
        Me.Tables.Add(New DataTable1DataTable())
    End Sub

    Partial Public Class DataTable1DataTable

        Public Sub New()
            MyBase.New("DataTable1")
            For Each Name As String In ("F1,F2,F3,F4,F5,F6,F7,F8,F9,F10,F11,F12,F13,F14,F15,F16,F17,F18,F19,F20,F21,F22,F23,F24,F25,F26,F27,F28,F29,F30,F31,F32,F33,F34,F35,F36,F37,F38,F39,F40,F41,F42,F43,F44,F45,F46,F47,F48,F49,F50,F110,F52,F53,F54,F55,F56,F57,F58,F59,F60,F61,F62,F63,F64,F65,F66,F67,F68,F69,F70,F71,F72,F73,F74,F75,F76,F77,F78,F79,F80,F81,F82,F83,F84,F85,F86,F87,F88,F89,F90,F91,F92,F93,F94,F95,F96,F97,F98,F99,F100,N1,N2,N3,N4,N5,N6,N7,N8,N9,N10,N11,N12,N13,N14,N15,N16,N17,N18,N19,N20,N21,N22,N23,N24,N25,N26,N27,N28,N29,N30").Split(","c)
                Me.Columns.Add(Name, If(Name.StartsWith("N"), GetType(Double), GetType(String)))
            Next
            Me.InitVars()
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New DataTable1Row(builder)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(DataTable1Row)
        End Function

        Public ReadOnly Property F1Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF1
            End Get
        End Property

        Public ReadOnly Property F2Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF2
            End Get
        End Property

        Public ReadOnly Property F3Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF3
            End Get
        End Property

        Public ReadOnly Property F4Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF4
            End Get
        End Property

        Public ReadOnly Property F5Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF5
            End Get
        End Property

        Public ReadOnly Property F6Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF6
            End Get
        End Property

        Public ReadOnly Property F7Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF7
            End Get
        End Property

        Public ReadOnly Property F8Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF8
            End Get
        End Property

        Public ReadOnly Property F9Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF9
            End Get
        End Property

        Public ReadOnly Property F10Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF10
            End Get
        End Property

        Public ReadOnly Property F11Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF11
            End Get
        End Property

        Public ReadOnly Property F12Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF12
            End Get
        End Property

        Public ReadOnly Property F13Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF13
            End Get
        End Property

        Public ReadOnly Property F14Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF14
            End Get
        End Property

        Public ReadOnly Property F15Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF15
            End Get
        End Property

        Public ReadOnly Property F16Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF16
            End Get
        End Property

        Public ReadOnly Property F17Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF17
            End Get
        End Property

        Public ReadOnly Property F18Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF18
            End Get
        End Property

        Public ReadOnly Property F19Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF19
            End Get
        End Property

        Public ReadOnly Property F20Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF20
            End Get
        End Property

        Public ReadOnly Property F21Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF21
            End Get
        End Property

        Public ReadOnly Property F22Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF22
            End Get
        End Property

        Public ReadOnly Property F23Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF23
            End Get
        End Property

        Public ReadOnly Property F24Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF24
            End Get
        End Property

        Public ReadOnly Property F25Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF25
            End Get
        End Property

        Public ReadOnly Property F26Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF26
            End Get
        End Property

        Public ReadOnly Property F27Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF27
            End Get
        End Property

        Public ReadOnly Property F28Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF28
            End Get
        End Property

        Public ReadOnly Property F29Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF29
            End Get
        End Property

        Public ReadOnly Property F30Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF30
            End Get
        End Property

        Public ReadOnly Property F31Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF31
            End Get
        End Property

        Public ReadOnly Property F32Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF32
            End Get
        End Property

        Public ReadOnly Property F33Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF33
            End Get
        End Property

        Public ReadOnly Property F34Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF34
            End Get
        End Property

        Public ReadOnly Property F35Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF35
            End Get
        End Property

        Public ReadOnly Property F36Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF36
            End Get
        End Property

        Public ReadOnly Property F37Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF37
            End Get
        End Property

        Public ReadOnly Property F38Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF38
            End Get
        End Property

        Public ReadOnly Property F39Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF39
            End Get
        End Property

        Public ReadOnly Property F40Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF40
            End Get
        End Property

        Public ReadOnly Property F41Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF41
            End Get
        End Property

        Public ReadOnly Property F42Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF42
            End Get
        End Property

        Public ReadOnly Property F43Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF43
            End Get
        End Property

        Public ReadOnly Property F44Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF44
            End Get
        End Property

        Public ReadOnly Property F45Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF45
            End Get
        End Property

        Public ReadOnly Property F46Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF46
            End Get
        End Property

        Public ReadOnly Property F47Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF47
            End Get
        End Property

        Public ReadOnly Property F48Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF48
            End Get
        End Property

        Public ReadOnly Property F49Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF49
            End Get
        End Property

        Public ReadOnly Property F50Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF50
            End Get
        End Property

        Public ReadOnly Property F110Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF110
            End Get
        End Property

        Public ReadOnly Property F52Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF52
            End Get
        End Property

        Public ReadOnly Property F53Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF53
            End Get
        End Property

        Public ReadOnly Property F54Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF54
            End Get
        End Property

        Public ReadOnly Property F55Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF55
            End Get
        End Property

        Public ReadOnly Property F56Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF56
            End Get
        End Property

        Public ReadOnly Property F57Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF57
            End Get
        End Property

        Public ReadOnly Property F58Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF58
            End Get
        End Property

        Public ReadOnly Property F59Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF59
            End Get
        End Property

        Public ReadOnly Property F60Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF60
            End Get
        End Property

        Public ReadOnly Property F61Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF61
            End Get
        End Property

        Public ReadOnly Property F62Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF62
            End Get
        End Property

        Public ReadOnly Property F63Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF63
            End Get
        End Property

        Public ReadOnly Property F64Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF64
            End Get
        End Property

        Public ReadOnly Property F65Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF65
            End Get
        End Property

        Public ReadOnly Property F66Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF66
            End Get
        End Property

        Public ReadOnly Property F67Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF67
            End Get
        End Property

        Public ReadOnly Property F68Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF68
            End Get
        End Property

        Public ReadOnly Property F69Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF69
            End Get
        End Property

        Public ReadOnly Property F70Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF70
            End Get
        End Property

        Public ReadOnly Property F71Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF71
            End Get
        End Property

        Public ReadOnly Property F72Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF72
            End Get
        End Property

        Public ReadOnly Property F73Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF73
            End Get
        End Property

        Public ReadOnly Property F74Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF74
            End Get
        End Property

        Public ReadOnly Property F75Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF75
            End Get
        End Property

        Public ReadOnly Property F76Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF76
            End Get
        End Property

        Public ReadOnly Property F77Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF77
            End Get
        End Property

        Public ReadOnly Property F78Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF78
            End Get
        End Property

        Public ReadOnly Property F79Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF79
            End Get
        End Property

        Public ReadOnly Property F80Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF80
            End Get
        End Property

        Public ReadOnly Property F81Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF81
            End Get
        End Property

        Public ReadOnly Property F82Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF82
            End Get
        End Property

        Public ReadOnly Property F83Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF83
            End Get
        End Property

        Public ReadOnly Property F84Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF84
            End Get
        End Property

        Public ReadOnly Property F85Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF85
            End Get
        End Property

        Public ReadOnly Property F86Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF86
            End Get
        End Property

        Public ReadOnly Property F87Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF87
            End Get
        End Property

        Public ReadOnly Property F88Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF88
            End Get
        End Property

        Public ReadOnly Property F89Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF89
            End Get
        End Property

        Public ReadOnly Property F90Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF90
            End Get
        End Property

        Public ReadOnly Property F91Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF91
            End Get
        End Property

        Public ReadOnly Property F92Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF92
            End Get
        End Property

        Public ReadOnly Property F93Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF93
            End Get
        End Property

        Public ReadOnly Property F94Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF94
            End Get
        End Property

        Public ReadOnly Property F95Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF95
            End Get
        End Property

        Public ReadOnly Property F96Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF96
            End Get
        End Property

        Public ReadOnly Property F97Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF97
            End Get
        End Property

        Public ReadOnly Property F98Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF98
            End Get
        End Property

        Public ReadOnly Property F99Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF99
            End Get
        End Property

        Public ReadOnly Property F100Column As Global.System.Data.DataColumn
            Get
                Return Me.columnF100
            End Get
        End Property

        Public ReadOnly Property N1Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN1
            End Get
        End Property

        Public ReadOnly Property N2Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN2
            End Get
        End Property

        Public ReadOnly Property N3Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN3
            End Get
        End Property

        Public ReadOnly Property N4Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN4
            End Get
        End Property

        Public ReadOnly Property N5Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN5
            End Get
        End Property

        Public ReadOnly Property N6Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN6
            End Get
        End Property

        Public ReadOnly Property N7Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN7
            End Get
        End Property

        Public ReadOnly Property N8Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN8
            End Get
        End Property

        Public ReadOnly Property N9Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN9
            End Get
        End Property

        Public ReadOnly Property N10Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN10
            End Get
        End Property

        Public ReadOnly Property N11Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN11
            End Get
        End Property

        Public ReadOnly Property N12Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN12
            End Get
        End Property

        Public ReadOnly Property N13Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN13
            End Get
        End Property

        Public ReadOnly Property N14Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN14
            End Get
        End Property

        Public ReadOnly Property N15Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN15
            End Get
        End Property

        Public ReadOnly Property N16Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN16
            End Get
        End Property

        Public ReadOnly Property N17Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN17
            End Get
        End Property

        Public ReadOnly Property N18Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN18
            End Get
        End Property

        Public ReadOnly Property N19Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN19
            End Get
        End Property

        Public ReadOnly Property N20Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN20
            End Get
        End Property

        Public ReadOnly Property N21Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN21
            End Get
        End Property

        Public ReadOnly Property N22Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN22
            End Get
        End Property

        Public ReadOnly Property N23Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN23
            End Get
        End Property

        Public ReadOnly Property N24Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN24
            End Get
        End Property

        Public ReadOnly Property N25Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN25
            End Get
        End Property

        Public ReadOnly Property N26Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN26
            End Get
        End Property

        Public ReadOnly Property N27Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN27
            End Get
        End Property

        Public ReadOnly Property N28Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN28
            End Get
        End Property

        Public ReadOnly Property N29Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN29
            End Get
        End Property

        Public ReadOnly Property N30Column As Global.System.Data.DataColumn
            Get
                Return Me.columnN30
            End Get
        End Property

    End Class

    Partial Public Class DataTable1Row

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableDataTable1 = CType(Me.Table, DataTable1DataTable)
        End Sub

    End Class

End Class
