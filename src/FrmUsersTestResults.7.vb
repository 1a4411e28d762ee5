Imports System.DirectoryServices.Protocols
Imports System.Buffers
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Runtime.ConstrainedExecution
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Windows.Forms.DataVisualization.Charting
Imports ADSecurityAssessmentAndAudit.LogForm
Imports Microsoft.Data.Sqlite
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class FrmUsersTestResults
    Inherits Form


    ''' <summary>
    ''' strTextToSearch is compared as given against upper-cased node text, so it must already be
    ''' upper case for letters to match. An empty string matches every node. Parents are listed
    ''' before their descendants.
    ''' </summary>
    Private Function SearchTheTreeView(TvToBeSearched As TreeView, strTextToSearch As String) As List(Of TreeNode)
        Dim TnTreeNode As TreeNode
        Dim LstLocalNodesThatMatch As New List(Of TreeNode)

        ' Iterate Each node in the Treeview

        Try

            For Each TnTreeNode In TvToBeSearched.Nodes
                ' If the Node Text matches the text we want to Find
                ' then add the node to the list
                If TnTreeNode.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(TnTreeNode)
                End If
                ' Call the recursive nature to continue searchin all the child
                ' treenodes within this node
                RecursiveSearch(TnTreeNode, strTextToSearch, LstLocalNodesThatMatch)
            Next

        Catch ex As Exception
            ' On failure, the nodes matched so far are returned. A Nothing search text fails on
            ' the first node, giving an empty list.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return LstLocalNodesThatMatch
    End Function

    Private Sub RecursiveSearch(TnTreeNodeToBeSearched As TreeNode, strTextToSearch As String, LstLocalNodesThatMatch As List(Of TreeNode))
        Dim TnChildNodeToSearch As TreeNode

        Try

            For Each TnChildNodeToSearch In TnTreeNodeToBeSearched.Nodes
                ' If the Node Text matches the text we want to Find
                ' then add the node to the list
                If TnChildNodeToSearch.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(TnChildNodeToSearch)
                End If
                ' Search Next Level Child Node - This is the "Recursive"
                ' nature of this search routine...keeps searching until
                ' all children of each node are traversed
                RecursiveSearch(TnChildNodeToSearch, strTextToSearch, LstLocalNodesThatMatch)
            Next

        Catch ex As Exception
            ' Catching here ends only this node's remaining children. The caller's loop carries on
            ' with the next sibling.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary>
    ''' wParam 0 hides the cue while the box has focus. Reading Handle creates the window if needed.
    ''' </summary>
    Private Sub SetCueText(control As Control, text As String)
        ' Set the cue banner text of an edit control
        SendMessage(control.Handle, EM_SETCUEBANNER, 0, text)
    End Sub

End Class
