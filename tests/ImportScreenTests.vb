''' <summary>
''' Opens the import screen for each of the four import types and checks which fields, labels and
''' options its loading shows or sets. It then checks that each of the three browse buttons fills
''' its own path field from the reply given to the file dialog, and that the day book options rename
''' the day book label.
''' </summary>
Public Class ImportScreenTests

    ''' <summary>
    ''' The ledger path field shows only for 01 and 02, and Opt1 only for 02 and 04. Button3 shows
    ''' and Opt5 starts checked only for 03, and Opt2 starts checked only for 04.
    ''' </summary>
    <Theory>
    <InlineData("01", "Import Data (Busy Excel Files)", "List of Accounts", True, False)>
    <InlineData("02", "Import Data (FarVision Excel)", "Ledger With Groups", True, True)>
    <InlineData("03", "Import Data (JALRIVIA Excel Files)", "Ledger With Groups", False, False)>
    <InlineData("04", "Import Data (WingsERP Excel Files)", "Ledger With Groups", False, True)>
    Public Sub LoadShowsTheFieldsOfTheImportType(impType As String, title As String, masterLabel As String, groupPath As Boolean, opt1 As Boolean)
        Dim frm = Screen.Open(impType)
        Try
            Assert.Equal(title, Member(frm, "L5").Text)
            Assert.Equal(masterLabel, Member(frm, "L2").Text)
            Assert.True(Member(frm, "TxtMaster").Visible)
            Assert.True(Member(frm, "TxtPath1").Visible)
            Assert.Equal(groupPath, Member(frm, "TxtPath").Visible)
            Assert.Equal(opt1, Member(frm, "Opt1").Visible)
            Assert.Equal(impType = "03", Member(frm, "Button3").Visible)
            Assert.Equal(impType = "03", Member(frm, "Opt5").Checked)
            Assert.Equal(impType = "04", Member(frm, "Opt2").Checked)
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BrowseButtonsFillTheirFieldsAndOptionsNameTheDayBook()
        Dim frm = Screen.Open("01")
        Try
            Dim Folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "SelviNoBrowse")).FullName
            For Each Pair In {({"cmdBrowse2", "TxtMaster"}), ({"cmdBrowse", "TxtPath"}), ({"cmdBrowse1", "TxtPath1"})}
                Dim Picked = IO.Path.Combine(Folder, Pair(1) & ".xls")
                ' Each picked file is written empty so that the reply names a file that exists.
                IO.File.WriteAllText(Picked, "")
                ' Reply queues the path that the file dialog will return.
                Reply(Picked)
                Member(frm, Pair(0)).PerformClick()
                Assert.Equal(Picked, Member(frm, Pair(1)).Text)
            Next
            ' Each option sets the day book label to its file kind: Opt4 gives csv, Opt6 gives pdf
            ' and Opt5 gives xls.
            Member(frm, "Opt4").Checked = True
            Assert.Equal("DayBook (.csv)", Member(frm, "Label1").Text)
            Member(frm, "Opt6").Checked = True
            Assert.Equal("DayBook (.pdf)", Member(frm, "Label1").Text)
            Member(frm, "Opt5").Checked = True
            Assert.Equal("DayBook (.xls)", Member(frm, "Label1").Text)
        Finally
            frm.Dispose()
        End Try
    End Sub
End Class
