' Reads and writes keys in an INI-style settings file named by INIFileName. GetValue scans the
' file text directly with a StreamReader. WriteValue, GetSection and GetSectionKeys call the
' Windows ANSI profile functions in kernel32. INIFileName must be set before any of these calls,
' and the shown methods do not use INIFolderName.
Imports System.Web.HttpUtility
Imports System.IO
Imports System.Data.OleDb

Public Class clsIniFile

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long

    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Long

    ''' <summary>
    ''' 32 * 128 is 4096 characters, the most that GetSection and GetSectionKeys can receive from
    ''' one call.
    ''' </summary>
    Const BufferSize As Long = 32 * 128
    Dim strIniFile As String
    Dim strIniFolder As String
    Dim Sections As New ArrayList

    Public CommentString As String = ";"
    ''Property declarations


    Public Property INIFileName() As String

        Get
            Return strIniFile
        End Get

        Set(ByVal Value As String)

            strIniFile = Value

        End Set

    End Property


    Public Property INIFolderName() As String

        Get
            Return strIniFolder
        End Get

        Set(ByVal Value As String)

            strIniFolder = Value

        End Set

    End Property


    ''' <summary>
    ''' Returns "" when the file is missing, when the key is not found, or when reading throws,
    ''' because the exception is swallowed.
    ''' </summary>
    Function GetValue(ByVal strSection As String, ByVal strKey As String) As Object
        'Loop through the file until the section (represented by strSection)
        'is found and the subsequent key is found.  Then return the value of the key.

        Dim FoundSection As Boolean = False
        Dim fiIN As System.IO.FileInfo
        Dim MySR As StreamReader
        Dim MyFS As IO.FileStream
        Dim INILine As String
        Dim strFilePath As String

        strFilePath = Me.strIniFile

        fiIN = New System.IO.FileInfo(strFilePath)

        Dim strINIArray() As String = {}

        Try
            If fiIN.Exists = False Then
                Return ""
            End If

            MyFS = New IO.FileStream(strFilePath, FileMode.Open)
            MySR = New IO.StreamReader(MyFS)

            Do While MySR.Peek() > -1
                INILine = MySR.ReadLine
                ' Matching is a case-insensitive substring test, so any line that contains the
                ' section text starts the key search. Only the first such line is used, because
                ' the outer loop exits afterwards.
                If InStr(1, INILine, strSection, CompareMethod.Text) Then

                    Do
                        INILine = MySR.ReadLine
                        If InStr(1, INILine, strKey, CompareMethod.Text) Then
                            strINIArray = Split(INILine, "=")
                            FoundSection = True
                            Exit Do

                        End If

                        ' ReadLine returns Nothing at the end of the file. In Visual Basic an
                        ' empty string also equals Nothing, so a blank line stops the key search
                        ' too.
                        If INILine = Nothing Then Exit Do
                    Loop
                    Exit Do
                End If
            Loop

            MySR.Close()
            MyFS.Close()

        Catch ex As Exception
        End Try

        If FoundSection = True Then
            ' Only the text between the first and second "=" is returned, without trimming. For
            ' example, "Key = V" gives " V".
            Return strINIArray(1)
        Else
            Return ""
        End If

    End Function

    Sub WriteValue(ByVal strSection As String, ByVal strKey As String, ByVal vntValue As Object)

        ' CStr turns the value into text before it is passed to WritePrivateProfileString.
        WritePrivateProfileString(strSection, strKey, CStr(vntValue), strIniFile)

    End Sub

    Function GetSection(ByVal strSection As String) As Object

        Dim result As String
        Dim s As Long
        result = Space(BufferSize)
        ' The call returns how many characters it copied. Left drops the unused padding, and the
        ' key=value entries are then split on their null separators.
        s = GetPrivateProfileSection(strSection, result, BufferSize, strIniFile)
        GetSection = Split(Left(result, s), vbNullChar)

    End Function

    Function GetSectionKeys(ByVal strSection As String) As Object

        Dim result As String
        Dim s As Long
        result = Space(BufferSize)
        ' Passing Nothing as the key name makes the API list the section's key names instead of
        ' reading one value.
        s = GetPrivateProfileString(strSection, Nothing, Nothing, result, BufferSize, strIniFile)

        GetSectionKeys = Split(Left(result, s), vbNullChar)

    End Function

End Class
