''' <summary>
''' The Vallavex helpers: the account tree kept in a VallavexTable (keys "R.0.1": the parent's key,
''' a dot and the zero-based position; A_Order one-based), the grid, the schedules and the Tally
''' master import of VallavexImport.
''' </summary>
Public Class VallavexTests

    ''' <summary>An account tree of type Assets, as added in this session: a row per key (named by its
    ''' key, a group when it has children) and the TreeView the screen shows of it, root "R".</summary>
    Private Shared Function Accounts(ByRef root As TreeNode, ParamArray keys() As String) As VallavexTable
        ' Column order matters: Rows.Add fills A_Type, A_Key, A_pKey, A_Name, A_Focus, then A_Id,
        ' A_Order, A_Group. Keys must list each parent before its children, because the node
        ' lookup below needs the parent already added.
        Dim Table As New VallavexTable
        For Each C In {"A_Type", "A_Key", "A_pKey", "A_Name", "A_Focus"}
            Table.Columns.Add(C)
        Next
        For Each C In {"A_Id", "A_Order", "A_Group"}
            Table.Columns.Add(C, GetType(Double))
        Next
        Dim View As New TreeView
        root = View.Nodes.Add("R", "R")
        Dim Nodes As New Dictionary(Of String, TreeNode) From {{"R", root}}
        For I = 0 To keys.Length - 1
            ' The parent key is everything before the last dot. For example, "R.2.0" gives "R.2",
            ' and a top-level "R.1" gives "R".
            Dim Parent = keys(I).Substring(0, keys(I).LastIndexOf("."c))
            Nodes(keys(I)) = Nodes(Parent).Nodes.Add(keys(I), keys(I))
            ' The trailing dot in the prefix keeps "R.1" from counting "R.10" as a child. Only
            ' real descendants make a row a group.
            Dim Group = If(keys.Any(Function(k) k.StartsWith(keys(I) & ".")), 1, 0)
            ' A_Id is the one-based position in the list. A_Order is the last key segment plus
            ' one: "R.2.0" takes Substring(4) = "0", giving order 1.
            Table.Rows.Add("Assets", keys(I), Parent, keys(I), "", I + 1, Val(keys(I).Substring(Parent.Length + 1)) + 1, Group)
        Next
        Return Table
    End Function

    ''' <summary>Each row as "name=key/parent key/order", in key order.</summary>
    Private Shared Function Keys(ByVal table As DataTable) As String()
        ' The sort is by key text, so "R.10" comes before "R.2". The expected arrays in the tests
        ' are written in that order.
        Return table.Select("", "A_Key").Select(Function(r) CStr(r("A_Name") & "=" & r("A_Key") & "/" & r("A_pKey") & "/" & r("A_Order"))).ToArray()
    End Function

    <Fact>
    Public Sub IndentMovesTheLaterSiblingsUpIntoTheFreedKeys()
        Dim Root As TreeNode = Nothing
        Dim Table = Accounts(Root, "R.0", "R.1", "R.2", "R.2.0", "R.3")
        ' R.1 is indented under its earlier sibling R.0, where it becomes R.0.0. R.2 moves up into
        ' the freed key R.1 and takes its child R.2.0 along as R.1.0, and R.3 becomes R.2.
        Table.Shift(Root.Nodes("R.1"), VallavexTable.rShift.Right, "Assets")
        Assert.Equal({"R.0=R.0/R/1", "R.1=R.0.0/R.0/1", "R.2=R.1/R/2", "R.2.0=R.1.0/R.1/1", "R.3=R.2/R/3"}, Keys(Table))
    End Sub

    <Fact>
    Public Sub OutdentAmongTenOrMoreSiblingsMovesOnlyTheNodeAndTheLaterSiblings()
        Dim Root As TreeNode = Nothing
        Dim Tree As New List(Of String)
        ' Eleven top-level keys and eleven children of R.0 give two-digit positions. This checks
        ' that work on R.0.1 does not also catch R.0.10 through the shared prefix.
        For I = 0 To 10
            Tree.Add("R." & I)
        Next
        For I = 0 To 10
            Tree.Add("R.0." & I)
        Next
        Dim Table = Accounts(Root, Tree.ToArray())
        ' R.0.1 is outdented to the top level.
        Table.Shift(Root.Nodes("R.0").Nodes("R.0.1"), VallavexTable.rShift.Left, "Assets")
        Dim Moved = Keys(Table)
        ' The node lands just after its old parent; the parent's later siblings move one down.
        Assert.Contains("R.0.1=R.1/R/2", Moved)
        ' R.0.10 keeps its key and its order of 11, so the siblings left under R.0 are not
        ' renumbered.
        Assert.Contains("R.0.10=R.0.10/R.0/11", Moved)
        ' R.1 moves one place down to R.2 with order 3, making room at R.1 for the outdented node.
        Assert.Contains("R.1=R.2/R/3", Moved)
        Assert.Contains("R.9=R.10/R/11", Moved)
        Assert.Contains("R.10=R.11/R/12", Moved)
        ' Every row's new key is compared for distinctness: no two rows may end up sharing a key
        ' after the move.
        Assert.Equal(Moved.Length, Moved.Select(Function(k) k.Split("="c)(1).Split("/"c)(0)).Distinct().Count())
    End Sub

    <Fact>
    Public Sub DeletingRowsAddedInThisSessionRemovesEveryMatch()
        ' Ledger lines of two accounts; those of account 5 go.
        Dim Ledger As New VallavexTable
        Ledger.Columns.Add("Id", GetType(Double))
        Ledger.Columns.Add("T_Type")
        Ledger.Columns.Add("L_AccId", GetType(Double))
        Ledger.Columns.Add("L_Id", GetType(Double))
        Ledger.Rows.Add(1, "Assets", 5, 1)
        Ledger.Rows.Add(2, "Assets", 5, 2)
        Ledger.Rows.Add(3, "Assets", 6, 1)
        ' Both ledger lines of account 5 and type Assets must go, not just the first match, which
        ' leaves only account 6.
        Ledger.DeleteRows(5, "Assets")
        Assert.Equal({6.0}, Ledger.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("L_AccId"))))

        ' A group with its two accounts; the next sibling takes the group's key.
        Dim Root As TreeNode = Nothing
        Dim Table = Accounts(Root, "R.0", "R.0.0", "R.0.1", "R.1")
        ' Deleting group R.0 removes it together with its children R.0.0 and R.0.1. R.1 then
        ' slides into key R.0 with order 1.
        Table.DeleteNode("R.0", "Assets")
        Assert.Equal({"R.1=R.0/R/1"}, Keys(Table))

        ' Only the rows of that name go.
        Table = Accounts(Root, "R.0", "R.1", "R.2")
        ' Accounts names every row after its key, so the name "R.1" matches exactly one row. R.2
        ' then takes key R.1.
        Table.DeleteNode_2("R.1", "Assets", "R.1")
        Assert.Equal({"R.0=R.0/R/1", "R.2=R.1/R/2"}, Keys(Table))
    End Sub

    <Fact>
    Public Sub GridWithReadOnlyColumnsHasItsRowsAndLocksTheListedColumns()
        Dim Grid As New DataGridView
        ' The grid is built with 3 columns and 4 rows, and only column index 1 is listed as
        ' read-only.
        Dim Wrapper As New VallavexGrid(Grid, 3, 4, {1})
        Assert.Equal(4, Grid.RowCount)
        Assert.Equal({False, True, False}, Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.ReadOnly))
    End Sub

    <Fact>
    Public Sub ScheduleOfAGivenTableShowsASubScheduleWhoseAccountsNetToNil()
        Company.Prepare()
        ' The tables are created only when absent, and rows are cleared before insert, so a rerun
        ' starts from the same data.
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='M_Vertical_Form' and xtype='U') CREATE TABLE M_Vertical_Form ([v_id] [float] NULL, [v_type] [nvarchar] (10) NULL, [v_name] [nvarchar] (50) NULL, [v_TempCode] [nvarchar] (10) NULL)")
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='U_AccountCopy' and xtype='U') CREATE TABLE U_AccountCopy ([Id] [float] NULL, [A_Id] [float] NULL, [code] [nvarchar] (20) NULL, [T_Type] [nvarchar] (20) NULL, [A_Type] [nvarchar] (20) NULL, [A_Name] [nvarchar] (100) NULL, [A_Key] [nvarchar] (100) NULL, [A_pKey] [nvarchar] (100) NULL, [A_TempCode] [nvarchar] (10) NULL, [A_Bal] [float] NULL, [A_pBal] [float] NULL, [A_Deb] [bit] NULL, [A_Group] [bit] NULL, [A_Format] [bit] NULL, [A_Temp2] [nvarchar] (20) NULL, [A_Exp] [bit] NULL, [A_Psno] [float] NULL)")
        ExecuteSQL("DELETE FROM M_Vertical_Form")
        ExecuteSQL("DELETE FROM U_AccountCopy WHERE code='T01'")
        ' The balance sheet's heads: Capital has no schedule code.
        ExecuteSQL("INSERT INTO M_Vertical_Form VALUES (1,'BAL1','Capital',NULL)")
        ExecuteSQL("INSERT INTO M_Vertical_Form VALUES (2,'BAL1','Sundry Debtors','SD')")
        ' Sundry Debtors > Debtors North > a debit and a credit of 100.
        For Each Row In {"1,1,'Sundry Debtors','R.0','R','SD',0,1,1", "2,2,'Debtors North','R.0.0','R.0','',0,1,2", "3,3,'Ravi','R.0.0.0','R.0.0','',1,0,3", "4,4,'Mohan','R.0.0.1','R.0.0','',0,0,4"}
            Dim F = Split(Row, ",")
            ' The fields are Id, A_Id, name, key, parent key, template code, A_Deb, A_Group and
            ' A_Psno. Non-group rows get an A_Bal of 100 and groups get 0, so Ravi (debit) and
            ' Mohan (credit) cancel to nil.
            ExecuteSQL("INSERT INTO U_AccountCopy (Id,A_Id,code,T_Type,A_Type,A_Name,A_Key,A_pKey,A_TempCode,A_Bal,A_pBal,A_Deb,A_Group,A_Format,A_Exp,A_Psno) VALUES (" & F(0) & "," & F(1) & ",'T01','ACCOUNT','Assets'," & F(2) & "," & F(3) & "," & F(4) & "," & F(5) & "," & IIf(F(7) = "0", 100, 0) & ",0," & F(6) & "," & F(7) & ",0,0," & F(8) & ")")
        Next
        Dim Schedules As New VallavexTable
        ' count is set to 1 before the fill, and the single sub-schedule is expected to be
        ' numbered S-1.
        count = 1
        Call New VallavexSchedule().Fill_Schedule(Schedules, "", "", "U_AccountCopy")
        ' Capital has no template code, so it yields no schedule. Only Debtors North, whose
        ' accounts net to nil, is listed.
        Assert.Equal({"Debtors North|S-1"}, Schedules.Rows.Cast(Of DataRow)().Select(Function(r) r("A_Name") & "|" & r("S_Num")))
    End Sub

    <Fact>
    Public Sub TallyMasterXmlThatFailsToParseIsCorrectedAndEveryLedgerWithoutAGroupGoesUnderExtras()
        Company.Prepare()
        ExecuteSQL("IF NOT EXISTS (SELECT * from sysobjects where name='U_Tally' and xtype='U') CREATE TABLE U_Tally ([code] [nvarchar] (20) NULL, [ID1] [float] NULL, [Id2] [float] NULL, [ID3] [float] NULL, [T_Type] [nvarchar] (20) NULL, [T_Name] [nvarchar] (100) NULL, [T_name_type] [float] NULL, [T_prebal_dr] [float] NULL, [T_prebal_cr] [float] NULL, [T_bal_dr] [float] NULL, [T_bal_cr] [float] NULL)")
        ExecuteSQL("DELETE FROM U_Tally WHERE code='T01'")
        ' A bare "&" in a mailing name, and a blank line.
        Dim Masters = IO.Path.Combine(IO.Path.GetTempPath(), "VxMasters.xml")
        IO.File.WriteAllText(Masters, "<ENVELOPE>
 <BODY>
  <IMPORTDATA>
   <REQUESTDATA>

    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <LEDGER NAME=""Ravi &amp; Co"" RESERVEDNAME="""">
      <MAILINGNAME.LIST TYPE=""String"">
       <MAILINGNAME>Ravi & Co</MAILINGNAME>
      </MAILINGNAME.LIST>
      <PARENT>Sundry Debtors</PARENT>
      <OPENINGBALANCE>-5000.00</OPENINGBALANCE>
     </LEDGER>
    </TALLYMESSAGE>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <LEDGER NAME=""Rent"" RESERVEDNAME="""">
      <PARENT>Indirect Expenses</PARENT>
      <OPENINGBALANCE>1200.00</OPENINGBALANCE>
     </LEDGER>
    </TALLYMESSAGE>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <LEDGER NAME=""Profit &amp; Loss A/c"" RESERVEDNAME="""">
      <PARENT/>
     </LEDGER>
    </TALLYMESSAGE>
    <TALLYMESSAGE xmlns:UDF=""TallyUDF"">
     <LEDGER NAME=""Suspense A/c"" RESERVEDNAME="""">
      <PARENT/>
     </LEDGER>
    </TALLYMESSAGE>
   </REQUESTDATA>
  </IMPORTDATA>
 </BODY>
</ENVELOPE>")
        Dim Trial = IO.Path.Combine(IO.Path.GetTempPath(), "VxTrial.xml")
        ' Each "name|debit|credit" entry becomes a DSPACCNAME/DSPACCINFO pair holding closing
        ' debit and credit amounts. An empty field leaves that amount element blank.
        IO.File.WriteAllText(Trial, "<ENVELOPE>" & String.Concat({"Sundry Debtors|-5000.00|", "Indirect Expenses||1200.00", "Profit &amp; Loss A/c|-700.00|", "Suspense A/c||300.00"}.Select(Function(l) Split(l, "|")).Select(Function(f) "<DSPACCNAME><DSPDISPNAME>" & f(0) & "</DSPDISPNAME></DSPACCNAME><DSPACCINFO><DSPCLDRAMT><DSPCLDRAMTA>" & f(1) & "</DSPCLDRAMTA></DSPCLDRAMT><DSPCLCRAMT><DSPCLCRAMTA>" & f(2) & "</DSPCLCRAMTA></DSPCLCRAMT></DSPACCINFO>")) & "</ENVELOPE>")

        Call New VallavexImport().Import_Tally(Masters, Trial)

        ' The self-join pairs each ledger row (T_name_type 0) with the row whose ID1 equals its
        ' Id2. This shows the group each ledger was placed under.
        Dim Led = Company.Rows("SELECT c.T_Name, p.T_Name as grp, c.T_bal_dr, c.T_bal_cr FROM U_Tally c INNER JOIN U_Tally p ON p.ID1 = c.Id2 AND p.code = c.code WHERE c.code = 'T01' AND c.T_name_type = 0 ORDER BY c.ID1")
        ' A debit of -5000 comes out as 5000 and -700 as 700. The two ledgers with an empty PARENT
        ' are expected under Extras.
        Assert.Equal({"Ravi & Co|Sundry Debtors|5000|0", "Rent|Indirect Expenses|0|1200", "Profit & Loss A/c|Extras|700|0", "Suspense A/c|Extras|0|300"}, Led.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub
End Class
