' Defines the column layouts of several module-level DataTables that report rows are written into,
' and fills one kind of row from a database query. Each Create routine drops the table it owns and
' puts a new, empty table in its place with a fixed set of columns: text columns named F plus a
' number, and Double columns named N plus a number. FillRepANN_IT_SUB adds rows to dTable, so
' CreateXSD or CreateXSDMulti must run before it, and it sets ANNIT_Rec to show whether any rows
' were added. These tables are shared module state, so calling a Create routine again discards
' every row already added to that table.
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine

Partial Module mdAnnReport

    ''' <summary>
    ''' Rebuilds dTable with 130 columns: F1 to F100 as String, then N1 to N30 as Double. Column
    ''' names matter because rows are filled by name (FillRepANN_IT_SUB writes F10 to F13, F99, F100
    ''' and N1). Renaming or removing a column here makes those writes throw, because the column is
    ''' not found.
    ''' </summary>
    Public Sub CreateXSD()

        ' The previous dTable and all of its rows are let go here. Any caller still holding a
        ' reference to the old table keeps the old object, not the new empty one.
        dTable = Nothing
        dTable = New DataTable
        ' The F columns are added in order, so column Fn sits at index n-1: F1 is at index 0 and
        ' F100 is at index 99. Code that reads by position relies on this order. Every text cell
        ' starts as DBNull until it is assigned.
        dTable.Columns.Add("F1", Type.GetType("System.String"))
        dTable.Columns.Add("F2", Type.GetType("System.String"))
        dTable.Columns.Add("F3", Type.GetType("System.String"))
        dTable.Columns.Add("F4", Type.GetType("System.String"))
        dTable.Columns.Add("F5", Type.GetType("System.String"))
        dTable.Columns.Add("F6", Type.GetType("System.String"))
        dTable.Columns.Add("F7", Type.GetType("System.String"))
        dTable.Columns.Add("F8", Type.GetType("System.String"))
        dTable.Columns.Add("F9", Type.GetType("System.String"))
        dTable.Columns.Add("F10", Type.GetType("System.String"))
        dTable.Columns.Add("F11", Type.GetType("System.String"))
        dTable.Columns.Add("F12", Type.GetType("System.String"))
        dTable.Columns.Add("F13", Type.GetType("System.String"))
        dTable.Columns.Add("F14", Type.GetType("System.String"))
        dTable.Columns.Add("F15", Type.GetType("System.String"))
        dTable.Columns.Add("F16", Type.GetType("System.String"))
        dTable.Columns.Add("F17", Type.GetType("System.String"))
        dTable.Columns.Add("F18", Type.GetType("System.String"))
        dTable.Columns.Add("F19", Type.GetType("System.String"))
        dTable.Columns.Add("F20", Type.GetType("System.String"))
        dTable.Columns.Add("F21", Type.GetType("System.String"))
        dTable.Columns.Add("F22", Type.GetType("System.String"))
        dTable.Columns.Add("F23", Type.GetType("System.String"))
        dTable.Columns.Add("F24", Type.GetType("System.String"))
        dTable.Columns.Add("F25", Type.GetType("System.String"))
        dTable.Columns.Add("F26", Type.GetType("System.String"))
        dTable.Columns.Add("F27", Type.GetType("System.String"))
        dTable.Columns.Add("F28", Type.GetType("System.String"))
        dTable.Columns.Add("F29", Type.GetType("System.String"))
        dTable.Columns.Add("F30", Type.GetType("System.String"))
        dTable.Columns.Add("F31", Type.GetType("System.String"))
        dTable.Columns.Add("F32", Type.GetType("System.String"))
        dTable.Columns.Add("F33", Type.GetType("System.String"))
        dTable.Columns.Add("F34", Type.GetType("System.String"))
        dTable.Columns.Add("F35", Type.GetType("System.String"))
        dTable.Columns.Add("F36", Type.GetType("System.String"))
        dTable.Columns.Add("F37", Type.GetType("System.String"))
        dTable.Columns.Add("F38", Type.GetType("System.String"))
        dTable.Columns.Add("F39", Type.GetType("System.String"))
        dTable.Columns.Add("F40", Type.GetType("System.String"))
        dTable.Columns.Add("F41", Type.GetType("System.String"))
        dTable.Columns.Add("F42", Type.GetType("System.String"))
        dTable.Columns.Add("F43", Type.GetType("System.String"))
        dTable.Columns.Add("F44", Type.GetType("System.String"))
        dTable.Columns.Add("F45", Type.GetType("System.String"))
        dTable.Columns.Add("F46", Type.GetType("System.String"))
        dTable.Columns.Add("F47", Type.GetType("System.String"))
        dTable.Columns.Add("F48", Type.GetType("System.String"))
        dTable.Columns.Add("F49", Type.GetType("System.String"))
        dTable.Columns.Add("F50", Type.GetType("System.String"))
        dTable.Columns.Add("F51", Type.GetType("System.String"))
        dTable.Columns.Add("F52", Type.GetType("System.String"))
        dTable.Columns.Add("F53", Type.GetType("System.String"))
        dTable.Columns.Add("F54", Type.GetType("System.String"))
        dTable.Columns.Add("F55", Type.GetType("System.String"))
        dTable.Columns.Add("F56", Type.GetType("System.String"))
        dTable.Columns.Add("F57", Type.GetType("System.String"))
        dTable.Columns.Add("F58", Type.GetType("System.String"))
        dTable.Columns.Add("F59", Type.GetType("System.String"))
        dTable.Columns.Add("F60", Type.GetType("System.String"))
        dTable.Columns.Add("F61", Type.GetType("System.String"))
        dTable.Columns.Add("F62", Type.GetType("System.String"))
        dTable.Columns.Add("F63", Type.GetType("System.String"))
        dTable.Columns.Add("F64", Type.GetType("System.String"))
        dTable.Columns.Add("F65", Type.GetType("System.String"))
        dTable.Columns.Add("F66", Type.GetType("System.String"))
        dTable.Columns.Add("F67", Type.GetType("System.String"))
        dTable.Columns.Add("F68", Type.GetType("System.String"))
        dTable.Columns.Add("F69", Type.GetType("System.String"))
        dTable.Columns.Add("F70", Type.GetType("System.String"))
        dTable.Columns.Add("F71", Type.GetType("System.String"))
        dTable.Columns.Add("F72", Type.GetType("System.String"))
        dTable.Columns.Add("F73", Type.GetType("System.String"))
        dTable.Columns.Add("F74", Type.GetType("System.String"))
        dTable.Columns.Add("F75", Type.GetType("System.String"))
        dTable.Columns.Add("F76", Type.GetType("System.String"))
        dTable.Columns.Add("F77", Type.GetType("System.String"))
        dTable.Columns.Add("F78", Type.GetType("System.String"))
        dTable.Columns.Add("F79", Type.GetType("System.String"))
        dTable.Columns.Add("F80", Type.GetType("System.String"))
        dTable.Columns.Add("F81", Type.GetType("System.String"))
        dTable.Columns.Add("F82", Type.GetType("System.String"))
        dTable.Columns.Add("F83", Type.GetType("System.String"))
        dTable.Columns.Add("F84", Type.GetType("System.String"))
        dTable.Columns.Add("F85", Type.GetType("System.String"))
        dTable.Columns.Add("F86", Type.GetType("System.String"))
        dTable.Columns.Add("F87", Type.GetType("System.String"))
        dTable.Columns.Add("F88", Type.GetType("System.String"))
        dTable.Columns.Add("F89", Type.GetType("System.String"))
        dTable.Columns.Add("F90", Type.GetType("System.String"))
        dTable.Columns.Add("F91", Type.GetType("System.String"))
        dTable.Columns.Add("F92", Type.GetType("System.String"))
        dTable.Columns.Add("F93", Type.GetType("System.String"))
        dTable.Columns.Add("F94", Type.GetType("System.String"))
        dTable.Columns.Add("F95", Type.GetType("System.String"))
        dTable.Columns.Add("F96", Type.GetType("System.String"))
        dTable.Columns.Add("F97", Type.GetType("System.String"))
        dTable.Columns.Add("F98", Type.GetType("System.String"))
        dTable.Columns.Add("F99", Type.GetType("System.String"))
        dTable.Columns.Add("F100", Type.GetType("System.String"))

        ' The Double columns follow the text columns, so N1 is at index 100 and N30 is at index
        ' 129. An unassigned numeric cell holds DBNull, not zero, so consumers must handle missing
        ' numbers.
        dTable.Columns.Add("N1", Type.GetType("System.Double"))
        dTable.Columns.Add("N2", Type.GetType("System.Double"))
        dTable.Columns.Add("N3", Type.GetType("System.Double"))
        dTable.Columns.Add("N4", Type.GetType("System.Double"))
        dTable.Columns.Add("N5", Type.GetType("System.Double"))
        dTable.Columns.Add("N6", Type.GetType("System.Double"))
        dTable.Columns.Add("N7", Type.GetType("System.Double"))
        dTable.Columns.Add("N8", Type.GetType("System.Double"))
        dTable.Columns.Add("N9", Type.GetType("System.Double"))
        dTable.Columns.Add("N10", Type.GetType("System.Double"))
        dTable.Columns.Add("N11", Type.GetType("System.Double"))
        dTable.Columns.Add("N12", Type.GetType("System.Double"))
        dTable.Columns.Add("N13", Type.GetType("System.Double"))
        dTable.Columns.Add("N14", Type.GetType("System.Double"))
        dTable.Columns.Add("N15", Type.GetType("System.Double"))
        dTable.Columns.Add("N16", Type.GetType("System.Double"))
        dTable.Columns.Add("N17", Type.GetType("System.Double"))
        dTable.Columns.Add("N18", Type.GetType("System.Double"))
        dTable.Columns.Add("N19", Type.GetType("System.Double"))
        dTable.Columns.Add("N20", Type.GetType("System.Double"))

        ' N21 to N30 have the same Double type as N1 to N20, and N30 is the last column, giving
        ' 130 columns in total. Adding a name that already exists in the collection throws, so
        ' extensions must use new names.
        dTable.Columns.Add("N21", Type.GetType("System.Double"))
        dTable.Columns.Add("N22", Type.GetType("System.Double"))
        dTable.Columns.Add("N23", Type.GetType("System.Double"))
        dTable.Columns.Add("N24", Type.GetType("System.Double"))
        dTable.Columns.Add("N25", Type.GetType("System.Double"))
        dTable.Columns.Add("N26", Type.GetType("System.Double"))
        dTable.Columns.Add("N27", Type.GetType("System.Double"))
        dTable.Columns.Add("N28", Type.GetType("System.Double"))
        dTable.Columns.Add("N29", Type.GetType("System.Double"))
        dTable.Columns.Add("N30", Type.GetType("System.Double"))

    End Sub

    ''' <summary>
    ''' Builds exactly the same 130-column layout as CreateXSD, on the same dTable field. Whichever
    ''' of the two runs last decides the table in use, and either one prepares dTable for
    ''' FillRepANN_IT_SUB.
    ''' </summary>
    Public Sub CreateXSDMulti()

        ' As in CreateXSD, the old table and its rows are dropped first, so this routine must not
        ' run between filling dTable and reading it.
        dTable = Nothing
        dTable = New DataTable
        ' The same F1 to F100 String columns in the same order, so positions match CreateXSD: Fn
        ' is at index n-1.
        dTable.Columns.Add("F1", Type.GetType("System.String"))
        dTable.Columns.Add("F2", Type.GetType("System.String"))
        dTable.Columns.Add("F3", Type.GetType("System.String"))
        dTable.Columns.Add("F4", Type.GetType("System.String"))
        dTable.Columns.Add("F5", Type.GetType("System.String"))
        dTable.Columns.Add("F6", Type.GetType("System.String"))
        dTable.Columns.Add("F7", Type.GetType("System.String"))
        dTable.Columns.Add("F8", Type.GetType("System.String"))
        dTable.Columns.Add("F9", Type.GetType("System.String"))
        dTable.Columns.Add("F10", Type.GetType("System.String"))
        dTable.Columns.Add("F11", Type.GetType("System.String"))
        dTable.Columns.Add("F12", Type.GetType("System.String"))
        dTable.Columns.Add("F13", Type.GetType("System.String"))
        dTable.Columns.Add("F14", Type.GetType("System.String"))
        dTable.Columns.Add("F15", Type.GetType("System.String"))
        dTable.Columns.Add("F16", Type.GetType("System.String"))
        dTable.Columns.Add("F17", Type.GetType("System.String"))
        dTable.Columns.Add("F18", Type.GetType("System.String"))
        dTable.Columns.Add("F19", Type.GetType("System.String"))
        dTable.Columns.Add("F20", Type.GetType("System.String"))
        dTable.Columns.Add("F21", Type.GetType("System.String"))
        dTable.Columns.Add("F22", Type.GetType("System.String"))
        dTable.Columns.Add("F23", Type.GetType("System.String"))
        dTable.Columns.Add("F24", Type.GetType("System.String"))
        dTable.Columns.Add("F25", Type.GetType("System.String"))
        dTable.Columns.Add("F26", Type.GetType("System.String"))
        dTable.Columns.Add("F27", Type.GetType("System.String"))
        dTable.Columns.Add("F28", Type.GetType("System.String"))
        dTable.Columns.Add("F29", Type.GetType("System.String"))
        dTable.Columns.Add("F30", Type.GetType("System.String"))
        dTable.Columns.Add("F31", Type.GetType("System.String"))
        dTable.Columns.Add("F32", Type.GetType("System.String"))
        dTable.Columns.Add("F33", Type.GetType("System.String"))
        dTable.Columns.Add("F34", Type.GetType("System.String"))
        dTable.Columns.Add("F35", Type.GetType("System.String"))
        dTable.Columns.Add("F36", Type.GetType("System.String"))
        dTable.Columns.Add("F37", Type.GetType("System.String"))
        dTable.Columns.Add("F38", Type.GetType("System.String"))
        dTable.Columns.Add("F39", Type.GetType("System.String"))
        dTable.Columns.Add("F40", Type.GetType("System.String"))
        dTable.Columns.Add("F41", Type.GetType("System.String"))
        dTable.Columns.Add("F42", Type.GetType("System.String"))
        dTable.Columns.Add("F43", Type.GetType("System.String"))
        dTable.Columns.Add("F44", Type.GetType("System.String"))
        dTable.Columns.Add("F45", Type.GetType("System.String"))
        dTable.Columns.Add("F46", Type.GetType("System.String"))
        dTable.Columns.Add("F47", Type.GetType("System.String"))
        dTable.Columns.Add("F48", Type.GetType("System.String"))
        dTable.Columns.Add("F49", Type.GetType("System.String"))
        dTable.Columns.Add("F50", Type.GetType("System.String"))
        dTable.Columns.Add("F51", Type.GetType("System.String"))
        dTable.Columns.Add("F52", Type.GetType("System.String"))
        dTable.Columns.Add("F53", Type.GetType("System.String"))
        dTable.Columns.Add("F54", Type.GetType("System.String"))
        dTable.Columns.Add("F55", Type.GetType("System.String"))
        dTable.Columns.Add("F56", Type.GetType("System.String"))
        dTable.Columns.Add("F57", Type.GetType("System.String"))
        dTable.Columns.Add("F58", Type.GetType("System.String"))
        dTable.Columns.Add("F59", Type.GetType("System.String"))
        dTable.Columns.Add("F60", Type.GetType("System.String"))
        dTable.Columns.Add("F61", Type.GetType("System.String"))
        dTable.Columns.Add("F62", Type.GetType("System.String"))
        dTable.Columns.Add("F63", Type.GetType("System.String"))
        dTable.Columns.Add("F64", Type.GetType("System.String"))
        dTable.Columns.Add("F65", Type.GetType("System.String"))
        dTable.Columns.Add("F66", Type.GetType("System.String"))
        dTable.Columns.Add("F67", Type.GetType("System.String"))
        dTable.Columns.Add("F68", Type.GetType("System.String"))
        dTable.Columns.Add("F69", Type.GetType("System.String"))
        dTable.Columns.Add("F70", Type.GetType("System.String"))
        dTable.Columns.Add("F71", Type.GetType("System.String"))
        dTable.Columns.Add("F72", Type.GetType("System.String"))
        dTable.Columns.Add("F73", Type.GetType("System.String"))
        dTable.Columns.Add("F74", Type.GetType("System.String"))
        dTable.Columns.Add("F75", Type.GetType("System.String"))
        dTable.Columns.Add("F76", Type.GetType("System.String"))
        dTable.Columns.Add("F77", Type.GetType("System.String"))
        dTable.Columns.Add("F78", Type.GetType("System.String"))
        dTable.Columns.Add("F79", Type.GetType("System.String"))
        dTable.Columns.Add("F80", Type.GetType("System.String"))
        dTable.Columns.Add("F81", Type.GetType("System.String"))
        dTable.Columns.Add("F82", Type.GetType("System.String"))
        dTable.Columns.Add("F83", Type.GetType("System.String"))
        dTable.Columns.Add("F84", Type.GetType("System.String"))
        dTable.Columns.Add("F85", Type.GetType("System.String"))
        dTable.Columns.Add("F86", Type.GetType("System.String"))
        dTable.Columns.Add("F87", Type.GetType("System.String"))
        dTable.Columns.Add("F88", Type.GetType("System.String"))
        dTable.Columns.Add("F89", Type.GetType("System.String"))
        dTable.Columns.Add("F90", Type.GetType("System.String"))
        dTable.Columns.Add("F91", Type.GetType("System.String"))
        dTable.Columns.Add("F92", Type.GetType("System.String"))
        dTable.Columns.Add("F93", Type.GetType("System.String"))
        dTable.Columns.Add("F94", Type.GetType("System.String"))
        dTable.Columns.Add("F95", Type.GetType("System.String"))
        dTable.Columns.Add("F96", Type.GetType("System.String"))
        dTable.Columns.Add("F97", Type.GetType("System.String"))
        dTable.Columns.Add("F98", Type.GetType("System.String"))
        dTable.Columns.Add("F99", Type.GetType("System.String"))
        dTable.Columns.Add("F100", Type.GetType("System.String"))

        ' The same N1 to N30 Double columns, at indexes 100 to 129, matching CreateXSD.
        dTable.Columns.Add("N1", Type.GetType("System.Double"))
        dTable.Columns.Add("N2", Type.GetType("System.Double"))
        dTable.Columns.Add("N3", Type.GetType("System.Double"))
        dTable.Columns.Add("N4", Type.GetType("System.Double"))
        dTable.Columns.Add("N5", Type.GetType("System.Double"))
        dTable.Columns.Add("N6", Type.GetType("System.Double"))
        dTable.Columns.Add("N7", Type.GetType("System.Double"))
        dTable.Columns.Add("N8", Type.GetType("System.Double"))
        dTable.Columns.Add("N9", Type.GetType("System.Double"))
        dTable.Columns.Add("N10", Type.GetType("System.Double"))
        dTable.Columns.Add("N11", Type.GetType("System.Double"))
        dTable.Columns.Add("N12", Type.GetType("System.Double"))
        dTable.Columns.Add("N13", Type.GetType("System.Double"))
        dTable.Columns.Add("N14", Type.GetType("System.Double"))
        dTable.Columns.Add("N15", Type.GetType("System.Double"))
        dTable.Columns.Add("N16", Type.GetType("System.Double"))
        dTable.Columns.Add("N17", Type.GetType("System.Double"))
        dTable.Columns.Add("N18", Type.GetType("System.Double"))
        dTable.Columns.Add("N19", Type.GetType("System.Double"))
        dTable.Columns.Add("N20", Type.GetType("System.Double"))

        dTable.Columns.Add("N21", Type.GetType("System.Double"))
        dTable.Columns.Add("N22", Type.GetType("System.Double"))
        dTable.Columns.Add("N23", Type.GetType("System.Double"))
        dTable.Columns.Add("N24", Type.GetType("System.Double"))
        dTable.Columns.Add("N25", Type.GetType("System.Double"))
        dTable.Columns.Add("N26", Type.GetType("System.Double"))
        dTable.Columns.Add("N27", Type.GetType("System.Double"))
        dTable.Columns.Add("N28", Type.GetType("System.Double"))
        dTable.Columns.Add("N29", Type.GetType("System.Double"))
        dTable.Columns.Add("N30", Type.GetType("System.Double"))

    End Sub

    ''' <summary>
    ''' Rebuilds dTable_H2 with only five String columns, F31 to F35. These names repeat names in
    ''' dTable, but the tables are separate objects, so values are not shared between them.
    ''' </summary>
    Public Sub CreateXSD_H2()

        ' Any rows already in dTable_H2 are discarded along with the old table.
        dTable_H2 = Nothing
        dTable_H2 = New DataTable
        dTable_H2.Columns.Add("F31", Type.GetType("System.String"))
        dTable_H2.Columns.Add("F32", Type.GetType("System.String"))
        dTable_H2.Columns.Add("F33", Type.GetType("System.String"))
        dTable_H2.Columns.Add("F34", Type.GetType("System.String"))
        dTable_H2.Columns.Add("F35", Type.GetType("System.String"))

    End Sub
    ''' <summary>
    ''' Rebuilds dTable_H with five String columns, F1 to F5, and one Double column, N1. CreateXSD_H
    ''' also assigns dTable_H, but with F31 to F35 instead, so the layout depends on which routine
    ''' ran last. Reading F1 after CreateXSD_H has run throws, because that column no longer exists.
    ''' </summary>
    Public Sub CreateXSD2()

        dTable_H = Nothing
        dTable_H = New DataTable
        dTable_H.Columns.Add("F1", Type.GetType("System.String"))
        dTable_H.Columns.Add("F2", Type.GetType("System.String"))
        dTable_H.Columns.Add("F3", Type.GetType("System.String"))
        dTable_H.Columns.Add("F4", Type.GetType("System.String"))
        dTable_H.Columns.Add("F5", Type.GetType("System.String"))
        ' N1 is the only numeric column in this layout, at index 5 after the five text columns.
        dTable_H.Columns.Add("N1", Type.GetType("System.Double"))


    End Sub
    ''' <summary>
    ''' Gives dTable_H the F31 to F35 String layout, which matches dTable_H2. This replaces whatever
    ''' CreateXSD2 put in the same field, together with its rows.
    ''' </summary>
    Public Sub CreateXSD_H()

        dTable_H = Nothing
        dTable_H = New DataTable
        dTable_H.Columns.Add("F31", Type.GetType("System.String"))
        dTable_H.Columns.Add("F32", Type.GetType("System.String"))
        dTable_H.Columns.Add("F33", Type.GetType("System.String"))
        dTable_H.Columns.Add("F34", Type.GetType("System.String"))
        dTable_H.Columns.Add("F35", Type.GetType("System.String"))

    End Sub

    ''' <summary>
    ''' Rebuilds dTable_F with 15 String columns: F41 to F53 in sequence, then F60 and F75. The
    ''' names are not continuous, so code must not assume that F54 to F59 or F61 to F74 exist here.
    ''' </summary>
    Public Sub CreateXSD_F()

        dTable_F = Nothing
        dTable_F = New DataTable
        dTable_F.Columns.Add("F41", Type.GetType("System.String"))
        dTable_F.Columns.Add("F42", Type.GetType("System.String"))
        dTable_F.Columns.Add("F43", Type.GetType("System.String"))
        dTable_F.Columns.Add("F44", Type.GetType("System.String"))
        dTable_F.Columns.Add("F45", Type.GetType("System.String"))
        dTable_F.Columns.Add("F46", Type.GetType("System.String"))
        dTable_F.Columns.Add("F47", Type.GetType("System.String"))
        dTable_F.Columns.Add("F48", Type.GetType("System.String"))
        dTable_F.Columns.Add("F49", Type.GetType("System.String"))
        dTable_F.Columns.Add("F50", Type.GetType("System.String"))
        dTable_F.Columns.Add("F51", Type.GetType("System.String"))
        dTable_F.Columns.Add("F52", Type.GetType("System.String"))
        dTable_F.Columns.Add("F53", Type.GetType("System.String"))
        ' F60 follows F53 directly, so it sits at index 13 and F75 at index 14. Position-based
        ' access must use these indexes, not values worked out from the number in the name.
        dTable_F.Columns.Add("F60", Type.GetType("System.String"))
        dTable_F.Columns.Add("F75", Type.GetType("System.String"))

    End Sub

    ''' <summary>
    ''' Rebuilds dTable_F2 with nine String columns, F41 to F49. These are the first nine names of
    ''' the dTable_F layout, at the same indexes 0 to 8, but dTable_F2 has no F50 or later.
    ''' </summary>
    Public Sub CreateXSD_F2()

        dTable_F2 = Nothing
        dTable_F2 = New DataTable
        dTable_F2.Columns.Add("F41", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F42", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F43", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F44", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F45", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F46", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F47", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F48", Type.GetType("System.String"))
        dTable_F2.Columns.Add("F49", Type.GetType("System.String"))

    End Sub


    ''' <summary>
    ''' Reads the records of U_JALRIVIAGeneral whose T_Type is FIX_ASSETS, whose Code equals the
    ''' module value GlCode and whose G_Type equals Gtype, and adds one dTable row for each record.
    ''' dTable must already have the CreateXSD or CreateXSDMulti layout. If it is Nothing the first
    ''' NewRow fails, and a table built with another layout fails on the first missing column.
    ''' </summary>
    Private Sub FillRepANN_IT_SUB(Gtype As String)
        Dim dRow As DataRow, RsAS As New VallavexTable
        ' The flag is cleared before the query, so a call that finds no records reports False even
        ' if an earlier call had set it to True.
        ANNIT_Rec = False
        With RsAS
            ' Each single quote in GlCode and Gtype is doubled before it is placed inside the SQL
            ' literal, so a value such as AB'C becomes AB''C and stays one string in the
            ' statement. Only the quote character is handled; the values are otherwise put into
            ' the SQL text as they are.
            .OpenTable("Select * from U_JALRIVIAGeneral where T_Type='FIX_ASSETS' and Code='" & Replace(GlCode, "'", "''") & "' and G_Type='" & Replace(Gtype, "'", "''") & "'", CnnSQL)
            ' When the query returns no records, nothing is added, ANNIT_Rec stays False, and the
            ' code goes straight to Dispose.
            If .Rows.Count > 0 Then
                ' Walks the result records by index, from 0 to Rows.Count - 1, reading each field
                ' through Value with the record index and the field name.
                For I1 = 0 To .Rows.Count - 1
                    ' NewRow creates a row that has dTable's columns but is not yet part of the
                    ' table. The row joins the table only at Rows.Add.
                    dRow = dTable.NewRow
                    ' F10 takes G_Text1 as it is. F11 is Purchase only when G_text3 equals P; any
                    ' other value, including an empty one, gives Sale.
                    dRow.Item("F10") = .Value(I1, "G_Text1") : dRow("F11") = IIf(.Value(I1, "G_text3") = "P", "Purchase", "Sale")
                    ' F12 holds G_Date1 as text with a two-digit day, a two-digit month and a
                    ' four-digit year, joined by hyphens. F12 is a String column, so the report
                    ' receives text, not a date.
                    dRow.Item("F12") = Format(.Value(I1, "G_Date1"), "dd-MM-yyyy")
                    ' G_Date2 is compared after formatting, so F13 is left empty only when the
                    ' formatted text equals the 01-01-1900 value in the code. Every other date is
                    ' stored in the same day-month-year text form as F12.
                    If Format(.Value(I1, "G_Date2"), "dd-MM-yyyy") <> "01-01-1900" Then dRow.Item("F13") = Format(.Value(I1, "G_Date2"), "dd-MM-yyyy") Else dRow.Item("F13") = ""
                    ' The format gives at least one integer digit and exactly two decimals, with
                    ' no thousands separator: 1234.5 gives 1234.50 and 0.456 gives 0.46. The text
                    ' is stored in the Double column N1, so the value converted back keeps the
                    ' two-decimal rounding but not the trailing zero.
                    dRow.Item("N1") = Format(.Value(I1, "G_Num1"), "###0.00")
                    ' Every row gets the same upper-case heading, DETAILS OF PURCHASE AND SALE, in
                    ' F99 and the tag ANN_IT_SUB in F100. This tag is how these rows can be told
                    ' apart, through F100, from other rows held in the same dTable.
                    dRow.Item("F99") = UCase("Details of Purchase and Sale") : dRow.Item("F100") = "ANN_IT_SUB"
                    ' Adding the row commits it to dTable. A failure in any earlier assignment of
                    ' this iteration means this row is never added.
                    dTable.Rows.Add(dRow)
                Next
                ' The flag is set only after the loop has finished. If an exception occurs partway
                ' through, some rows are already in dTable while ANNIT_Rec is still False.
                ANNIT_Rec = True
            End If
            ' RsAS is disposed after its last use, still inside the With block, so the disposed
            ' object is the same one that ran the query.
            .Dispose()
        End With
    End Sub

End Module
