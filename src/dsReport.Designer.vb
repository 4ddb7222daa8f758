Partial Public Class dsReport
    Inherits Global.System.Data.DataSet
    
    Partial Public Class DataTable1DataTable
        Inherits Global.System.Data.DataTable
        Implements Global.System.Collections.IEnumerable
        
        Private columnF1 As Global.System.Data.DataColumn
        
        Private columnF2 As Global.System.Data.DataColumn
        
        Private columnF3 As Global.System.Data.DataColumn
        
        Private columnF4 As Global.System.Data.DataColumn
        
        Private columnF5 As Global.System.Data.DataColumn
        
        Private columnF6 As Global.System.Data.DataColumn
        
        Private columnF7 As Global.System.Data.DataColumn
        
        Private columnF8 As Global.System.Data.DataColumn
        
        Private columnF9 As Global.System.Data.DataColumn
        
        Private columnF10 As Global.System.Data.DataColumn
        
        Private columnF11 As Global.System.Data.DataColumn
        
        Private columnF12 As Global.System.Data.DataColumn
        
        Private columnF13 As Global.System.Data.DataColumn
        
        Private columnF14 As Global.System.Data.DataColumn
        
        Private columnF15 As Global.System.Data.DataColumn
        
        Private columnF16 As Global.System.Data.DataColumn
        
        Private columnF17 As Global.System.Data.DataColumn
        
        Private columnF18 As Global.System.Data.DataColumn
        
        Private columnF19 As Global.System.Data.DataColumn
        
        Private columnF20 As Global.System.Data.DataColumn
        
        Private columnF21 As Global.System.Data.DataColumn
        
        Private columnF22 As Global.System.Data.DataColumn
        
        Private columnF23 As Global.System.Data.DataColumn
        
        Private columnF24 As Global.System.Data.DataColumn
        
        Private columnF25 As Global.System.Data.DataColumn
        
        Private columnF26 As Global.System.Data.DataColumn
        
        Private columnF27 As Global.System.Data.DataColumn
        
        Private columnF28 As Global.System.Data.DataColumn
        
        Private columnF29 As Global.System.Data.DataColumn
        
        Private columnF30 As Global.System.Data.DataColumn
        
        Private columnF31 As Global.System.Data.DataColumn
        
        Private columnF32 As Global.System.Data.DataColumn
        
        Private columnF33 As Global.System.Data.DataColumn
        
        Private columnF34 As Global.System.Data.DataColumn
        
        Private columnF35 As Global.System.Data.DataColumn
        
        Private columnF36 As Global.System.Data.DataColumn
        
        Private columnF37 As Global.System.Data.DataColumn
        
        Private columnF38 As Global.System.Data.DataColumn
        
        Private columnF39 As Global.System.Data.DataColumn
        
        Private columnF40 As Global.System.Data.DataColumn
        
        Private columnF41 As Global.System.Data.DataColumn
        
        Private columnF42 As Global.System.Data.DataColumn
        
        Private columnF43 As Global.System.Data.DataColumn
        
        Private columnF44 As Global.System.Data.DataColumn
        
        Private columnF45 As Global.System.Data.DataColumn
        
        Private columnF46 As Global.System.Data.DataColumn
        
        Private columnF47 As Global.System.Data.DataColumn
        
        Private columnF48 As Global.System.Data.DataColumn
        
        Private columnF49 As Global.System.Data.DataColumn
        
        Private columnF50 As Global.System.Data.DataColumn
        
        Private columnF110 As Global.System.Data.DataColumn
        
        Private columnF52 As Global.System.Data.DataColumn
        
        Private columnF53 As Global.System.Data.DataColumn
        
        Private columnF54 As Global.System.Data.DataColumn
        
        Private columnF55 As Global.System.Data.DataColumn
        
        Private columnF56 As Global.System.Data.DataColumn
        
        Private columnF57 As Global.System.Data.DataColumn
        
        Private columnF58 As Global.System.Data.DataColumn
        
        Private columnF59 As Global.System.Data.DataColumn
        
        Private columnF60 As Global.System.Data.DataColumn
        
        Private columnF61 As Global.System.Data.DataColumn
        
        Private columnF62 As Global.System.Data.DataColumn
        
        Private columnF63 As Global.System.Data.DataColumn
        
        Private columnF64 As Global.System.Data.DataColumn
        
        Private columnF65 As Global.System.Data.DataColumn
        
        Private columnF66 As Global.System.Data.DataColumn
        
        Private columnF67 As Global.System.Data.DataColumn
        
        Private columnF68 As Global.System.Data.DataColumn
        
        Private columnF69 As Global.System.Data.DataColumn
        
        Private columnF70 As Global.System.Data.DataColumn
        
        Private columnF71 As Global.System.Data.DataColumn
        
        Private columnF72 As Global.System.Data.DataColumn
        
        Private columnF73 As Global.System.Data.DataColumn
        
        Private columnF74 As Global.System.Data.DataColumn
        
        Private columnF75 As Global.System.Data.DataColumn
        
        Private columnF76 As Global.System.Data.DataColumn
        
        Private columnF77 As Global.System.Data.DataColumn
        
        Private columnF78 As Global.System.Data.DataColumn
        
        Private columnF79 As Global.System.Data.DataColumn
        
        Private columnF80 As Global.System.Data.DataColumn
        
        Private columnF81 As Global.System.Data.DataColumn
        
        Private columnF82 As Global.System.Data.DataColumn
        
        Private columnF83 As Global.System.Data.DataColumn
        
        Private columnF84 As Global.System.Data.DataColumn
        
        Private columnF85 As Global.System.Data.DataColumn
        
        Private columnF86 As Global.System.Data.DataColumn
        
        Private columnF87 As Global.System.Data.DataColumn
        
        Private columnF88 As Global.System.Data.DataColumn
        
        Private columnF89 As Global.System.Data.DataColumn
        
        Private columnF90 As Global.System.Data.DataColumn
        
        Private columnF91 As Global.System.Data.DataColumn
        
        Private columnF92 As Global.System.Data.DataColumn
        
        Private columnF93 As Global.System.Data.DataColumn
        
        Private columnF94 As Global.System.Data.DataColumn
        
        Private columnF95 As Global.System.Data.DataColumn
        
        Private columnF96 As Global.System.Data.DataColumn
        
        Private columnF97 As Global.System.Data.DataColumn
        
        Private columnF98 As Global.System.Data.DataColumn
        
        Private columnF99 As Global.System.Data.DataColumn
        
        Private columnF100 As Global.System.Data.DataColumn
        
        Private columnN1 As Global.System.Data.DataColumn
        
        Private columnN2 As Global.System.Data.DataColumn
        
        Private columnN3 As Global.System.Data.DataColumn
        
        Private columnN4 As Global.System.Data.DataColumn
        
        Private columnN5 As Global.System.Data.DataColumn
        
        Private columnN6 As Global.System.Data.DataColumn
        
        Private columnN7 As Global.System.Data.DataColumn
        
        Private columnN8 As Global.System.Data.DataColumn
        
        Private columnN9 As Global.System.Data.DataColumn
        
        Private columnN10 As Global.System.Data.DataColumn
        
        Private columnN11 As Global.System.Data.DataColumn
        
        Private columnN12 As Global.System.Data.DataColumn
        
        Private columnN13 As Global.System.Data.DataColumn
        
        Private columnN14 As Global.System.Data.DataColumn
        
        Private columnN15 As Global.System.Data.DataColumn
        
        Private columnN16 As Global.System.Data.DataColumn
        
        Private columnN17 As Global.System.Data.DataColumn
        
        Private columnN18 As Global.System.Data.DataColumn
        
        Private columnN19 As Global.System.Data.DataColumn
        
        Private columnN20 As Global.System.Data.DataColumn
        
        Private columnN21 As Global.System.Data.DataColumn
        
        Private columnN22 As Global.System.Data.DataColumn
        
        Private columnN23 As Global.System.Data.DataColumn
        
        Private columnN24 As Global.System.Data.DataColumn
        
        Private columnN25 As Global.System.Data.DataColumn
        
        Private columnN26 As Global.System.Data.DataColumn
        
        Private columnN27 As Global.System.Data.DataColumn
        
        Private columnN28 As Global.System.Data.DataColumn
        
        Private columnN29 As Global.System.Data.DataColumn
        
        Private columnN30 As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddDataTable1Row( _
                    ByVal F1 As String,  _
                    ByVal F2 As String,  _
                    ByVal F3 As String,  _
                    ByVal F4 As String,  _
                    ByVal F5 As String,  _
                    ByVal F6 As String,  _
                    ByVal F7 As String,  _
                    ByVal F8 As String,  _
                    ByVal F9 As String,  _
                    ByVal F10 As String,  _
                    ByVal F11 As String,  _
                    ByVal F12 As String,  _
                    ByVal F13 As String,  _
                    ByVal F14 As String,  _
                    ByVal F15 As String,  _
                    ByVal F16 As String,  _
                    ByVal F17 As String,  _
                    ByVal F18 As String,  _
                    ByVal F19 As String,  _
                    ByVal F20 As String,  _
                    ByVal F21 As String,  _
                    ByVal F22 As String,  _
                    ByVal F23 As String,  _
                    ByVal F24 As String,  _
                    ByVal F25 As String,  _
                    ByVal F26 As String,  _
                    ByVal F27 As String,  _
                    ByVal F28 As String,  _
                    ByVal F29 As String,  _
                    ByVal F30 As String,  _
                    ByVal F31 As String,  _
                    ByVal F32 As String,  _
                    ByVal F33 As String,  _
                    ByVal F34 As String,  _
                    ByVal F35 As String,  _
                    ByVal F36 As String,  _
                    ByVal F37 As String,  _
                    ByVal F38 As String,  _
                    ByVal F39 As String,  _
                    ByVal F40 As String,  _
                    ByVal F41 As String,  _
                    ByVal F42 As String,  _
                    ByVal F43 As String,  _
                    ByVal F44 As String,  _
                    ByVal F45 As String,  _
                    ByVal F46 As String,  _
                    ByVal F47 As String,  _
                    ByVal F48 As String,  _
                    ByVal F49 As String,  _
                    ByVal F50 As String,  _
                    ByVal F110 As String,  _
                    ByVal F52 As String,  _
                    ByVal F53 As String,  _
                    ByVal F54 As String,  _
                    ByVal F55 As String,  _
                    ByVal F56 As String,  _
                    ByVal F57 As String,  _
                    ByVal F58 As String,  _
                    ByVal F59 As String,  _
                    ByVal F60 As String,  _
                    ByVal F61 As String,  _
                    ByVal F62 As String,  _
                    ByVal F63 As String,  _
                    ByVal F64 As String,  _
                    ByVal F65 As String,  _
                    ByVal F66 As String,  _
                    ByVal F67 As String,  _
                    ByVal F68 As String,  _
                    ByVal F69 As String,  _
                    ByVal F70 As String,  _
                    ByVal F71 As String,  _
                    ByVal F72 As String,  _
                    ByVal F73 As String,  _
                    ByVal F74 As String,  _
                    ByVal F75 As String,  _
                    ByVal F76 As String,  _
                    ByVal F77 As String,  _
                    ByVal F78 As String,  _
                    ByVal F79 As String,  _
                    ByVal F80 As String,  _
                    ByVal F81 As String,  _
                    ByVal F82 As String,  _
                    ByVal F83 As String,  _
                    ByVal F84 As String,  _
                    ByVal F85 As String,  _
                    ByVal F86 As String,  _
                    ByVal F87 As String,  _
                    ByVal F88 As String,  _
                    ByVal F89 As String,  _
                    ByVal F90 As String,  _
                    ByVal F91 As String,  _
                    ByVal F92 As String,  _
                    ByVal F93 As String,  _
                    ByVal F94 As String,  _
                    ByVal F95 As String,  _
                    ByVal F96 As String,  _
                    ByVal F97 As String,  _
                    ByVal F98 As String,  _
                    ByVal F99 As String,  _
                    ByVal F100 As String,  _
                    ByVal N1 As Double,  _
                    ByVal N2 As Double,  _
                    ByVal N3 As Double,  _
                    ByVal N4 As Double,  _
                    ByVal N5 As Double,  _
                    ByVal N6 As Double,  _
                    ByVal N7 As Double,  _
                    ByVal N8 As Double,  _
                    ByVal N9 As Double,  _
                    ByVal N10 As Double,  _
                    ByVal N11 As Double,  _
                    ByVal N12 As Double,  _
                    ByVal N13 As Double,  _
                    ByVal N14 As Double,  _
                    ByVal N15 As Double,  _
                    ByVal N16 As Double,  _
                    ByVal N17 As Double,  _
                    ByVal N18 As Double,  _
                    ByVal N19 As Double,  _
                    ByVal N20 As Double,  _
                    ByVal N21 As Double,  _
                    ByVal N22 As Double,  _
                    ByVal N23 As Double,  _
                    ByVal N24 As Double,  _
                    ByVal N25 As Double,  _
                    ByVal N26 As Double,  _
                    ByVal N27 As Double,  _
                    ByVal N28 As Double,  _
                    ByVal N29 As Double,  _
                    ByVal N30 As Double) As DataTable1Row
            Dim rowDataTable1Row As DataTable1Row = CType(Me.NewRow,DataTable1Row)
            Dim columnValuesArray() As Object = New Object() {F1, F2, F3, F4, F5, F6, F7, F8, F9, F10, F11, F12, F13, F14, F15, F16, F17, F18, F19, F20, F21, F22, F23, F24, F25, F26, F27, F28, F29, F30, F31, F32, F33, F34, F35, F36, F37, F38, F39, F40, F41, F42, F43, F44, F45, F46, F47, F48, F49, F50, F110, F52, F53, F54, F55, F56, F57, F58, F59, F60, F61, F62, F63, F64, F65, F66, F67, F68, F69, F70, F71, F72, F73, F74, F75, F76, F77, F78, F79, F80, F81, F82, F83, F84, F85, F86, F87, F88, F89, F90, F91, F92, F93, F94, F95, F96, F97, F98, F99, F100, N1, N2, N3, N4, N5, N6, N7, N8, N9, N10, N11, N12, N13, N14, N15, N16, N17, N18, N19, N20, N21, N22, N23, N24, N25, N26, N27, N28, N29, N30}
            rowDataTable1Row.ItemArray = columnValuesArray
            Me.Rows.Add(rowDataTable1Row)
            Return rowDataTable1Row
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As DataTable1DataTable = CType(MyBase.Clone,DataTable1DataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New DataTable1DataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnF1 = MyBase.Columns("F1")
            Me.columnF2 = MyBase.Columns("F2")
            Me.columnF3 = MyBase.Columns("F3")
            Me.columnF4 = MyBase.Columns("F4")
            Me.columnF5 = MyBase.Columns("F5")
            Me.columnF6 = MyBase.Columns("F6")
            Me.columnF7 = MyBase.Columns("F7")
            Me.columnF8 = MyBase.Columns("F8")
            Me.columnF9 = MyBase.Columns("F9")
            Me.columnF10 = MyBase.Columns("F10")
            Me.columnF11 = MyBase.Columns("F11")
            Me.columnF12 = MyBase.Columns("F12")
            Me.columnF13 = MyBase.Columns("F13")
            Me.columnF14 = MyBase.Columns("F14")
            Me.columnF15 = MyBase.Columns("F15")
            Me.columnF16 = MyBase.Columns("F16")
            Me.columnF17 = MyBase.Columns("F17")
            Me.columnF18 = MyBase.Columns("F18")
            Me.columnF19 = MyBase.Columns("F19")
            Me.columnF20 = MyBase.Columns("F20")
            Me.columnF21 = MyBase.Columns("F21")
            Me.columnF22 = MyBase.Columns("F22")
            Me.columnF23 = MyBase.Columns("F23")
            Me.columnF24 = MyBase.Columns("F24")
            Me.columnF25 = MyBase.Columns("F25")
            Me.columnF26 = MyBase.Columns("F26")
            Me.columnF27 = MyBase.Columns("F27")
            Me.columnF28 = MyBase.Columns("F28")
            Me.columnF29 = MyBase.Columns("F29")
            Me.columnF30 = MyBase.Columns("F30")
            Me.columnF31 = MyBase.Columns("F31")
            Me.columnF32 = MyBase.Columns("F32")
            Me.columnF33 = MyBase.Columns("F33")
            Me.columnF34 = MyBase.Columns("F34")
            Me.columnF35 = MyBase.Columns("F35")
            Me.columnF36 = MyBase.Columns("F36")
            Me.columnF37 = MyBase.Columns("F37")
            Me.columnF38 = MyBase.Columns("F38")
            Me.columnF39 = MyBase.Columns("F39")
            Me.columnF40 = MyBase.Columns("F40")
            Me.columnF41 = MyBase.Columns("F41")
            Me.columnF42 = MyBase.Columns("F42")
            Me.columnF43 = MyBase.Columns("F43")
            Me.columnF44 = MyBase.Columns("F44")
            Me.columnF45 = MyBase.Columns("F45")
            Me.columnF46 = MyBase.Columns("F46")
            Me.columnF47 = MyBase.Columns("F47")
            Me.columnF48 = MyBase.Columns("F48")
            Me.columnF49 = MyBase.Columns("F49")
            Me.columnF50 = MyBase.Columns("F50")
            Me.columnF110 = MyBase.Columns("F110")
            Me.columnF52 = MyBase.Columns("F52")
            Me.columnF53 = MyBase.Columns("F53")
            Me.columnF54 = MyBase.Columns("F54")
            Me.columnF55 = MyBase.Columns("F55")
            Me.columnF56 = MyBase.Columns("F56")
            Me.columnF57 = MyBase.Columns("F57")
            Me.columnF58 = MyBase.Columns("F58")
            Me.columnF59 = MyBase.Columns("F59")
            Me.columnF60 = MyBase.Columns("F60")
            Me.columnF61 = MyBase.Columns("F61")
            Me.columnF62 = MyBase.Columns("F62")
            Me.columnF63 = MyBase.Columns("F63")
            Me.columnF64 = MyBase.Columns("F64")
            Me.columnF65 = MyBase.Columns("F65")
            Me.columnF66 = MyBase.Columns("F66")
            Me.columnF67 = MyBase.Columns("F67")
            Me.columnF68 = MyBase.Columns("F68")
            Me.columnF69 = MyBase.Columns("F69")
            Me.columnF70 = MyBase.Columns("F70")
            Me.columnF71 = MyBase.Columns("F71")
            Me.columnF72 = MyBase.Columns("F72")
            Me.columnF73 = MyBase.Columns("F73")
            Me.columnF74 = MyBase.Columns("F74")
            Me.columnF75 = MyBase.Columns("F75")
            Me.columnF76 = MyBase.Columns("F76")
            Me.columnF77 = MyBase.Columns("F77")
            Me.columnF78 = MyBase.Columns("F78")
            Me.columnF79 = MyBase.Columns("F79")
            Me.columnF80 = MyBase.Columns("F80")
            Me.columnF81 = MyBase.Columns("F81")
            Me.columnF82 = MyBase.Columns("F82")
            Me.columnF83 = MyBase.Columns("F83")
            Me.columnF84 = MyBase.Columns("F84")
            Me.columnF85 = MyBase.Columns("F85")
            Me.columnF86 = MyBase.Columns("F86")
            Me.columnF87 = MyBase.Columns("F87")
            Me.columnF88 = MyBase.Columns("F88")
            Me.columnF89 = MyBase.Columns("F89")
            Me.columnF90 = MyBase.Columns("F90")
            Me.columnF91 = MyBase.Columns("F91")
            Me.columnF92 = MyBase.Columns("F92")
            Me.columnF93 = MyBase.Columns("F93")
            Me.columnF94 = MyBase.Columns("F94")
            Me.columnF95 = MyBase.Columns("F95")
            Me.columnF96 = MyBase.Columns("F96")
            Me.columnF97 = MyBase.Columns("F97")
            Me.columnF98 = MyBase.Columns("F98")
            Me.columnF99 = MyBase.Columns("F99")
            Me.columnF100 = MyBase.Columns("F100")
            Me.columnN1 = MyBase.Columns("N1")
            Me.columnN2 = MyBase.Columns("N2")
            Me.columnN3 = MyBase.Columns("N3")
            Me.columnN4 = MyBase.Columns("N4")
            Me.columnN5 = MyBase.Columns("N5")
            Me.columnN6 = MyBase.Columns("N6")
            Me.columnN7 = MyBase.Columns("N7")
            Me.columnN8 = MyBase.Columns("N8")
            Me.columnN9 = MyBase.Columns("N9")
            Me.columnN10 = MyBase.Columns("N10")
            Me.columnN11 = MyBase.Columns("N11")
            Me.columnN12 = MyBase.Columns("N12")
            Me.columnN13 = MyBase.Columns("N13")
            Me.columnN14 = MyBase.Columns("N14")
            Me.columnN15 = MyBase.Columns("N15")
            Me.columnN16 = MyBase.Columns("N16")
            Me.columnN17 = MyBase.Columns("N17")
            Me.columnN18 = MyBase.Columns("N18")
            Me.columnN19 = MyBase.Columns("N19")
            Me.columnN20 = MyBase.Columns("N20")
            Me.columnN21 = MyBase.Columns("N21")
            Me.columnN22 = MyBase.Columns("N22")
            Me.columnN23 = MyBase.Columns("N23")
            Me.columnN24 = MyBase.Columns("N24")
            Me.columnN25 = MyBase.Columns("N25")
            Me.columnN26 = MyBase.Columns("N26")
            Me.columnN27 = MyBase.Columns("N27")
            Me.columnN28 = MyBase.Columns("N28")
            Me.columnN29 = MyBase.Columns("N29")
            Me.columnN30 = MyBase.Columns("N30")
        End Sub
        
    End Class
    
End Class
