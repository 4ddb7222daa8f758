' Holds the shared theme colours and uses them to recolour controls and to draw borders and header
' lines during Paint events. InitColor fills the seven colour fields from Settings.ini or from
' built-in defaults. It has to run before the drawing and recolouring routines, because until then
' the fields hold the default empty Color. The Set* routines walk only the direct child controls
' of a container. SetForm and SetPanel also reassign lblBkColor or FormTxtColor, so every later
' call sees the changed values. Three unrelated helpers record a new city in M_Misc, check an
' e-mail string and check a ten-character code.
Imports System.Data.SqlClient
Module mdColor
    ''' <summary>
    ''' InitColor sets all seven of these fields. SetForm overwrites lblBkColor, and SetPanel
    ''' overwrites both lblBkColor and FormTxtColor as side effects.
    ''' </summary>
    Public FormBkColor As Color
    Public lblBkColor As Color
    Public FormBdrColor As Color
    Public lblHeadColor As Color
    Public FormTxtColor As Color
    Public GridSelColor As Color
    Public MDIBkColor As Color
    ''' <summary>
    ''' When flg is True, stretches pnl across the form, places it 32 pixels above the form's outer
    ''' bottom edge and outlines it with a 2-pixel pen; when flg is False nothing happens. Example:
    ''' a form of 800x600 with a panel 50 high gives Left 0, Width 796, Top 518 and an outline at
    ''' (0, 517, 797, 50).
    ''' </summary>
    Public Sub SetHead(ByRef frm As Form, ByRef pnl As Panel, ByRef e As System.Windows.Forms.PaintEventArgs, Optional ByVal flg As Boolean = True)
        Dim rectTemp As Rectangle
        Dim penTemp As Pen = New Pen(FormBdrColor, 2)
        If flg Then
            pnl.Left = 0
            pnl.Width = frm.Width - 4
            pnl.Top = frm.Height - pnl.Height - 32
            rectTemp = New Rectangle(0, pnl.Top - 1, pnl.Width + 1, pnl.Height)
            e.Graphics.DrawRectangle(penTemp, rectTemp)
        End If
    End Sub
    ''' <summary>
    ''' The rectangle is built from pnl.Left and pnl.Top, which are in the parent's coordinates, so
    ''' e must come from the parent container's Paint event. Example: a panel at (10, 20) sized
    ''' 100x50 gets a 1-pixel frame at (9, 19, 101, 51).
    ''' </summary>
    Public Sub DrawRect(ByRef pnl As Panel, ByRef e As System.Windows.Forms.PaintEventArgs)
        Dim rectTemp As Rectangle
        Dim penTemp As Pen
        rectTemp = New Rectangle(pnl.Left - 1, pnl.Top - 1, pnl.Width + 1, pnl.Height + 1)
        penTemp = New Pen(FormBdrColor, 1)
        e.Graphics.DrawRectangle(penTemp, rectTemp)
    End Sub
    ''' <summary>
    ''' Same framing as DrawRect, applied to a PictureBox instead of a Panel.
    ''' </summary>
    Public Sub DrawRectPict(ByRef pnl As PictureBox, ByRef e As System.Windows.Forms.PaintEventArgs)
        Dim rectTemp As Rectangle
        Dim penTemp As Pen
        rectTemp = New Rectangle(pnl.Left - 1, pnl.Top - 1, pnl.Width + 1, pnl.Height + 1)
        penTemp = New Pen(FormBdrColor, 1)
        e.Graphics.DrawRectangle(penTemp, rectTemp)
    End Sub

    ''' <summary>
    ''' A city counts as present when a matching row has M_F1 set, '' included. Otherwise a new row
    ''' is added with M_F1 set to ''.
    ''' </summary>
    Public Sub SaveNewCity(ByVal cityNM As String, ByVal stateNM As String)

        ' Single quotes in the name are doubled before it is spliced into the SQL text, so a name
        ' containing an apostrophe stays inside one string literal.
        Dim chkFlg As Boolean = False
        Dim tblCity As New VallavexTable
        ''check for city
        tblCity.OpenTable("SELECT M_F1 FROM M_Misc " & _
                        "WHERE T_Type='CITY' and upper(rtrim(M_Desc)) ='" & Trim(cityNM).Replace("'", "''") & "' AND M_F1 IS NOT NULL", _
                        CnnSQL)
        ' Any matching row counts as present, so existing duplicates do not matter.
        If tblCity.Rows.Count > 0 Then
            chkFlg = True
        End If
        If Not chkFlg Then
            ' The row is stored with M_F1 set to an empty string, which is not NULL, so a later
            ' call for the same name finds it and inserts nothing.
            ExecuteSQL("INSERT INTO M_Misc(T_Type,m_desc,M_F1) " & _
             "VALUES('CITY','" & Trim(cityNM).Replace("'", "''") & "','') ")
        End If
        tblCity = Nothing
    End Sub
    ''' <summary>
    ''' Reports failure by throwing, so callers catch the exception and show its message. Only the
    ''' presence of a dot and an @ anywhere in the string is tested: "a.b@" passes, but "user@host"
    ''' fails.
    ''' </summary>
    Public Sub ValidateEmailAddress(ByVal txt As String)
        If txt.Length = 0 Then Throw New Exception("Email address is a required field")
        If txt.IndexOf(".") = -1 Or txt.IndexOf("@") = -1 Then
            Throw New Exception("E-mail address must be valid e-mail address format." & vbCr & _
                "For example 'someone@sample.example'")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when TempPAN passes every check. It must be 10 characters long, positions
    ''' 1 to 5 must be non-numeric, 6 to 9 must be digits and 10 must be non-numeric. Position 5
    ''' must equal the first letter of TempName, ignoring case, and position 4 must match the letter
    ''' chosen by TempStatus. Example: with a name starting with R and status "01", "ABCPR1234K"
    ''' passes every check.
    ''' </summary>
    Public Function FUNCHeckPAN(ByVal TempName As String, ByVal TempStatus As String, ByVal TempPAN As String) As Boolean
        Dim Temp1 As Integer
        ' Starts at True, so a status with no letter rule leaves the result decided by the
        ' structural checks alone.
        FUNCHeckPAN = True
        If Len(TempPAN) <> 10 Then
            FUNCHeckPAN = False
            Exit Function
        End If

        'First Five Should be character
        For Temp1 = 1 To 5
            If IsNumeric(Mid(TempPAN, Temp1, 1)) Then
                FUNCHeckPAN = False
                Exit Function
            End If
        Next Temp1

        'Last Should be Alphabet
        If IsNumeric(Right(TempPAN, 1)) Then
            FUNCHeckPAN = False
            Exit Function
        End If

        'From 6 to 9 it has to be Numeric
        For Temp1 = 6 To 9
            ' Each of positions 6 to 9 is tested on its own, so one non-digit among them fails the
            ' whole code.
            If Not IsNumeric(Mid(TempPAN, Temp1, 1)) Then
                FUNCHeckPAN = False
                Exit Function
            End If
        Next

        '5th Character should be first characters of the Name
        If Not UCase(Left(TempName, 1)) = UCase(Mid(TempPAN, 5, 1)) Then
            FUNCHeckPAN = False
            Exit Function
        End If

        'According to Status, we will check 4th Character in Aquisition
        Select Case TempStatus
            Case "01"     'Person
                If Not UCase(Mid(TempPAN, 4, 1)) = "P" Then FUNCHeckPAN = False
            Case "02"     'Hindu Undivided Family
                If Not UCase(Mid(TempPAN, 4, 1)) = "H" Then FUNCHeckPAN = False
            Case "03"     'HUF(Karta)
                If Not UCase(Mid(TempPAN, 4, 1)) = "H" Then FUNCHeckPAN = False
            Case "04"     'Firm
                If Not UCase(Mid(TempPAN, 4, 1)) = "F" Then FUNCHeckPAN = False
            Case "05"     'AOP
                If Not UCase(Mid(TempPAN, 4, 1)) = "F" Then FUNCHeckPAN = False
            Case "06"     'BOI
                If Not UCase(Mid(TempPAN, 4, 1)) = "F" Then FUNCHeckPAN = False
            Case "07"     'Government
                If Not UCase(Mid(TempPAN, 4, 1)) = "A" Then FUNCHeckPAN = False
            Case "08"     'Trust
                If Not UCase(Mid(TempPAN, 4, 1)) = "T" Then FUNCHeckPAN = False
            Case "09"     'Body of Individual
                If Not UCase(Mid(TempPAN, 4, 1)) = "B" Then FUNCHeckPAN = False
            Case "10"     'Trust(Karta)
            Case "11"     'Co-operative Society
                If Not UCase(Mid(TempPAN, 4, 1)) = "S" Then FUNCHeckPAN = False
            Case "12"     'Company
                If Not UCase(Mid(TempPAN, 4, 1)) = "C" Then FUNCHeckPAN = False
            Case "13"     'Public Ltd Limited
                If Not UCase(Mid(TempPAN, 4, 1)) = "C" Then FUNCHeckPAN = False
            Case "15"     'LLB
                If Not UCase(Mid(TempPAN, 4, 1)) = "C" Then FUNCHeckPAN = False
            Case "16"     ' Local Authority
        End Select
    End Function

    ''' <summary>
    ''' The FormBkColor key in the Color section decides the path. If it reads as an empty string,
    ''' built-in defaults are used. Otherwise every key is read and converted to an Integer ARGB
    ''' value, so each must hold a numeric string such as ToArgb produces.
    ''' </summary>
    Public Sub InitColor()
        Dim tbl As New VallavexTable
        Dim strPath As String
        Dim iniF As clsIniFile

        strPath = Application.StartupPath & "\Settings.ini"
        iniF = New clsIniFile
        iniF.INIFileName = strPath
        If iniF.GetValue("Color", "FormBkColor") = "" Then
            FormBkColor = Color.GhostWhite
            lblBkColor = Color.LightSkyBlue
            FormBdrColor = Color.RoyalBlue
            FormTxtColor = Color.Navy
            lblHeadColor = Color.White
            GridSelColor = Color.FromArgb(169, 196, 243)
            MDIBkColor = Color.FromArgb(255, 225, 255)

            ' The table is consulted only to decide whether to insert a DEFAULT row. Nothing is
            ' written back to the INI file, so the defaults are chosen again at every start until
            ' the file gets a value.
            tbl.OpenTable("SELECT * from U_JALRIVIAGeneral where t_type='DEFAULT'", ModMain.CnnSQL)

            If tbl.Rows.Count <= 0 Then
                ' ToArgb returns a signed Integer; Color.White, for example, gives -1. The seven
                ' values fill five text columns and two numeric columns in the order listed.
                ExecuteSQL("INSERT INTO U_JALRIVIAGeneral(T_Type,G_Text1,G_Text2,G_Text3,G_Text4,G_Text5,G_Num1,G_Num2) " & _
                   "values('DEFAULT','" & FormBkColor.ToArgb & "','" & lblBkColor.ToArgb & _
                   "','" & FormBdrColor.ToArgb & "','" & FormTxtColor.ToArgb & "','" & lblHeadColor.ToArgb & _
                   "','" & GridSelColor.ToArgb & "','" & MDIBkColor.ToArgb & "')")
            End If
        Else
            FormBkColor = Color.FromArgb(iniF.GetValue("Color", "FormBkColor"))
            lblBkColor = Color.FromArgb(iniF.GetValue("Color", "lblBkColor"))
            FormBdrColor = Color.FromArgb(iniF.GetValue("Color", "FormBdrColor"))
            lblHeadColor = Color.FromArgb(iniF.GetValue("Color", "lblHeadColor"))
            FormTxtColor = Color.FromArgb(iniF.GetValue("Color", "FormTxtColor"))
            GridSelColor = Color.FromArgb(iniF.GetValue("Color", "GridSelColor"))
            MDIBkColor = Color.FromArgb(iniF.GetValue("Color", "MDIBkColor"))
        End If
        iniF = Nothing
    End Sub
    ''' <summary>
    ''' Sets the form background to a fixed colour and lblBkColor to a fixed light grey, replacing
    ''' what InitColor loaded, so later calls that read lblBkColor use this grey. Form-level labels
    ''' are left alone. Buttons are recoloured unless their BackColor name is "Control", meaning
    ''' they still use the system Control colour. Inside pnl, labels are recoloured but buttons are
    ''' not.
    ''' </summary>
    Public Sub SetForm(ByRef frm As Form, ByRef pnl As Panel)
        Dim ctrl As Control
        Dim btn As Button
        Dim bClr As Color

        'Assign General Colors
        frm.BackColor = Color.FromArgb(224, 243, 221)
        lblBkColor = Color.FromArgb(246, 246, 246)
        pnl.BackColor = lblBkColor

        For Each ctrl In frm.Controls
            If TypeOf ctrl Is Label Then
            ElseIf TypeOf ctrl Is RadioButton Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is CheckBox Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is Button Then
                btn = ctrl
                bClr = ctrl.BackColor
                If bClr.Name <> "Control" Then
                    ctrl.BackColor = lblBkColor
                End If
            End If
        Next
        For Each ctrl In pnl.Controls
            If TypeOf ctrl Is Label Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is RadioButton Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is CheckBox Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is Button Then
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses whatever values lblBkColor and lblHeadColor hold at call time.
    ''' </summary>
    Public Sub SetPanelHead(ByRef lblHead As Label)
        Dim bClr As Color

        lblHead.BackColor = lblBkColor
        lblHead.ForeColor = lblHeadColor
    End Sub

    ''' <summary>
    ''' Each optional argument is a one-letter switch ("P", "B", "L", "R", "C"), and only that exact
    ''' upper-case letter enables its step. Order matters: buttons take the current lblBkColor
    ''' before it is replaced at the end with light green, which is what the panel gets.
    ''' FormTxtColor becomes Black on every call, whatever the switches, and stays Black for later
    ''' callers.
    ''' </summary>
    Public Sub SetPanel(ByRef pnl As Panel, Optional ByVal typePanel As String = "", _
                    Optional ByVal typeButton As String = "", Optional ByVal typeLabel As String = "", Optional ByVal typeRadio As String = "", Optional ByVal typeCheck As String = "")
        Dim ctrl As Control
        Dim btn As Button
        Dim bClr As Color
        If typeButton = "B" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is Button Then
                    btn = ctrl
                    btn.FlatAppearance.BorderColor = FormBdrColor
                    bClr = ctrl.BackColor
                    If bClr.Name <> "Control" Then
                        ctrl.BackColor = lblBkColor
                    End If
                End If
            Next
        End If
        FormTxtColor = Color.Black
        If typeLabel = "L" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is Label Then ctrl.ForeColor = FormTxtColor
            Next
        End If
        If typeRadio = "R" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is RadioButton Then ctrl.ForeColor = FormTxtColor
            Next
        End If
        If typeCheck = "C" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is CheckBox Then ctrl.ForeColor = FormTxtColor
            Next
        End If
        lblBkColor = Color.FromArgb(213, 233, 210)
        If typePanel = "P" Then pnl.BackColor = lblBkColor
    End Sub
    ''' <summary>
    ''' Takes the same switches as SetPanel but changes no shared field, so its colours depend on
    ''' whichever of InitColor, SetForm or SetPanel last wrote them.
    ''' </summary>
    Public Sub SetGroupBox(ByRef pnl As GroupBox, Optional ByVal typePanel As String = "", _
                    Optional ByVal typeButton As String = "", Optional ByVal typeLabel As String = "", Optional ByVal typeRadio As String = "", Optional ByVal typeCheck As String = "")
        Dim ctrl As Control
        Dim btn As Button
        Dim bClr As Color
        If typeButton = "B" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is Button Then
                    btn = ctrl
                    btn.FlatAppearance.BorderColor = FormBdrColor
                    bClr = ctrl.BackColor
                    If bClr.Name <> "Control" Then
                        ctrl.BackColor = lblBkColor
                    End If
                End If
            Next
        End If

        If typeLabel = "L" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is Label Then ctrl.ForeColor = FormTxtColor
            Next
        End If
        If typeRadio = "R" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is RadioButton Then ctrl.ForeColor = FormTxtColor
            Next
        End If
        If typeCheck = "C" Then
            For Each ctrl In pnl.Controls
                If TypeOf ctrl Is CheckBox Then ctrl.ForeColor = FormTxtColor
            Next
        End If
        If typePanel = "P" Then pnl.BackColor = lblBkColor
    End Sub
    ''' <summary>
    ''' lblHead defaults to Nothing, so a caller passing flg True must also supply the label. Both
    ''' panels get identical treatment of their labels, radio buttons, check boxes and buttons.
    ''' </summary>
    Public Sub SetFrameColor(ByRef pnlMain As Panel, ByRef pnl As Panel, Optional ByVal lblHead As Label = Nothing, Optional ByVal flg As Boolean = False)
        Dim ctrl As Control
        Dim btn As Button
        Dim bClr As Color

        'Assign General Colors
        pnlMain.BackColor = FormBkColor
        pnl.BackColor = lblBkColor
        For Each ctrl In pnlMain.Controls
            If TypeOf ctrl Is Label Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is RadioButton Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is CheckBox Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is Button Then
                btn = ctrl
                btn.FlatAppearance.BorderColor = FormBdrColor
                bClr = ctrl.BackColor
                If bClr.Name <> "Control" Then
                    ctrl.BackColor = lblBkColor
                End If
            End If
        Next
        If flg Then
            lblHead.BackColor = lblBkColor
            lblHead.ForeColor = lblHeadColor
        End If
        For Each ctrl In pnl.Controls
            If TypeOf ctrl Is Label Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is RadioButton Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is CheckBox Then
                ctrl.ForeColor = FormTxtColor
            ElseIf TypeOf ctrl Is Button Then
                btn = ctrl
                btn.FlatAppearance.BorderColor = FormBdrColor
                bClr = ctrl.BackColor
                If bClr.Name <> "Control" Then
                    ctrl.BackColor = lblBkColor
                End If
            End If
        Next

    End Sub
    Public Sub MDIColor()
    End Sub

    ''' <summary>
    ''' flag1 draws a 2-pixel border inset by 1 inside mainpnl, so e must come from mainpnl's own
    ''' Paint event. It also moves the footer 2 pixels in from the left edge. Example: a mainpnl of
    ''' 400x300 with a 40-high pnl and both flags True gives Left 2, Width 396, Top 258 and an
    ''' outline at (0, 257, 397, 40).
    ''' </summary>
    Public Sub SetFrame(ByRef mainpnl As Panel, ByRef pnl As Panel, ByRef e As System.Windows.Forms.PaintEventArgs, _
                        Optional ByVal flag1 As Boolean = True, Optional ByVal flag2 As Boolean = True)
        Dim rectTemp As Rectangle
        Dim penTemp As Pen = New Pen(FormBdrColor, 2)
        Dim x, y As Integer

        If flag1 = True Then
            rectTemp = New Rectangle(1, 1, mainpnl.Width - 2, mainpnl.Height - 2)
            e.Graphics.DrawRectangle(penTemp, rectTemp)
        End If

        If flag1 = True Then
            x = 2 : y = 4
        Else
            x = 0 : y = 2
        End If

        If flag2 = True Then
            pnl.Left = x
            pnl.Width = mainpnl.Width - y
            pnl.Top = mainpnl.Height - pnl.Height - 2
            rectTemp = New Rectangle(0, pnl.Top - 1, pnl.Width + 1, pnl.Height)
            e.Graphics.DrawRectangle(penTemp, rectTemp)
        End If
    End Sub
    ''' <summary>
    ''' Lays lbl out as a 23-pixel strip at (2, 2) and draws a 2-pixel rule just under it at y = 26.
    ''' Example: a pnlMain 500 wide gives a label 496 wide and a line from (0, 26) to (498, 26).
    ''' </summary>
    Public Sub DrawLn(ByRef pnlMain As Panel, ByRef lbl As Label, ByRef e As System.Windows.Forms.PaintEventArgs)
        Dim penTemp As Pen = New Pen(FormBdrColor, 2)
        lbl.Left = 2
        lbl.Top = 2
        lbl.Width = pnlMain.Width - 4
        lbl.Height = 23
        e.Graphics.DrawLine(penTemp, 0, lbl.Height + 3, lbl.Width + 2, lbl.Height + 3)

    End Sub
End Module
