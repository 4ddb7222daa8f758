''' <summary>
''' Inserts nodes into a TreeView whose keys are dotted paths, finding each parent by walking down
''' from a fixed root node. DotCount gives how many levels to descend from the parent key, and Ke
''' gives the key to follow at each level, cut from the child key. InsertNodeNEW looks for the root
''' keyed AType &amp; "R", while InsertNode uses "R". Both set GL1 to "TEMP" while they run and
''' reset it to empty on success or failure. When a node on the path is missing, both delete the
''' matching u_account row through ExecuteSQL, with quotes doubled in each value.
''' </summary>
Class VallavexTree
    Private rTree As New TreeView
    Sub New(ByRef rTreeView As TreeView)
        rTree = rTreeView
    End Sub

    ''' <summary>
    ''' Returns the parent's FullPath, or Nothing after a failure. With FlagFs set, a node added
    ''' under the root leaves the root collapsed. Otherwise rExpand opens the parent. The image
    ''' index defaults to 0 for groups and 2 for other nodes.
    ''' </summary>
    Public Function InsertNodeNEW(ByRef TreeAcc As TreeView, ByVal pkey As String, ByVal cKey As String, ByVal rValue As String, ByVal rExpand As Boolean, ByVal rGroup As Boolean, Optional ByVal Focus As Boolean = False, Optional ByVal rImgIndex As Integer = -1, Optional ByVal AType As String = "", Optional ByVal FlagFs As Boolean = True, Optional ByRef RSTree As VallavexTable = Nothing) As String


        GL1 = "TEMP"
        Dim MyNode As New TreeNode
        Dim ApKey As Double = DotCount(pkey)

        If rImgIndex = -1 Then rImgIndex = IIf(rGroup, 0, 2)
        Try
            With rTree
                MyNode = .Nodes(AType & "R")

                ' Example: pkey "1.2" has one dot, so one step is taken, to Nodes(Ke("1.2.3", 1)),
                ' which is "1.2", and the new node "1.2.3" is added there.
                For Count = 1 To ApKey
                    MyNode = MyNode.Nodes(Ke(cKey, Count))
                Next
                MyNode.Nodes.Add(cKey, rValue, rImgIndex, rImgIndex)
                If MyNode.Name = AType & "R" And FlagFs Then
                    MyNode.Collapse()
                Else
                    If rExpand Then MyNode.Expand()
                End If
                If Focus Then TreeAcc.SelectedNode = MyNode.Nodes(MyNode.Nodes.Count - 1)

            End With
            GL1 = ""
            InsertNodeNEW = MyNode.FullPath
        Catch ex As Exception
            GL1 = ""

            ' A missing key on the path makes MyNode Nothing, and the next access fails with this
            ' message. Only that failure deletes the account row.
            If ex.Message = "Object reference not set to an instance of an object." Then
                ExecuteSQL("delete from u_account where code = '" & Replace(Trim(GlCode), "'", "''") & "' and t_type = 'ACCOUNT' and A_KEYN = '" & Replace(cKey, "'", "''") & "' and a_type = '" & Replace(AType, "'", "''") & "'")
            End If
        End Try
    End Function
    Public Function InsertNode(ByRef TreeAcc As TreeView, ByVal pkey As String, ByVal cKey As String, ByVal rValue As String, ByVal rExpand As Boolean, ByVal rGroup As Boolean, Optional ByVal Focus As Boolean = False, Optional ByVal rImgIndex As Integer = -1, Optional ByVal AType As String = "", Optional ByRef RSTree As VallavexTable = Nothing) As String


        GL1 = "TEMP"
        Dim MyNode As New TreeNode
        Dim ApKey As Double = DotCount(pkey)

        If rImgIndex = -1 Then rImgIndex = IIf(rGroup, 0, 2)
        Try
            With rTree
                MyNode = .Nodes("R")

                For Count = 1 To ApKey
                    MyNode = MyNode.Nodes(Ke(cKey, Count))
                Next
                MyNode.Nodes.Add(cKey, rValue, rImgIndex, rImgIndex)
                ' Unlike InsertNodeNEW, a parent that is the root is always expanded.
                If rExpand Or MyNode.Name = "R" Then MyNode.Expand()
                If Focus Then TreeAcc.SelectedNode = MyNode.Nodes(MyNode.Nodes.Count - 1)

            End With
            GL1 = ""
            InsertNode = MyNode.FullPath
        Catch ex As Exception
            GL1 = ""

            If ex.Message = "Object reference not set to an instance of an object." Then
                ExecuteSQL("delete from u_account where code = '" & Replace(Trim(GlCode), "'", "''") & "' and t_type = 'ACCOUNT' and a_key = '" & Replace(cKey, "'", "''") & "' and a_type = '" & Replace(AType, "'", "''") & "'")
            End If
        End Try
    End Function


    ''' <summary>
    ''' Returns the prefix of cKey up to the (n+1)th dot, or up to the last dot if there are fewer.
    ''' With no dot it returns "R". Example: Ke("1.2.3", 0) is "1", and both n = 1 and n = 2 give
    ''' "1.2".
    ''' </summary>
    Private Function Ke(ByVal cKey As String, ByVal n As Integer) As String
        Ke = "R" : Dim rCount As Integer = 0 : Dim StartIndex As Integer = 1 : Dim Incr As Integer = 1
        While (InStr(StartIndex, cKey, ".") > 0)
            Ke = Mid(cKey, 1, InStr(StartIndex, cKey, ".") - 1)
            StartIndex = InStr(StartIndex, cKey, ".") + 1
            If rCount = n Then Exit While
            rCount += 1
        End While
    End Function
    ''' <summary>
    ''' Counts dots only while the search start is before the last character. Example: "1.2.3" gives
    ''' 2, and "" or "1" gives 0.
    ''' </summary>
    Private Function DotCount(ByVal pkey As String) As Integer
        DotCount = 0 : Dim Index As Integer = 1
        While Index < pkey.Length
            If InStr(Index, pkey, ".") > 0 Then DotCount += 1 Else Exit While
            Index = Val(InStr(Index, pkey, "."))
            Index += 1
        End While
    End Function

End Class
