' Builds and filters the test-results tree for user accounts. Four routines show or hide the nodes
' whose TestRiskLevel is "02" to "05", based on the matching button-status string. They re-attach
' and detach the TreeNode objects kept in lstPCTVTestResultNodes, and each one then calls
' ShowHideEmptyParentNodes so that parent nodes follow what their children now hold. Two
' statistics routines count lstClUserAttributes by SAMACCOUNTTYPE and by ACCOUNTEXPIRES, split
' each count by the disable flag, and add the totals as child nodes under a new header node. Every
' routine catches its own exceptions and passes them to InsertErrorLog without rethrowing.
Imports FontAwesome.Sharp
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization
Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    'lists that will containing users or groups object from treeview
#Region "Show/Hide TreeViewNodes"

    ''' <summary>
    ''' Nodes are never destroyed here, only moved in and out of the tree. Each PCTVTestResultNodes
    ''' entry keeps its TreeNode, its stored parent and an IsVisible flag, and the flag must stay in
    ''' step with whether the node is attached. The show and hide branches both depend on it.
    ''' </summary>
    Sub ShowHideTVNodesLevel2RiskResults()
        Try
            ' Any value other than "Show" takes the hide branch, so the button-status string works
            ' as a two-way switch and does not have a separate "Hide" value.
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    ' A node is re-attached only if GetShowStatus allows it for "RiskLevel2", it
                    ' is currently detached, its level is "02" and it is not an "A" node. The
                    ' IsVisible test prevents adding a node that is already in the tree, which the
                    ' TreeNodeCollection would reject. These are non-short-circuit And operators,
                    ' so every term in the bracket is evaluated.
                    If GetShowStatus(objPCTVTestResultNodes.ObjectStatus, objPCTVTestResultNodes.TestRiskLevel, objPCTVTestResultNodes.TestResult, "RiskLevel2") = True AndAlso (objPCTVTestResultNodes.IsVisible = False And objPCTVTestResultNodes.TestRiskLevel = "02" And objPCTVTestResultNodes.ObjectStatus <> "A") Then
                        ' The node goes back under the parent recorded for it, not under whatever
                        ' parent is selected now. Nodes.Add appends it at the end of that parent's
                        ' children.
                        objPCTVTestResultNodes.tvParentNode.Nodes.Add(objPCTVTestResultNodes.tvNode)
                        objPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                ' Re-added nodes end up last among their siblings, so the tree is sorted again by
                ' name to restore a stable order after each show.
                TvTestResults.TreeViewNodeSorter = New SortNodesByName()
                TvTestResults.Sort()
            Else
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    ' Hiding checks only the level and the "A" status, not GetShowStatus. Every
                    ' non-"A" level-02 node is detached, whatever filter first let it show.
                    If objPCTVTestResultNodes.TestRiskLevel = "02" And objPCTVTestResultNodes.ObjectStatus <> "A" Then
                        objPCTVTestResultNodes.tvNode.Remove()
                        objPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ' Runs after both branches. A show can give a hidden "A" parent its first child back,
            ' and a hide can leave an "A" parent with no children.
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            ' The exception is logged under this method's name and swallowed. If the loop fails
            ' partway, some nodes may already have moved, and their IsVisible flags are left at
            ' whatever they were set to.
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the level-2 routine, but it keys on level "03" and asks GetShowStatus about
    ''' "RiskLevel3".
    ''' </summary>
    Sub ShowHideTVNodesLevel3RiskResults()
        Try
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    ' The bracketed terms fix the level to "03", so nodes of other levels stay
                    ' where they are even if GetShowStatus would allow them.
                    If GetShowStatus(objPCTVTestResultNodes.ObjectStatus, objPCTVTestResultNodes.TestRiskLevel, objPCTVTestResultNodes.TestResult, "RiskLevel3") = True AndAlso (objPCTVTestResultNodes.IsVisible = False And objPCTVTestResultNodes.TestRiskLevel = "03" And objPCTVTestResultNodes.ObjectStatus <> "A") Then
                        objPCTVTestResultNodes.tvParentNode.Nodes.Add(objPCTVTestResultNodes.tvNode)
                        objPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName()
                TvTestResults.Sort()
            Else
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    ' Hiding ignores GetShowStatus here too: every non-"A" level-03 node is
                    ' detached.
                    If objPCTVTestResultNodes.TestRiskLevel = "03" And objPCTVTestResultNodes.ObjectStatus <> "A" Then
                        objPCTVTestResultNodes.tvNode.Remove()
                        objPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for level "04", controlled by strBtnShowHideTVNodesLevel4RiskStatus, with
    ''' "RiskLevel4" as the GetShowStatus category.
    ''' </summary>
    Sub ShowHideTVNodesLevel4RiskResults()
        Try
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(objPCTVTestResultNodes.ObjectStatus, objPCTVTestResultNodes.TestRiskLevel, objPCTVTestResultNodes.TestResult, "RiskLevel4") = True AndAlso (objPCTVTestResultNodes.IsVisible = False And objPCTVTestResultNodes.TestRiskLevel = "04" And objPCTVTestResultNodes.ObjectStatus <> "A") Then
                        objPCTVTestResultNodes.tvParentNode.Nodes.Add(objPCTVTestResultNodes.tvNode)
                        objPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName()
                TvTestResults.Sort()
            Else
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    ' Detaches every non-"A" level-04 node and marks it hidden so a later show can
                    ' attach it again.
                    If objPCTVTestResultNodes.TestRiskLevel = "04" And objPCTVTestResultNodes.ObjectStatus <> "A" Then
                        objPCTVTestResultNodes.tvNode.Remove()
                        objPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for level "05", controlled by strBtnShowHideTVNodesLevel5RiskStatus, with
    ''' "RiskLevel5" as the GetShowStatus category.
    ''' </summary>
    Sub ShowHideTVNodesLevel5RiskResults()
        Try
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(objPCTVTestResultNodes.ObjectStatus, objPCTVTestResultNodes.TestRiskLevel, objPCTVTestResultNodes.TestResult, "RiskLevel5") = True AndAlso (objPCTVTestResultNodes.IsVisible = False And objPCTVTestResultNodes.TestRiskLevel = "05" And objPCTVTestResultNodes.ObjectStatus <> "A") Then
                        objPCTVTestResultNodes.tvParentNode.Nodes.Add(objPCTVTestResultNodes.tvNode)
                        objPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName()
                TvTestResults.Sort()
            Else
                For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                    ' Detaches every non-"A" level-05 node and marks it hidden.
                    If objPCTVTestResultNodes.TestRiskLevel = "05" And objPCTVTestResultNodes.ObjectStatus <> "A" Then
                        objPCTVTestResultNodes.tvNode.Remove()
                        objPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ' Parent nodes are updated last so they match the level-05 change just made.
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Shows or hides nodes with ObjectStatus "A" depending on whether they currently have any
    ''' descendants. It only looks at what is attached at the moment, so it must run after the leaf
    ''' nodes have been moved.
    ''' </summary>
    Sub ShowHideEmptyParentNodes()
        Try
            ' This is a single pass in list order. A parent's descendant count is read when its
            ' entry is reached, so with nested "A" nodes the result depends on whether child
            ' parents are listed before or after their ancestors.
            For Each objPCTVTestResultNodes As PCTVTestResultNodes In lstPCTVTestResultNodes
                'Parent nodes level 1,2,3, Not show children, Dsiplay
                If objPCTVTestResultNodes.IsVisible = False And objPCTVTestResultNodes.ObjectStatus = "A" And objPCTVTestResultNodes.tvNode.GetNodeCount(True) > 0 Then
                    objPCTVTestResultNodes.tvParentNode.Nodes.Add(objPCTVTestResultNodes.tvNode)
                    objPCTVTestResultNodes.IsVisible = True
                End If
                'To be removed
                If objPCTVTestResultNodes.IsVisible = True And objPCTVTestResultNodes.ObjectStatus = "A" And objPCTVTestResultNodes.tvNode.GetNodeCount(True) = 0 And IsNothing(objPCTVTestResultNodes.tvParentNode) = False Then
                    ' Removal needs a stored parent. An "A" entry with no tvParentNode is left
                    ' attached even when it has no children.
                    objPCTVTestResultNodes.tvParentNode.Nodes.Remove(objPCTVTestResultNodes.tvNode)
                    objPCTVTestResultNodes.IsVisible = False
                End If
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
#Region "Statistics"
    ''' <summary>
    ''' Counts every entry of lstClUserAttributes by its SAMACCOUNTTYPE string. Each entry has two
    ''' counters: D when UAC_02_ACCOUNTDISABLE is 1, and E otherwise. The method then adds an
    ''' "Account Type" header under TvParentNode with one E/D pair of children for each value that
    ''' occurred. The node IDs are strTestID followed by a fixed suffix.
    ''' </summary>
    Sub InsertSamAccountTypeStatInTV(TvParentNode As TreeNode, strTestID As String)
        Try
            Dim intSamAccountTypeValueAttE_0 As Integer = 0
            Dim intSamAccountTypeValueAttE_268435456 As Integer = 0
            Dim intSamAccountTypeValueAttE_268435457 As Integer = 0
            Dim intSamAccountTypeValueAttE_536870912 As Integer = 0
            Dim intSamAccountTypeValueAttE_536870913 As Integer = 0
            Dim intSamAccountTypeValueAttE_805306368 As Integer = 0
            Dim intSamAccountTypeValueAttE_805306369 As Integer = 0
            Dim intSamAccountTypeValueAttE_805306370 As Integer = 0
            Dim intSamAccountTypeValueAttE_1073741824 As Integer = 0
            Dim intSamAccountTypeValueAttE_1073741825 As Integer = 0
            Dim intSamAccountTypeValueAttE_2147483647 As Integer = 0
            Dim intSamAccountTypeValueAttE_Others As Integer = 0

            Dim intSamAccountTypeValueAttD_0 As Integer = 0
            Dim intSamAccountTypeValueAttD_268435456 As Integer = 0
            Dim intSamAccountTypeValueAttD_268435457 As Integer = 0
            Dim intSamAccountTypeValueAttD_536870912 As Integer = 0
            Dim intSamAccountTypeValueAttD_536870913 As Integer = 0
            Dim intSamAccountTypeValueAttD_805306368 As Integer = 0
            Dim intSamAccountTypeValueAttD_805306369 As Integer = 0
            Dim intSamAccountTypeValueAttD_805306370 As Integer = 0
            Dim intSamAccountTypeValueAttD_1073741824 As Integer = 0
            Dim intSamAccountTypeValueAttD_1073741825 As Integer = 0
            Dim intSamAccountTypeValueAttD_2147483647 As Integer = 0
            Dim intSamAccountTypeValueAttD_Others As Integer = 0

            ' The Select has no Case Else. A SAMACCOUNTTYPE that is not one of the listed strings
            ' and is not empty is not counted anywhere and does not appear in the tree.
            For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                ' Matching is exact string comparison. A value with leading zeros or spaces will
                ' not match its listed case.
                Select Case objClUserAttributes.SAMACCOUNTTYPE
                    Case "0"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_0 += 1
                        Else
                            intSamAccountTypeValueAttE_0 += 1
                        End If
                    Case "268435456"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_268435456 += 1
                        Else
                            intSamAccountTypeValueAttE_268435456 += 1
                        End If
                    Case "268435457"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_268435457 += 1
                        Else
                            intSamAccountTypeValueAttE_268435457 += 1
                        End If
                    Case "536870912"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_536870912 += 1
                        Else
                            intSamAccountTypeValueAttE_536870912 += 1
                        End If
                    Case "536870913"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_536870913 += 1
                        Else
                            intSamAccountTypeValueAttE_536870913 += 1
                        End If
                    Case "805306368"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_805306368 += 1
                        Else
                            intSamAccountTypeValueAttE_805306368 += 1
                        End If
                    Case "805306369"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_805306369 += 1
                        Else
                            intSamAccountTypeValueAttE_805306369 += 1
                        End If
                    Case "805306370"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_805306370 += 1
                        Else
                            intSamAccountTypeValueAttE_805306370 += 1
                        End If
                    Case "1073741824"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_1073741824 += 1
                        Else
                            intSamAccountTypeValueAttE_1073741824 += 1
                        End If
                    Case "1073741825"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_1073741825 += 1
                        Else
                            intSamAccountTypeValueAttE_1073741825 += 1
                        End If
                    Case "2147483647"
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_2147483647 += 1
                        Else
                            intSamAccountTypeValueAttE_2147483647 += 1
                        End If
                    ' Only an empty SAMACCOUNTTYPE reaches the "Others" counters, which are shown
                    ' as "Account Without Type".
                    Case ""
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intSamAccountTypeValueAttD_Others += 1
                        Else
                            intSamAccountTypeValueAttE_Others += 1
                        End If
                End Select
            Next
            ' The New TreeNode is replaced immediately by the node that
            ' InsertNodeInTreeViewTestResults returns, and that node is the parent of every pair
            ' below. It is passed status "A" and count 0, the same status code the visibility
            ' routines use for parent nodes.
            Dim Obj_TN As New TreeNode
            Obj_TN = InsertNodeInTreeViewTestResults(TvParentNode, strTestID + "00.00", "Account Type", "A", 0)

            ' A pair is added only if at least one of its two counters is non-zero, and then both
            ' nodes are added. For example, 3 enabled and 0 disabled "805306368" accounts give a
            ' "User Object" E node with 3 and a D node with 0, while a type that never occurs
            ' gives no nodes at all.
            If (intSamAccountTypeValueAttE_0 + intSamAccountTypeValueAttD_0) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "01.01", "Domain Object", "E", intSamAccountTypeValueAttE_0)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "02.01", "Domain Object", "D", intSamAccountTypeValueAttD_0)
            End If
            If (intSamAccountTypeValueAttE_268435456 + intSamAccountTypeValueAttD_268435456) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "03.01", "Group Object", "E", intSamAccountTypeValueAttE_268435456)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "04.01", "Group Object", "D", intSamAccountTypeValueAttD_268435456)
            End If
            If (intSamAccountTypeValueAttE_268435457 + intSamAccountTypeValueAttD_268435457) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "05.01", "Non Security Group Object", "E", intSamAccountTypeValueAttE_268435457)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "06.01", "Non Security Group Object", "D", intSamAccountTypeValueAttD_268435457)
            End If
            If (intSamAccountTypeValueAttE_536870912 + intSamAccountTypeValueAttD_536870912) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "07.01", "Alias Object", "E", intSamAccountTypeValueAttE_536870912)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "08.01", "Alias Object", "D", intSamAccountTypeValueAttD_536870912)
            End If
            If (intSamAccountTypeValueAttE_536870913 + intSamAccountTypeValueAttD_536870913) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "09.01", "Non Security Alias Object", "E", intSamAccountTypeValueAttE_536870913)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "10.01", "Non Security Alias Object", "D", intSamAccountTypeValueAttD_536870913)
            End If
            If (intSamAccountTypeValueAttE_805306368 + intSamAccountTypeValueAttD_805306368) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "11.01", "User Object", "E", intSamAccountTypeValueAttE_805306368)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "12.01", "User Object", "D", intSamAccountTypeValueAttD_805306368)
            End If
            If (intSamAccountTypeValueAttE_805306369 + intSamAccountTypeValueAttD_805306369) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "13.01", "Machine Account", "E", intSamAccountTypeValueAttE_805306369)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "14.01", "Machine Account", "D", intSamAccountTypeValueAttD_805306369)
            End If
            If (intSamAccountTypeValueAttE_805306370 + intSamAccountTypeValueAttD_805306370) > 0 Then
                ' The suffixes are passed through exactly as written. This pair ends in ".04", the
                ' empty-type pair ends in ".03", and the other pairs end in ".01".
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "15.04", "Trust Account", "E", intSamAccountTypeValueAttE_805306370)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "16.04", "Trust Account", "D", intSamAccountTypeValueAttD_805306370)
            End If
            If (intSamAccountTypeValueAttE_1073741824 + intSamAccountTypeValueAttD_1073741824) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "17.01", "Basic Group", "E", intSamAccountTypeValueAttE_1073741824)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "18.01", "Basic Group", "D", intSamAccountTypeValueAttD_1073741824)
            End If
            If (intSamAccountTypeValueAttE_1073741825 + intSamAccountTypeValueAttD_1073741825) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "19.01", "Query Group", "E", intSamAccountTypeValueAttE_1073741825)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "20.01", "Query Group", "D", intSamAccountTypeValueAttD_1073741825)
            End If
            If (intSamAccountTypeValueAttD_2147483647 + intSamAccountTypeValueAttE_2147483647) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "21.01", "Account Type Max", "E", intSamAccountTypeValueAttE_2147483647)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "22.01", "Account Type Max", "D", intSamAccountTypeValueAttD_2147483647)
            End If
            ' Adding the D and E counters gives the same total in either order, so the fact that
            ' these last two conditions list D first does not change which pairs appear.
            If (intSamAccountTypeValueAttD_Others + intSamAccountTypeValueAttE_Others) > 0 Then
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "23.03", "Account Without Type", "E", intSamAccountTypeValueAttE_Others)
                InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "24.03", "Account Without Type", "D", intSamAccountTypeValueAttD_Others)
            End If
        Catch ex As Exception
            ' An exception logged here stops all node creation if it happens during counting. If
            ' it happens later, the header and some of the pairs may already be in the tree.
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Puts each user into an expiry bucket by comparing ACCOUNTEXPIRES with the current local
    ''' time, split into disabled (D) and other (E) counters as for account type. It then adds an
    ''' "Account Expires in" header with all twelve child nodes, including those with a count of
    ''' zero.
    ''' </summary>
    Sub InsertAccountExpiresStatInTV(TvParentNode As TreeNode, strTestID As String)
        Try
            Dim intAccountExpiresValueAttE_Expired As Integer = 0
            Dim intAccountExpiresValueAttE_01 As Integer = 0
            Dim intAccountExpiresValueAttE_07 As Integer = 0
            Dim intAccountExpiresValueAttE_30 As Integer = 0
            Dim intAccountExpiresValueAttE_30more As Integer = 0
            Dim intAccountExpiresValueAttE_Never As Integer = 0

            Dim intAccountExpiresValueAttD_Expired As Integer = 0
            Dim intAccountExpiresValueAttD_01 As Integer = 0
            Dim intAccountExpiresValueAttD_07 As Integer = 0
            Dim intAccountExpiresValueAttD_30 As Integer = 0
            Dim intAccountExpiresValueAttD_30more As Integer = 0
            Dim intAccountExpiresValueAttD_Never As Integer = 0

            Dim strAccountExpires As String
            Dim objTimeSpanAccountExpires As TimeSpan
            Dim Obj_TN As TreeNode

            For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                ' ACCOUNTEXPIRES is used as a string. If it were Nothing, ToUpper on the next line
                ' would throw, the catch would log it, and no nodes would be added, because the
                ' nodes are only built after the loop ends.
                strAccountExpires = objClUserAttributes.ACCOUNTEXPIRES
                ' ToUpper does not change the digit "0", so this is a plain test for the string
                ' "0". That value goes straight to the Never counters.
                If strAccountExpires.ToUpper <> "0" Then
                    ' IsDate and Convert.ToDateTime both parse with the current culture. Any
                    ' non-zero string that does not parse as a date, such as a blank or a raw
                    ' number, is counted as Never rather than rejected.
                    If IsDate(strAccountExpires) Then
                        ' The difference is taken from Now, so the bucket an account falls into
                        ' can change between runs as time passes, and past dates give a negative
                        ' span.
                        objTimeSpanAccountExpires = Convert.ToDateTime(strAccountExpires) - Now
                        ' Select Case takes the first case that matches, so each bound works as an
                        ' upper limit on top of the ones before it. For example, 5.5 days is not
                        ' <= 0 and not <= 1, but it is <= 7, so it goes to the 07 counter. Exactly
                        ' 1.0 goes to the 01 bucket and exactly 30.0 to the 30 bucket.
                        Select Case objTimeSpanAccountExpires.TotalDays
                            ' Zero or less means the expiry time is now or already past, and these
                            ' accounts are counted as Expired.
                            Case <= 0
                                If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intAccountExpiresValueAttD_Expired += 1
                                Else
                                    intAccountExpiresValueAttE_Expired += 1
                                End If
                            Case <= 1
                                If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intAccountExpiresValueAttD_01 += 1
                                Else
                                    intAccountExpiresValueAttE_01 += 1
                                End If
                            Case <= 7
                                If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intAccountExpiresValueAttD_07 += 1
                                Else
                                    intAccountExpiresValueAttE_07 += 1
                                End If
                            Case <= 30
                                If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intAccountExpiresValueAttD_30 += 1
                                Else
                                    intAccountExpiresValueAttE_30 += 1
                                End If
                            ' Every TotalDays value not caught by an earlier case is greater than
                            ' 30, so this case takes everything that is left.
                            Case > 30
                                If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intAccountExpiresValueAttD_30more += 1
                                Else
                                    intAccountExpiresValueAttE_30more += 1
                                End If
                        End Select
                    Else
                        ' A non-zero value that is not a date reaches this branch and shares the
                        ' Never counters with the "0" case below.
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intAccountExpiresValueAttD_Never += 1
                        Else
                            intAccountExpiresValueAttE_Never += 1
                        End If
                    End If
                Else
                    ' "0" reaches this branch and is counted as Never together with values that do
                    ' not parse as dates.
                    If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        intAccountExpiresValueAttD_Never += 1
                    Else
                        intAccountExpiresValueAttE_Never += 1
                    End If
                End If
            Next
            ' The New TreeNode is overwritten by the returned header node, which is passed status
            ' "A" and count 0 like the account-type header.
            Obj_TN = New TreeNode
            Obj_TN = InsertNodeInTreeViewTestResults(TvParentNode, strTestID + "00.00", "Account Expires in", "A", 0)
            ' Unlike the account-type statistics, these twelve nodes are always added, one E/D
            ' pair per bucket in order from Expired to Never, even when both counts are zero. The
            ' suffixes vary between ".01" and ".04" and are passed through exactly as written.
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "01.04", "Expired", "E", intAccountExpiresValueAttE_Expired)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "02.01", "Expired", "D", intAccountExpiresValueAttD_Expired)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "03.04", "<= 1 day", "E", intAccountExpiresValueAttE_01)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "04.01", "<= 1 day", "D", intAccountExpiresValueAttD_01)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "05.03", "> 1 day And <= 7 days", "E", intAccountExpiresValueAttE_07)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "06.01", "> 1 day And <= 7 days", "D", intAccountExpiresValueAttD_07)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "07.02", "> 7 days And <= 30 days", "E", intAccountExpiresValueAttE_30)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "08.01", "> 7 days And <= 30 days", "D", intAccountExpiresValueAttD_30)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "09.02", "> 30 days", "E", intAccountExpiresValueAttE_30more)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "10.01", "> 30 days", "D", intAccountExpiresValueAttD_30more)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "11.01", "Never", "E", intAccountExpiresValueAttE_Never)
            InsertNodeInTreeViewTestResults(Obj_TN, strTestID + "12.01", "Never", "D", intAccountExpiresValueAttD_Never)

        Catch ex As Exception
            ' The error is logged and not rethrown. A failure while adding nodes can leave the
            ' header with only some of its twelve children.
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
#End Region
End Class
