''' <summary>
''' Checks the program's licence by comparing a weighted checksum of a drive serial number with
''' values stored in the U_JALRIVIAGeneral table. CheckKeyNew drives the check. It calls System1,
''' which reads ServerPath from Settings.ini in the startup folder, takes the serial number of that
''' path's drive, records it in Settin.ini under GLSvrPath, and returns it. CheckKeyNew first hashes
''' the serial with Ver19 and compares it to the '2.0' row, then falls back to Ver1 and the '1.0'
''' row. The outcome is left in the shared globals GlMasCode and GLVer, and the queries use the
''' shared connection CnnSQL.
''' </summary>
Module ModKey
    Public Function Ver1(ByVal AA As String) As Double
        Dim TotalAA As Double
        Dim TotalCount As Double
        Dim SR1 As Double
        Dim k As Double
        Dim Y As Double
        Dim Bx As Double
        Dim Sum As Double
        ' Sums each character's code times a weight chosen by its 1-based position, then
        ' multiplies by the sum of those weights. For "12" the codes are 49 and 50 and the weights
        ' 1734 and 2743, so Sum is 222116 and Bx is 4477, giving 994413332. An empty input skips
        ' the loop and gives 0.
        Sum = 0
        Bx = 0
        Y = 1
        ' Function To Convert Alphanumeric To Numbers
        k = Len(AA)
        For TotalCount = Y To k
            ' Positions past 40 all use this default weight.
            SR1 = 628
            Select Case TotalCount
                ' If More Characters Are Needed Then Chnage These Values
                Case 1
                    SR1 = 1734
                Case 2
                    SR1 = 2743
                Case 3
                    SR1 = 1773
                Case 4
                    SR1 = 1774
                Case 5
                    SR1 = 1754
                Case 6
                    SR1 = 1751
                Case 7
                    SR1 = 1775
                Case 8
                    SR1 = 1871
                Case 9
                    SR1 = 1711
                Case 10
                    SR1 = 1798
                Case 11
                    SR1 = 1843
                Case 12
                    SR1 = 1798
                Case 13
                    SR1 = 1320
                Case 14
                    SR1 = 1245
                Case 15
                    SR1 = 1556
                Case 16
                    SR1 = 1865
                Case 17
                    SR1 = 1738
                Case 18
                    SR1 = 1799
                Case 19
                    SR1 = 1428
                Case 20
                    SR1 = 1664
                Case 21
                    SR1 = 1778
                Case 22
                    SR1 = 1198
                Case 23
                    SR1 = 1139
                Case 24
                    SR1 = 1449
                Case 25
                    SR1 = 1638
                Case 26
                    SR1 = 1373
                Case 27
                    SR1 = 1753
                Case 28
                    SR1 = 1436
                Case 29
                    SR1 = 1378
                Case 30
                    SR1 = 1634
                Case 31
                    SR1 = 1530
                Case 32
                    SR1 = 1628
                Case 33
                    SR1 = 1483
                Case 34
                    SR1 = 1548
                Case 35
                    SR1 = 1437
                Case 36
                    SR1 = 1723
                Case 37
                    SR1 = 1737
                Case 38
                    SR1 = 1278
                Case 39
                    SR1 = 1239
                Case 40
                    SR1 = 1636
            End Select
            Bx = Bx + SR1
            Sum = Sum + (Asc(Mid(AA, TotalCount, 1)) * SR1)
        Next TotalCount

        Sum = Sum * Bx
        ' The result is converted to text and then back to the Double return type, so callers
        ' compare it with Val.
        Ver1 = Trim(Str(Val(Sum)))
    End Function

    Public Function Ver19(ByVal AA As String) As Double
        Dim TotalAA As Double
        Dim TotalCount As Double
        Dim SR1 As Double
        Dim k As Double
        Dim Y As Double
        Dim Bx As Double
        Dim Sum As Double
        ' Same algorithm as Ver1 but with its own position weights and a default of 539 past
        ' position 40, so the same input gives a different number.
        Sum = 0
        Bx = 0
        Y = 1
        ' Function To Convert Alphanumeric To Numbers
        k = Len(AA)
        For TotalCount = Y To k
            SR1 = 539
            Select Case TotalCount
                ' If More Characters Are Needed Then Chnage These Values
                Case 1
                    SR1 = 1423
                Case 2
                    SR1 = 2322
                Case 3
                    SR1 = 2473
                Case 4
                    SR1 = 1721
                Case 5
                    SR1 = 1124
                Case 6
                    SR1 = 1461
                Case 7
                    SR1 = 1295
                Case 8
                    SR1 = 1371
                Case 9
                    SR1 = 1611
                Case 10
                    SR1 = 1528
                Case 11
                    SR1 = 1423
                Case 12
                    SR1 = 1578
                Case 13
                    SR1 = 1110
                Case 14
                    SR1 = 2145
                Case 15
                    SR1 = 1326
                Case 16
                    SR1 = 1565
                Case 17
                    SR1 = 1298
                Case 18
                    SR1 = 1589
                Case 19
                    SR1 = 1298
                Case 20
                    SR1 = 1834
                Case 21
                    SR1 = 1428
                Case 22
                    SR1 = 1428
                Case 23
                    SR1 = 1329
                Case 24
                    SR1 = 1539
                Case 25
                    SR1 = 1638
                Case 26
                    SR1 = 1373
                Case 27
                    SR1 = 1753
                Case 28
                    SR1 = 1436
                Case 29
                    SR1 = 1378
                Case 30
                    SR1 = 1634
                Case 31
                    SR1 = 1530
                Case 32
                    SR1 = 1628
                Case 33
                    SR1 = 1423
                Case 34
                    SR1 = 1428
                Case 35
                    SR1 = 1437
                Case 36
                    SR1 = 1723
                Case 37
                    SR1 = 1737
                Case 38
                    SR1 = 1278
                Case 39
                    SR1 = 1239
                Case 40
                    SR1 = 1636
            End Select
            Bx = Bx + SR1
            Sum = Sum + (Asc(Mid(AA, TotalCount, 1)) * SR1)
        Next TotalCount

        Sum = Sum * Bx
        Ver19 = Trim(Str(Val(Sum)))
    End Function
    Public Sub CheckKeyNew()
        ' These defaults hold when neither stored value matches: not licensed and version 2.
        GLVer = 2
        GlMasCode = False
        Dim TmpRec As String

        Dim TmpTable As VallavexTable
        Dim SRTable1 As VallavexTable
        Dim SRTable2 As VallavexTable
        TmpTable = New VallavexTable
        SRTable1 = New VallavexTable
        SRTable2 = New VallavexTable

        TmpRec = ""

        TmpTable.OpenTable("SELECT G_Text2 FROM U_JALRIVIAGeneral where t_type = 'TEMPID2_AM' and g_text3 = '2.0'", CnnSQL)
        If TmpTable.Rows.Count > 0 Then
            ' Only the first returned row is compared. The concatenation turns the field into text
            ' before Val reads its leading number.
            If Val(Ver19(System1)) = Val(TmpTable.Value(0, "G_Text2") & "") Then
                GlMasCode = True
                GLVer = 2
            End If
        End If
        ' The version 1 check runs only when the version 2 check did not match, so a version 2
        ' match takes precedence.
        If Not GlMasCode Then
            TmpTable.OpenTable("SELECT G_Text2 FROM U_JALRIVIAGeneral where t_type = 'TEMPID2_AM' and g_text3 = '1.0'", CnnSQL)
            If TmpTable.Rows.Count > 0 Then
                ' System1 runs again here, so the INI files are read and Settin.ini is written a
                ' second time.
                If Val(Ver1(System1)) = Val(TmpTable.Value(0, "G_Text2") & "") Then
                    GlMasCode = True
                    GLVer = 1
                End If
            End If
        End If
    End Sub

    Public Function System1() As String
        Dim iniObj As clsIniFile
        Dim TmpPath As String = ""
        iniObj = New clsIniFile
        ' An empty ServerPath skips the drive lookup and leaves TmpPath empty.
        iniObj.INIFileName = Application.StartupPath & "\Settings.ini"
        TmpPath = iniObj.GetValue("Server", "ServerPath")
        If TmpPath <> "" Then
            Dim fsObj, d
            fsObj = CreateObject("Scripting.FileSystemObject")

            ' GetDriveName cuts the path down to its drive part, such as "C:" for "C:\Data", and
            ' GetDrive looks up the volume behind it through the late-bound Scripting runtime.
            d = fsObj.GetDrive(fsObj.GetDriveName(TmpPath))
            TmpPath = d.SerialNumber
            fsObj = Nothing
        End If
        iniObj = Nothing
        Dim IniObj1 As clsIniFile
        ' Any value except "0" and the fallback is written to Settin.ini, including the empty one
        ' left when ServerPath is unset.
        If TmpPath <> "0" And TmpPath <> "1234567890" Then
            IniObj1 = New clsIniFile
            IniObj1.INIFileName = GLSvrPath & "\Settin.ini"
            IniObj1.WriteValue("JALRIVIA", "KEY", TmpPath)
            IniObj1 = Nothing
        End If
        ' Empty, "0" or non-numeric text all give Val 0, so callers always receive a numeric
        ' string.
        If Val(TmpPath) = 0 Then TmpPath = "1234567890"
        Return TmpPath
    End Function
End Module
