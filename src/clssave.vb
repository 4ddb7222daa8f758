Imports System.Data.Odbc
''' <summary>
''' Builds and runs an INSERT or UPDATE statement on an ODBC connection by collecting field names
''' and values as text. AddNew or Edit clears the buffers and picks the mode, each Fields assignment
''' appends one field, and Save joins them with TableName into one statement. Alter reuses the same
''' mode to add or change a column.
''' </summary>
Public Class clsSave
    Public TableName As String
    Private strFields As String
    Private strValues As String
    Private Fcount As Integer
    ''' <summary>
    ''' 1 means insert and 2 means update. It stays 0 until AddNew or Edit runs, so Fields ignores
    ''' input and Save builds an empty command.
    ''' </summary>
    Private dbState As Integer
    Public DeleteCriteria As String

    Public Sub AddNew()
        'add new
        strFields = ""
        strValues = ""
        Fcount = 0
        dbState = 1
    End Sub
    Public Sub Edit()
        'edit
        strFields = ""
        strValues = ""
        Fcount = 0
        dbState = 2
    End Sub
    Public WriteOnly Property Fields(ByVal FieldName As String) As String
        Set(ByVal Vnewvalue As String)
        If dbState = 1 Then
            Fcount = Fcount + 1
            ' Fcount sets the separator: Name='Ann' then Age=5 gives "Name,Age" and "'Ann',5".
            ' Values go in as given, so text values must arrive already quoted.
            strFields = strFields & IIf(Fcount = 1, "", ",") & FieldName
            strValues = strValues & IIf(Fcount = 1, "", ",") & Vnewvalue
        End If
        If dbState = 2 Then
            Fcount = Fcount + 1
            strFields = strFields & IIf(Fcount = 1, "", ",") & FieldName & "=" & Vnewvalue
        End If
        End Set
    End Property
    Public Sub Save(ByVal cnn As OdbcConnection)
        Dim sql As String = ""
        Dim cmd As OdbcCommand
        cmd = New OdbcCommand
        If dbState = 1 Then
            sql = "Insert Into " & TableName & "(" & strFields & ")Values(" & strValues & ")"
        End If
        If dbState = 2 Then
            ' DeleteCriteria is appended as is, so it must hold its own Where keyword. If it is
            ' empty, every row is updated.
            sql = "Update " & TableName & " Set " & strFields & " " & DeleteCriteria
        End If
        With cmd
            .Connection = cnn
            .CommandText = sql
            .ExecuteNonQuery()
        End With
    End Sub
    Public Sub Alter(ByVal fldName As String, ByVal NewType As String, ByVal cnn As OdbcConnection)
        Dim sql As String = ""
        Dim cmd As OdbcCommand
        cmd = New OdbcCommand
        ' The mode set by AddNew or Edit decides whether to add a new column or change the type of
        ' an existing one.
        If dbState = 1 Then
            sql = "Alter Table " & TableName & " Add " & fldName & " " & NewType
        End If
        If dbState = 2 Then
            sql = "Alter Table " & TableName & " Alter Column " & fldName & " " & NewType
        End If
        With cmd
            .Connection = cnn
            .CommandText = sql
            .ExecuteNonQuery()
        End With
    End Sub
End Class
