' Copies the LEDGER, GROUP and NAME.LIST tables of an XML file into an Access database reached
' through ODBC on CnnTemp. A first pass drops and recreates one table per matching DataTable, and
' a second pass inserts each of its rows. Both passes must rewrite table names the same way (dots
' to underscores, GROUP to mGROUP) so that the inserts reach the tables just created. CnnTemp is
' left open when the method returns.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports MessageBox = System.Windows.Forms.MessageBox
Imports System.Windows.Forms
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    Sub ReadXML()
        CnnTemp.ConnectionString = "DBQ=" & System.Windows.Forms.Application.StartupPath & "\testDB.mdb;DefaultDir=" & System.Windows.Forms.Application.StartupPath & ";Driver={Microsoft Access Driver (*.mdb)};DriverId=25;FIL=MS Access;FILEDSN=" & System.Windows.Forms.Application.StartupPath & "\Temp.dsn;MaxBufferSize=2048;MaxScanRows=8;PageTimeout=5;SafeTransactions=0;Threads=3;UID=admin;UserCommitSync=Yes;"
        CnnTemp.Open()
        Dim TxtStr1 As String = ""
        Dim TxtStr2 As String
        Dim s As Integer
        Dim j As Integer
        Dim k As Integer
        Dim wi As String
        Dim groupcomm As String
        Dim dr As DataTable = New DataTable
        Dim DS As DataSet = New DataSet
        Dim Fname As String = ""
        Dim cmd As New Odbc.OdbcCommand
        Dim Command As String
        ' Each repeated element in the file at the path typed in TxtMaster becomes a DataTable,
        ' with its columns typed from the XML.
        DS.ReadXml(TxtMaster.Text)
        For j = 0 To DS.Tables.Count - 1
            dr = DS.Tables(j)
            If dr.TableName = "LEDGER" Or dr.TableName = "GROUP" Or dr.TableName = "NAME.LIST" Then
                For k = 0 To dr.Columns.Count - 1 'Col
                    ' Int32 columns become Number and String columns become Text; any other type
                    ' reuses whichever type name the previous column set.
                    If Trim(dr.Columns(k).DataType.Name).ToString = "Int32" Then
                        Fname = "Number"
                    ElseIf dr.Columns(k).DataType.Name = "String" Then
                        Fname = "Text"
                    End If
                    ' For example, PARENT.GUID becomes PARENT_GUiId.
                    wi = Replace(dr.Columns(k).ColumnName, "GUID", "GUiId")
                    wi = Replace(wi, ".", "_")
                    TxtStr1 = TxtStr1 & wi & " " & Fname & ","
                Next k
                ' Removes the trailing comma that the loop leaves after the last column.
                TxtStr1 = Mid(TxtStr1, 1, Len(TxtStr1) - 1)
                TxtStr2 = "Create Table " & Replace(Replace(dr.TableName, ".", "_"), "GROUP", "mGROUP") & " ( " & TxtStr1 & ")"
                Command = ""
                TxtStr2 = Replace(TxtStr2, "-", "_")
                ' This replace runs over the whole statement, so a column named Date becomes
                ' Date1.
                TxtStr2 = Replace(TxtStr2, "Date", "Date1")
                cmd.Connection = CnnTemp
                Command = IIf(InStr(dr.TableName, "-") > 0, Replace(dr.TableName, "-", "_"), Replace(dr.TableName, "Date", "Date1"))
                ' None of the three table names contains a hyphen, so the Date branch is taken,
                ' and the name dropped matches the one created.
                cmd.CommandText = "Drop table   " & Replace(Replace(Command, ".", "_"), "GROUP", "mGROUP")
                cmd.ExecuteNonQuery()
                cmd.CommandText = TxtStr2
                cmd.ExecuteNonQuery()
                TxtStr1 = ""
            End If
        Next j
        For k = 0 To DS.Tables.Count - 1
            dr = DS.Tables(k)
            If dr.TableName = "LEDGER" Or dr.TableName = "GROUP" Or dr.TableName = "NAME.LIST" Then
                For s = 0 To dr.Rows.Count - 1
                    ' The same cmd serves every row, so the previous row's values are cleared
                    ' first.
                    cmd.Parameters.Clear()
                    For j = 0 To dr.Columns.Count - 1
                        If Trim(dr.Columns(j).DataType.Name).ToString = "Int32" Then
                            TxtStr1 = TxtStr1 & "?,"
                            ' Val turns an empty value into 0, and single quotes are removed from
                            ' text.
                            cmd.Parameters.AddWithValue("?", Val(dr.Rows(s).Item(j).ToString))
                        Else
                            TxtStr1 = TxtStr1 & "?,"
                            cmd.Parameters.AddWithValue("?", Replace(dr.Rows(s).Item(j).ToString, "'", ""))
                        End If
                    Next j
                    TxtStr1 = Mid(TxtStr1, 1, Len(TxtStr1) - 1)
                    groupcomm = ""
                    groupcomm = IIf(InStr(dr.TableName, "-") > 0, Replace(dr.TableName, "-", "_"), Replace(dr.TableName, "Date", "Date1"))
                    groupcomm = Replace(groupcomm, ".", "_")
                    groupcomm = Replace(groupcomm, "GROUP", "mGROUP")
                    ' The insert names no columns, so the values bind in DataTable column order,
                    ' which is the order the first pass created them in.
                    cmd.CommandText = "Insert Into " & groupcomm & " values (" & TxtStr1 & ")"

                    cmd.ExecuteNonQuery()
                    TxtStr1 = ""
                Next s
            End If
        Next k
    End Sub
End Class
