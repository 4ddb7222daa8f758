Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System
Imports System.IO
Imports System.Data.Odbc
Imports Microsoft.Win32
Module mdAutoBkup

    ''' <summary>
    ''' Writes a full database backup into one of six folders, JALRIVIABackUP\BkUp_Audit1 to 6, beside
    ''' the program folder, and moves to the next folder on each run.
    ''' </summary>
    Public Sub GetDBBkUP()

        Dim cmdSQL As OdbcCommand
        Dim nFileNo As Integer
        Dim strQry As String
        Dim dataDir As DirectoryInfo
        Dim srcDir As DirectoryInfo
        Dim newdir As DirectoryInfo
        Dim tmpDataTO As String = ""
        Dim newFile As FileInfo
        Dim LogFile As String = ""
        Dim srcMainPath As String = ""
        Dim iniFilename As String
        Dim myFile As FileStream
        nFileNo = 1
        iniFilename = ""
        iniFilename = Application.StartupPath & "\Backup.ini"
        Dim objIniFile As New clsIniFile
        objIniFile.INIFileName = iniFilename

        Dim fs As FileInfo = New FileInfo(iniFilename)
        If Not fs.Exists Then
            myFile = New FileStream(iniFilename, FileMode.CreateNew)
            myFile.Close()
            myFile = Nothing
            objIniFile.WriteValue("Backup", "FileNo", CStr(nFileNo))
        Else
            ' Val gives 0 for a missing or non-numeric entry, so that case yields slot 1. A stored
            ' 6 becomes 7, which wraps to 1 below.
            nFileNo = Val(objIniFile.GetValue("Backup", "FileNo")) + 1
        End If
        fs = Nothing

        If nFileNo = 0 Then nFileNo = 1
        If nFileNo > 6 Then nFileNo = 1

        cmdSQL = New OdbcCommand

        srcDir = New DirectoryInfo(Trim(Application.StartupPath))
        srcMainPath = ""
        ' The backup root sits in the parent directory of the program folder.
        srcMainPath = srcDir.Parent.FullName
        srcDir = Nothing

        If VB.Right(Trim(srcMainPath), 1) = "\" Then
            tmpDataTO = Trim(srcMainPath) & "JALRIVIABackUP"
        Else
            tmpDataTO = Trim(srcMainPath) & "\JALRIVIABackUP"
        End If


        newdir = New DirectoryInfo(tmpDataTO)

        If Not newdir.Exists Then
            newdir.Create()
        End If

        newdir = Nothing

        tmpDataTO = tmpDataTO & "\BkUp_Audit" & nFileNo

        ' Day, month and year are joined with no separators or zero padding.
        LogFile = tmpDataTO & "\JALRIVIA_Audit_" & Now.Day & Now.Month & Now.Year & ".bak"
        dataDir = New DirectoryInfo(tmpDataTO)

        If dataDir.Exists Then
            ' Wiping the slot folder first removes that slot's previous backup, even if the new
            ' backup then fails.
            dataDir.Delete(True)
        End If
        dataDir.Create()

        newFile = New FileInfo(LogFile)

        If newFile.Exists Then
            newFile.Delete()
        End If

        ' BACKUP DATABASE writes the file on the database server's machine, so the path is
        ' resolved there. Single quotes in the path are doubled to fit the T-SQL string literal.
        strQry = "BACKUP DATABASE " & GLDbName & " TO DISK = '" & Replace(LogFile, "'", "''") & "'"

        cmdSQL.Connection = CnnSQL
        cmdSQL.CommandText = strQry

        Try
            cmdSQL.ExecuteNonQuery()
            ' The counter advances only after a successful backup. On failure, the same slot is
            ' reused on the next run and the error is shown.
            objIniFile.WriteValue("Backup", "FileNo", nFileNo)
        Catch ex As Exception
            MsgBox("[" & ex.Message & "]" & vbCrLf & " Error in Backup.", MsgBoxStyle.Critical, GLMDATitle & ":- Information")
        End Try

        objIniFile = Nothing

        dataDir = Nothing
        newFile = Nothing

    End Sub
End Module
