Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancel first runs the closing-balance update and Delete_LicCode, but only while cmdBrowse2
    ''' is hidden and FUpdt is 0. End then stops the whole application, not only this form.
    ''' </summary>
    Private Sub CmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles CmdCancel.Click

        If Not cmdBrowse2.Visible And FUpdt = 0 Then
            MsgBox("Please have Patience, Process of [Update Closing Balances will start now] then back ...", , )
            Update_ClosingBalance()
            Delete_LicCode()
        End If
        End
    End Sub
    ''' <summary>
    ''' Maps the two-character GLImpType code to the import type FImpTy. Any other code shows a
    ''' message with GLLicCode and ends the application. The branches below then show or hide browse
    ''' boxes, picture buttons and option buttons, so only the inputs for that import type are
    ''' offered.
    ''' </summary>
    Private Sub FrmImportMaster_Ledger_Day_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If GLImpType = "01" Then
            FImpTy = "BUSYXLS"
        ElseIf GLImpType = "02" Then
            FImpTy = "FARV"
        ElseIf GLImpType = "03" Then
            FImpTy = "MDAXLS"
        ElseIf GLImpType = "04" Then
            FImpTy = "WINGS_ERP"
        Else
            MsgBox("Wrong Code - " & GLLicCode, MsgBoxStyle.Information, "Error")
            End
        End If

        GLAWhere = "IMPORTDATA"

        DGV4.Visible = False
        If FImpTy = "T" Then
            Label2.Visible = True
            TxtPath2.Visible = True
            cmdBrowse3.Visible = True

            Pic4.Visible = False
            Button3.Visible = False
            Button4.Visible = False
            Opt1.Visible = False
            Opt2.Visible = False

        ElseIf FImpTy = "FARV" Then
            L5.Text = "Import Data (FarVision Excel)"

            L2.Text = "Ledger With Groups"
            L1.Text = "Ledger only with Accounts"

            Label2.Visible = False
            TxtPath2.Visible = False
            cmdBrowse3.Visible = False

            Pic4.Visible = False
            PB4.Visible = False
            Button1.Visible = False
            Pic1.Visible = False
            Pic2.Visible = False
            Pic3.Visible = False

            Button3.Visible = False
            Button4.Visible = False
            Button1.Visible = False
            ' The closing-balance button is moved to the top-left corner; the other types below do
            ' the same.
            CmdCloseBalance.Location = New Point(11, 10)
            Opt1.Visible = True
            Opt2.Visible = True
            ' Opt1 is the default here. The last branch checks Opt2 instead.
            Opt1.Checked = True

        ElseIf FImpTy = "MDAXLS" Then
            L5.Text = "Import Data (JALRIVIA Excel Files)"

            L2.Text = "Ledger With Groups"
            L1.Visible = False
            TxtPath.Visible = False
            cmdBrowse.Visible = False
            Pic2.Visible = False
            Label2.Visible = False
            TxtPath2.Visible = False
            cmdBrowse3.Visible = False
            Pic4.Visible = False
            PB4.Visible = False
            Button1.Visible = False
            Pic1.Visible = False
            Pic2.Visible = False
            Pic3.Visible = False

            Button3.Visible = True
            Button4.Visible = True
            Button1.Visible = False
            CmdCloseBalance.Location = New Point(11, 10)

            ' Checking Opt5 raises its CheckedChanged event when it was not already checked, which
            ' sets Label1 to the .xls day book caption.
            Opt5.Checked = True

            Opt1.Visible = False
            Opt2.Visible = False
            Opt3.Visible = False
            GroupBox1.Visible = True

        ElseIf FImpTy = "BUSYXLS" Then
            L5.Text = "Import Data (Busy Excel Files)"


            L2.Text = "List of Accounts"
            L1.Text = "List of Accounts Group"
            L1.Visible = True
            TxtPath.Visible = True
            cmdBrowse.Visible = True
            Pic2.Visible = False
            Label2.Visible = False
            TxtPath2.Visible = False
            cmdBrowse3.Visible = False
            Pic4.Visible = False
            PB4.Visible = False
            Button1.Visible = False
            Pic2.Visible = False
            Button3.Visible = False
            Button4.Visible = False
            Button1.Visible = False
            CmdCloseBalance.Location = New Point(11, 10)
            Opt1.Visible = False
            Opt2.Visible = False
            Opt3.Visible = False

        ElseIf FImpTy = "CATPRO" Or FImpTy = "WINGS_ERP" Then

            L5.Text = "Import Data (CATPRO Excel Files)"
            L2.Text = "Ledger With Groups"

            ' Both types share this layout; the second only changes the heading text.
            If FImpTy = "WINGS_ERP" Then
                L5.Text = "Import Data (WingsERP Excel Files)"
                L2.Text = "Ledger With Groups"
            End If

            L1.Visible = False
            TxtPath.Visible = False
            cmdBrowse.Visible = False
            Pic2.Visible = False
            Label2.Visible = False
            TxtPath2.Visible = False
            cmdBrowse3.Visible = False
            Pic4.Visible = False
            PB4.Visible = False
            Button1.Visible = False
            Pic2.Visible = False

            Button3.Visible = False
            Button4.Visible = False
            Button1.Visible = False
            CmdCloseBalance.Location = New Point(11, 10)
            Opt1.Visible = True
            Opt2.Visible = True
            Opt3.Visible = False
            Opt2.Checked = True
        End If
    End Sub

    Private Sub cmdBrowse3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse3.Click
        If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TxtPath2.Text = OFD.FileName
        End If
    End Sub

    ''' <summary>
    ''' One handler serves three browse buttons. sender decides which path box receives the chosen
    ''' file, and a cancelled dialog leaves every path unchanged.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse2.Click, cmdBrowse.Click, cmdBrowse1.Click
        If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If sender Is cmdBrowse2 Then TxtMaster.Text = OFD.FileName
            If sender Is cmdBrowse Then TxtPath.Text = OFD.FileName
            If sender Is cmdBrowse1 Then TxtPath1.Text = OFD.FileName
        End If
    End Sub

    ''' <summary>
    ''' Fills MAACCT22 with typed account groups, but only when this company has no rows there yet.
    ''' Groups in Maacct2 are picked by name pattern, inserted with a type and their POS, and
    ''' SetSettingWithSubGrps then adds their descendant groups under the same type. A name matching
    ''' several patterns gets one row per type; for example, "Sales Expenses" matches both %Expense%
    ''' and %Sale% and is stored as PNL and as Sales.
    ''' </summary>
    Sub SetAcSettings()
        'SET LOAN A/C
        Dim RSt1 As New VallavexTable
        Dim RSt2 As New VallavexTable
        Dim I, J, K, L, M, N, O, P, Q, R As Integer
        RSt1.OpenTable("Select * From Maacct22 Where Code='" & GlCode & "'", CnnSQL)

        If RSt1.Rows.Count = 0 Then
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Unsecured Loan%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                ' Each match is inserted first, then its sub-groups are added under the same type.
                For I = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(I)("Name")) & "','LOAN'," & RSt2.Rows(I)("POS").ToString & ")")
                    SetSettingWithSubGrps("LOAN", RSt2.Rows(I)("Name").ToString)
                Next
            End If

            'SET CASH A/C
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and (Name='Cash' or Name='Cash-in-hand') and  Name NOT LIKE  ('%Bank%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For J = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(J)("Name")) & "','Cash'," & RSt2.Rows(J)("POS").ToString & ")")
                    SetSettingWithSubGrps("Cash", RSt2.Rows(J)("Name").ToString)
                Next
            End If

            'SET Fixed Assets A/C
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Fixed Assets%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For K = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(K)("Name")) & "','FASSET'," & RSt2.Rows(K)("POS").ToString & ")")
                    SetSettingWithSubGrps("FASSET", RSt2.Rows(K)("Name").ToString)
                Next
            End If

            'SET Sundry Debtors A/C
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Sundry Debtor%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For L = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(L)("Name")) & "','Sundry Debtors'," & RSt2.Rows(L)("POS").ToString & ")")
                    SetSettingWithSubGrps("Sundry Debtors", RSt2.Rows(L)("Name").ToString)
                Next
            End If

            'SET Sundry Creditors A/C
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Sundry Creditor%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For M = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(M)("Name")) & "','Sundry Creditors'," & RSt2.Rows(M)("POS").ToString & ")")
                    SetSettingWithSubGrps("Sundry Creditors", RSt2.Rows(M)("Name").ToString)
                Next
            End If

            'SET BANKAC A/C
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Bank%') and  Name NOT LIKE  ('%Cash%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For N = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(N)("Name")) & "','Bank Accounts'," & RSt2.Rows(N)("POS").ToString & ")")
                    SetSettingWithSubGrps("Bank Accounts", RSt2.Rows(N)("Name").ToString)
                Next
            End If

            'SET PNL A/C
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Expense%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For O = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(O)("Name")) & "','PNL'," & RSt2.Rows(O)("POS").ToString & ")")
                    SetSettingWithSubGrps("PNL", RSt2.Rows(O)("Name").ToString)
                Next
            End If

            ' Groups with Income anywhere in the name are typed PNLINC.
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name Like ('%Income%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For P = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(P)("Name")) & "','PNLINC'," & RSt2.Rows(P)("POS").ToString & ")")
                    SetSettingWithSubGrps("PNLINC", RSt2.Rows(P)("Name").ToString)
                Next
            End If

            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name like ('%Purchase%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For Q = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(Q)("Name")) & "','Purchase'," & RSt2.Rows(Q)("POS").ToString & ")")
                    SetSettingWithSubGrps("Purchase", RSt2.Rows(Q)("Name").ToString)
                Next
            End If

            ' Like patterns match anywhere in the name, so %Sale% also picks up names such as
            ' "Wholesale Stock".
            RSt2.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Name  Like ('%Sale%')", CnnSQL)
            If RSt2.Rows.Count > 0 Then
                For R = 0 To RSt2.Rows.Count - 1
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(RSt2.Rows(R)("Name")) & "','Sales'," & RSt2.Rows(R)("POS").ToString & ")")
                    SetSettingWithSubGrps("Sales", RSt2.Rows(R)("Name").ToString)
                Next
            End If

            ' Adds a fixed working-day row, the only insert here without a POS.
            ExecuteSQL("INSERT INTO MAACCT22(code,name,type) values('" & GlCode & "','Sunday','WHDAY')")

        End If
        ' Runs even when MAACCT22 already had rows. It copies each group's current POS from
        ' Maacct2 by name, so positions stay aligned after groups are re-imported with new
        ' positions.
        ExecuteSQL("Update maacct22  set  maacct22.POS = maacct2.pos  FROM maacct2 WHERE maacct2.name  = maacct22.name  AND  maacct2.Code ='" & GlCode & "'  AND maacct22.Code ='" & GlCode & "'", CnnSQL)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Help files are opened from the program folder with the application the shell associates
        ' with them; a missing file makes Process.Start raise an error.
        System.Diagnostics.Process.Start(Application.StartupPath & "\JalriviaAudit.pdf")
    End Sub

    ''' <summary>
    ''' The sample image shown depends on the import type.
    ''' </summary>
    Private Sub Pic1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic1.Click
        If FImpTy = "BUSYXLS" Then
            System.Diagnostics.Process.Start(Application.StartupPath & "\BuzyMaster.jpg")
        Else
            System.Diagnostics.Process.Start(Application.StartupPath & "\Master.jpg")
        End If
    End Sub

    Private Sub Pic2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic2.Click
        System.Diagnostics.Process.Start(Application.StartupPath & "\Trial.jpg")
    End Sub

    Private Sub Pic3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic3.Click
        If FImpTy = "BUSYXLS" Then
            System.Diagnostics.Process.Start(Application.StartupPath & "\BuzyDayBook.jpg")
        Else
            System.Diagnostics.Process.Start(Application.StartupPath & "\DBook.jpg")
        End If
    End Sub

    Private Sub Pic4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic4.Click
        System.Diagnostics.Process.Start(Application.StartupPath & "\VType.jpg")
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    ''' <summary>
    ''' Resets DGV1 to the work queue used when collecting sub-groups. Its columns hold name, type
    ''' (under the Grp heading) and POS.
    ''' </summary>
    Sub SetDGV1()
        DGV1.Rows.Clear()
        DGV1.Columns.Clear()
        DGV1.Columns.Add("Blk1", "Name")
        DGV1.Columns.Add("Blk2", "Grp")
        DGV1.Columns.Add("Blk3", "POS")
        DGV1.Columns(0).Width = 100
        DGV1.Columns(1).Width = 100
        DGV1.Columns(2).Width = 100
    End Sub

    ''' <summary>
    ''' Resets DGV2 to the list of collected groups, which is written to MAACCT22 at the end of the
    ''' sub-group walk.
    ''' </summary>
    Sub SetDGV2()
        DGV2.Rows.Clear()
        DGV2.Columns.Clear()
        DGV2.Columns.Add("Blk1", "Name")
        DGV2.Columns.Add("Blk2", "Type")
        DGV2.Columns.Add("Blk3", "POS")
    End Sub

    ''' <summary>
    ''' Starts the walk for one typed group. Its direct children in Maacct2 (Parent = Grp) seed the
    ''' DGV1 queue, and Sub1_SetSettingWithSubGrps expands them level by level. Both grids are
    ''' cleared first, so each call covers one group, and a group with no children adds nothing.
    ''' </summary>
    Sub SetSettingWithSubGrps(Ty As String, Grp As String)
        Dim I As Integer
        Dim Arr(2) As String
        Call SetDGV1()
        Call SetDGV2()
        Dim RSt1 As New VallavexTable
        With RSt1
            RSt1.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Parent='" & SqlText(Grp) & "'", CnnSQL)
            If RSt1.Rows.Count > 0 Then
                For I = 0 To RSt1.Rows.Count - 1
                    Arr(0) = RSt1.Rows(I)("Name").ToString
                    Arr(1) = Ty
                    Arr(2) = RSt1.Rows(I)("POS").ToString
                    Me.DGV1.Rows.Add(Arr)
                Next

                ' LPos is the form-level start index for the queue scan and must be 0 before the
                ' first pass.
                LPos = 0
                Sub1_SetSettingWithSubGrps(Ty, Grp)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Expands the DGV1 queue breadth-first. For the first named row from LPos onward, its children
    ''' are appended, the row moves to DGV2 and is removed from DGV1, and the scan restarts because
    ''' removal shifts later rows up. Example: a queue of A and B, where A has child C, becomes B,
    ''' C, then C, then holds no named rows.
    ''' </summary>
    Sub Sub1_SetSettingWithSubGrps(Ty As String, Grp As String)
        Dim I As Integer
        Dim RSt1 As New VallavexTable
        Dim Arr(2) As String
againTaxGr:
        For I = LPos To DGV1.Rows.Count - 1
            If Me.DGV1.Item(0, I).Value & "" <> "" Then


                ' Each query uses the queued row's name as the Parent value, so the walk follows
                ' Parent links down any number of levels.
                RSt1.OpenTable("Select * from Maacct2 Where Code='" & GlCode & "' and Parent='" & SqlText(Me.DGV1.Item(0, I).Value) & "'", CnnSQL)
                If RSt1.Rows.Count > 0 Then
                    For K As Integer = 0 To RSt1.Rows.Count - 1
                        Arr(0) = RSt1.Rows(K)("Name").ToString
                        Arr(1) = Ty
                        Arr(2) = RSt1.Rows(K)("POS").ToString
                        Me.DGV1.Rows.Add(Arr)
                    Next
                End If

                Arr(0) = Me.DGV1.Item(0, I).Value
                Arr(1) = Ty
                Arr(2) = Me.DGV1.Item(1, I).Value
                Me.DGV2.Rows.Add(Arr)
                Me.DGV1.Rows.RemoveAt(I)
                GoTo againTaxGr
            End If

        Next

        ' When exactly one row remains at or after LPos, the collected DGV2 rows are inserted into
        ' MAACCT22. Otherwise LPos moves one row further and the method calls itself to scan
        ' again.
        If LPos = Me.DGV1.Rows.Count - 1 Then
            For J As Integer = 0 To Me.DGV2.Rows.Count - 1
                If Me.DGV2.Item(0, J).Value & "" <> "" Then
                    ExecuteSQL("INSERT INTO MAACCT22(code,name,type,POS) values('" & GlCode & "','" & SqlText(Me.DGV2.Item(0, J).Value) & "','" & SqlText(Me.DGV2.Item(1, J).Value) & "'," & Val(Me.DGV2.Item(2, J).Value & "") & ")")
                End If
            Next
        Else
            LPos = LPos + 1
            Sub1_SetSettingWithSubGrps(Ty, "11")
        End If

    End Sub

    ''' <summary>
    ''' Recomputes closing balances on demand, the same step Cancel runs before exiting.
    ''' </summary>
    Private Sub CmdCloseBalance_Click(sender As System.Object, e As System.EventArgs) Handles CmdCloseBalance.Click
        Update_ClosingBalance()
    End Sub

    ''' <summary>
    ''' Builds the date-wise cash and bank data, then confirms with a message.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Create_DateWiseCashBankAc()
        MsgBox("Done...")
    End Sub

    ''' <summary>
    ''' Deletes any earlier copy, copies the template workbook from the Reports folder into the
    ''' program folder and opens the copy, so edits go to the copy rather than the template.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim MyDir As New FileIO.FileSystem
        If FileIO.FileSystem.FileExists(Application.StartupPath & "\Ledger_Group.xls") Then
            FileIO.FileSystem.DeleteFile(Application.StartupPath & "\Ledger_Group.xls")
        End If
        FileSystem.FileCopy((Application.StartupPath & "\Reports\Ledger_Group.xls"), Application.StartupPath & "\Ledger_Group.xls")
        System.Diagnostics.Process.Start(Application.StartupPath & "\Ledger_Group.xls")

    End Sub

    ''' <summary>
    ''' Repeats the same copy-and-open steps for the day book template.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim MyDir As New FileIO.FileSystem
        If FileIO.FileSystem.FileExists(Application.StartupPath & "\DayBook.xls") Then
            FileIO.FileSystem.DeleteFile(Application.StartupPath & "\DayBook.xls")
        End If
        FileSystem.FileCopy((Application.StartupPath & "\Reports\DayBook.xls"), Application.StartupPath & "\DayBook.xls")

        System.Diagnostics.Process.Start(Application.StartupPath & "\DayBook.xls")

    End Sub

    ''' <summary>
    ''' Disposes this form and shows the default instance of FrmDiffAccSoft.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Me.Dispose()
        FrmDiffAccSoft.Show()
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Opt6.CheckedChanged
        If Opt6.Checked = True Then
            Label1.Text = "DayBook (.pdf)"
        End If
    End Sub

    ''' <summary>
    ''' One handler for both options: the checked one sets the day book file type shown in Label1.
    ''' </summary>
    Private Sub Opt4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Opt4.CheckedChanged, Opt5.CheckedChanged
        If Opt4.Checked = True Then Label1.Text = "DayBook (.csv)"
        If Opt5.Checked = True Then Label1.Text = "DayBook (.xls)"
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs)
    End Sub

End Class
