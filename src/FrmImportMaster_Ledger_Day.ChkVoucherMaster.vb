' Links each voucher type used by one ledger code to a master voucher name. ChkVoucherMaster reads
' every distinct V_Type stored in Trvchr for the form's GlCode and trims and upper-cases each one.
' It compares the result against a fixed list of master names. For each distinct type it inserts
' one VoucherTypeLink row holding the code, the matched master name (or an empty string) and the
' type text as stored. GlCode and CnnSQL must be set on the form before the call.
Imports System
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only rows are inserted here; nothing reads or deletes existing VoucherTypeLink rows, so the
    ''' caller decides whether running this again adds further rows for the same code.
    ''' </summary>
    Sub ChkVoucherMaster()
        Dim RsTmpA As New VallavexTable
        ' Doubling single quotes keeps a code such as A'B valid inside the quoted SQL literal,
        ' where it becomes 'A''B'. The same escaped value is used in the SELECT and in every
        ' INSERT.
        Dim QCode As String = Replace(GlCode, "'", "''")
        ' Distinct gives one row per stored type text. The SQL Server collation decides whether
        ' values differing only in case or trailing spaces count as one.
        RsTmpA.OpenTable("Select Distinct V_Type From Trvchr Where Code='" & QCode & "'", CnnSQL)
        ' When the code has no vouchers, nothing is written.
        If RsTmpA.Rows.Count > 0 Then
            For I = 0 To RsTmpA.Rows.Count - 1
                ' The untrimmed, original-case text is escaped for storage as V_Tran. The
                ' comparisons below use the unescaped value, so a type like Dealer's Sales is
                ' matched on its real text and stored as 'Dealer''s Sales'.
                Dim QType As String = Replace(RsTmpA.Rows(I)("V_Type").ToString, "'", "''")
                ' Matching ignores case and outer spaces only. For example, " sales " becomes
                ' "SALES", which matches the Sales branch, so V_Mstr is 'Sales' while V_Tran keeps
                ' ' sales '.
                If UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Attendance") Then
                    ' Each branch writes its own master literal. Changing a name means editing
                    ' both the condition and the VALUES text on the paired line.
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Attendance','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Contra") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Contra','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Credit Note") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Credit Note','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Debit Note") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Debit Note','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Delivery Note") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Delivery Note','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Job Work In Order") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Job Work In Order','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Job Work Out Order") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Job Work Out Order','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Journal") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Journal','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Material In") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Material In','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Material Out") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Material Out','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Memorandum") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Memorandum','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Payment") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Payment','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Payroll") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Payroll','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Physical Stock") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Physical Stock','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Purchase") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Purchase','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Purchase Order") Then
                    ' Tests are whole-string equality, so the shorter Purchase branch above never
                    ' catches Purchase Order. Branch order does not change the result.
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Purchase Order','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Receipt") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Receipt','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Receipt Note") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Receipt Note','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Rejections In") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Rejections In','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Rejections Out") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Rejections Out','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Reversing Journal") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Reversing Journal','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Sales") Then
                    ' Likewise, Sales and Sales Order are told apart by exact equality, not by
                    ' prefix.
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Sales','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Sales Order") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Sales Order','" & QType & "')", CnnSQL)
                ElseIf UCase(Trim(RsTmpA.Rows(I)("V_Type").ToString)) = UCase("Stock Journal") Then
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','Stock Journal','" & QType & "')", CnnSQL)
                Else
                    ' Any type outside the list, such as "Sales Return" or a blank V_Type, is
                    ' still linked, but with an empty V_Mstr. Adding a master type therefore needs
                    ' a new ElseIf branch above this one.
                    ExecuteSQL("Insert Into VoucherTypeLink (Code,V_Mstr,V_Tran) VALUES ( '" & QCode & "','','" & QType & "')", CnnSQL)
                End If
            Next
        End If
    End Sub

End Class
