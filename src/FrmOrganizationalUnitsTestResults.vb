' Shows organizational-unit data as a tree of test results next to a list view of detail rows. On
' load it fetches the OUs and their member objects, links each member's GUID to its parent OU,
' lists the OUs and builds the tree. Each node name encodes class, attribute, attribute risk, test
' number and test risk as dot-separated parts. Every node, attached or not, is recorded in
' lstPCTVTestResultNodes with its parent, so the toolbar toggles can detach and re-attach nodes by
' reading shared Show/Hide status strings. Selecting a node fills the list view according to its
' name prefix, and a search box cycles through matching nodes.
Imports System.Runtime.InteropServices

Public Class FrmOrganizationalUnitsTestResults
#Region "Form Level Variables"
    'Form Level Variables
    Dim lvOrganizationalUnitSortColumn As Integer = 0
    ''' <summary>
    ''' Column index of the previous header click, which ColumnClick compares with the new one to
    ''' decide whether to flip direction. It is not reset when the columns are rebuilt, but Sorting
    ''' is, so clicking that same index again after a rebuild sorts ascending rather than reversing.
    ''' </summary>
    Dim lvOrganizationalUnitLastSortColumn As Integer = 0
    ''' <summary>
    ''' Every OU returned by SelectRecords, each carrying a lstOrganizationalUnitObjectsGUID list
    ''' filled during Load. Several tree selections re-sort this shared list in place, by OU,
    ''' whenCreated or whenChanged, so its order at any moment is whatever the last selection left,
    ''' and the views that walk it inherit that order.
    ''' </summary>
    Dim lstClOrganizationalUnitsAttributes As New List(Of ClassOrganizationalUnitsAttributes)
    ''' <summary>
    ''' Serves as the For Each variable in several loops of this form, so after a loop it holds the
    ''' last item visited and not any particular OU.
    ''' </summary>
    Dim clOrganizationalUnitsAttributes As ClassOrganizationalUnitsAttributes
    ''' <summary>
    ''' Every member object across all OUs, sorted by Name during Load; each entry has its own
    ''' ObjectGUID and the ObjectParentGUID used to match it to an OU's ObjectGUID.
    ''' </summary>
    Dim lstClOrganizationalUnitsMembers As New List(Of ClassOrganizationalUnitsMembers)
    ''' <summary>
    ''' Like the OU field above, this is reused as a For Each loop variable and holds the last
    ''' member visited after a loop.
    ''' </summary>
    Dim clOrganizationalUnitsMembers As ClassOrganizationalUnitsMembers
    ''' <summary>
    ''' Minimum column widths, measured once when the form is created from sample header text in
    ''' Consolas 9.75. SetOrganizationalUnitsInformationListViewColumns never makes a column
    ''' narrower than its minimum. Convert returns Int64, which is narrowed into these Integer
    ''' fields.
    ''' </summary>
    Dim intLVOrganizationalUnitInfoColumn00MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(6)))
    Dim intLVOrganizationalUnitInfoColumn01MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "OU Name "))
    Dim intLVOrganizationalUnitInfoColumn011MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Member Name"))
    Dim intLVOrganizationalUnitInfoColumn02MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Description "))
    Dim intLVOrganizationalUnitInfoColumn021MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Type "))
    Dim intLVOrganizationalUnitInfoColumn03MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "# Members "))
    Dim intLVOrganizationalUnitInfoColumn031MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Enabled "))
    Dim intLVOrganizationalUnitInfoColumn04MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "DistinguishedName "))
    ''' <summary>
    ''' The two date columns take their floor from the width of twenty spaces rather than from a
    ''' header label.
    ''' </summary>
    Dim intLVOrganizationalUnitInfoColumn05MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    Dim intLVOrganizationalUnitInfoColumn06MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    ''' <summary>
    ''' Holds six glyph images built in Load in a fixed order. A node's ImageIndex from 0 to 5 picks
    ''' one, with 1 to 5 matching test risk levels 01 to 05 and 0 used for neutral nodes.
    ''' </summary>
    Dim imglstLVImageList As New ImageList()
    ''' <summary>
    ''' Record of every node made by InsertNodeInTreeViewTestResults, including nodes that were
    ''' never attached. Keeping the node with its intended parent lets the show/hide routines re-add
    ''' a node after TreeNode.Remove detached it. In this form the list is only appended to and
    ''' never cleared.
    ''' </summary>
    Dim lstPCTVTestResultNodes As New List(Of PCTVTestResultNodes)
#End Region
#Region "Treeview Search Variables"
    ''' <summary>
    ''' Matches from the last search in depth-first order. intFoundTreeNodeIndex below points at the
    ''' one currently selected, and ExecuteTvFind advances it when the same text is searched again.
    ''' </summary>
    Dim LstNodesThatMatch As New List(Of TreeNode)
    ''' <summary>
    ''' Upper-cased search texts. When the current text differs from the previous one, a fresh
    ''' search runs instead of a step to the next match.
    ''' </summary>
    Dim strCurrentTextToSearch As String = ""
    Dim strPreviousTextToSearch As String = ""
    Dim intFoundTreeNodeIndex As Integer = 0
    ''' <summary>
    ''' Edit-control message that sets the cue banner, the grey hint text an empty text box
    ''' displays.
    ''' </summary>
    Const EM_SETCUEBANNER As Integer = &H1501

    ''' <summary>
    ''' Win32 SendMessage with lParam marshalled as a wide string, the form EM_SETCUEBANNER expects
    ''' for its text.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) As Integer
#End Region
    ''' <summary>
    ''' Sets up the controls, loads the data and builds both views. Order matters here: the image
    ''' list is in place before any node takes an ImageIndex, the columns exist before rows are
    ''' added, and members are linked to OUs before the list view and the tree read
    ''' lstOrganizationalUnitObjectsGUID.Count. Otherwise every OU would show zero members and land
    ''' in the empty-OU branch.
    ''' </summary>
    Private Sub FrmOrganizationalUnitsTestResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Application.EnableVisualStyles()
            'Double Buffering
            Me.PnlTestResults.DoubleBuffered(True)
            Me.SplitContainerTestResults.Panel1.DoubleBuffered(True)
            Me.SplitContainerTestResults.Panel2.DoubleBuffered(True)
            Me.lvOrganizationalUnitInformation.DoubleBuffered(True)
            'Load the text to the txtbox
            SetCueText(Me.TxtBoxTextToFind, "Search Results...")
            'Load ToolTips To Form Controls
            LoadFormControlsToolTips()
            ' Glyphs are drawn at font size 64 and then scaled by the image list to 22 by 22
            ' pixels at 32-bit colour depth.
            Dim intIconFontSize As Integer = 64
            'Load Treeview ImageList
            Dim intImageSize As Integer = 22
            imglstLVImageList.ImageSize = New Size(intImageSize, intImageSize)
            imglstLVImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            ' Index 0 is the neutral white icon used by the root and group nodes. Indexes 1 to 5
            ' use exactly the colours the five risk buttons show when set to Show, so a node's
            ' icon matches its filter button.
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE0E3), "Segoe MDL2 Assets", intIconFontSize, Color.White))                'C:\Windows\Fonts\segmdl2.ttf
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE904), "Segoe MDL2 Assets", intIconFontSize, Color.FromArgb(0, 255, 0)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE905), "Segoe MDL2 Assets", intIconFontSize, Color.FromArgb(175, 213, 16)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE906), "Segoe MDL2 Assets", intIconFontSize, Color.FromArgb(255, 235, 44)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE907), "Segoe MDL2 Assets", intIconFontSize, Color.FromArgb(252, 115, 0)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE908), "Segoe MDL2 Assets", intIconFontSize, Color.FromArgb(255, 0, 0)))
            ' Assigned only after all six images are added, because tree node ImageIndex values
            ' point into this list.
            Me.TvTestResults.ImageList = imglstLVImageList

            'Set ListView Columns
            SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")

            'Get the inventory ID from the Inventory ComboBox
            If FrmMain.CbInventoryForests.Items.Count > 0 Then
                ' Looks up the inventory record for the forest and date chosen on the main form
                ' and stores it in lngIDInventory. This is skipped when the forest combo box is
                ' empty.
                lngIDInventory = SelectRecords.GetSelectedInventoryID(FrmMain.CbInventoryForests.SelectedItem.ToString.Trim, FrmMain.CBInventoryDatesByForest.SelectedItem.ToString.Trim)
                Dim inventoryId As Integer = lngIDInventory
            End If
            'Get Organizational Units
            lstClOrganizationalUnitsAttributes = SelectRecords.GetOrganizationalUnitsInformation()
            'Sort lstClOrganizationalUnitsAttributes by OU Name
            lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.OU.CompareTo(y.OU))

            'Get Organizational Units Object
            lstClOrganizationalUnitsMembers = SelectRecords.GetOrganizationalUnitsObjects()
            'Sort lstClOrganizationalUnitsMembers by name
            lstClOrganizationalUnitsMembers.Sort(Function(x, y) x.Name.CompareTo(y.Name))

            'lstClOrganizationalUnitsAttributes will store ALL the OU names (as one entry for each row)
            Dim intColOrganizationalUnitsAttributesIndexFound As Integer = -1
            'lstClOrganizationalUnitsMembers will store ALL the members from the various OU's (each row will have OU name and member info)
            '      For each ROW on the OrganizationalUnitsMembers  
            '          Search for the OU Name on lstClOrganizationalUnitsAttributes
            '          If found save the GUID of the member to the OU's list of objects
            For Each clOrganizationalUnitsMembers In lstClOrganizationalUnitsMembers
                ' Links each member to its OU by matching the member's ObjectParentGUID to an OU's
                ' ObjectGUID with a linear FindIndex, so the work grows with members times OUs. A
                ' member whose parent GUID matches no OU is skipped. Members were sorted by Name
                ' just before, so each OU's GUID list comes out in member-name order, and that is
                ' the row order of the single-OU member view.
                intColOrganizationalUnitsAttributesIndexFound = lstClOrganizationalUnitsAttributes.FindIndex(Function(F) F.ObjectGUID = clOrganizationalUnitsMembers.ObjectParentGUID)
                If intColOrganizationalUnitsAttributesIndexFound >= 0 Then
                    lstClOrganizationalUnitsAttributes.Item(intColOrganizationalUnitsAttributesIndexFound).lstOrganizationalUnitObjectsGUID.Add(clOrganizationalUnitsMembers.ObjectGUID)
                End If
            Next

            ' Fills the list view with every OU in OU-name order, numbered from 1, before the tree
            ' exists, so the first screen shows the full OU list.
            ShowOrganizationalUnitsInListView()

            'Load Organizational Units TestResults
            ShowOrganizationalUnitsTestResults()

        Catch ex As Exception
            ' Logs any failure under this method's name. Whatever was filled before the failure
            ' stays on screen, so the list or tree may be partly built.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
        ' Sits outside the Try, so the main form's buttons are re-enabled even when loading fails
        ' partway.
        FrmMain.EnableAllButtons()

    End Sub

    ''' <summary>
    ''' Attaches hover hints to the seven filter buttons; it sets text only and changes no filter
    ''' state.
    ''' </summary>
    Sub LoadFormControlsToolTips()
        Try

            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVDisabledObjects, "Show / Hide Disabled Objects")
            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVNodesTestZero, "Show / Hide tests with [0] zero results")
            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVNodesLevel1Risk, "Show / Hide tests with Reduced Risk")
            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVNodesLevel2Risk, "Show / Hide tests with Low Risk")
            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVNodesLevel3Risk, "Show / Hide tests with Medium Risk")
            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVNodesLevel4Risk, "Show / Hide tests with High Risk")
            Me.TTFormControlsToolTips.SetToolTip(Me.BtnShowHideTVNodesLevel5Risk, "Show / Hide tests with Critical Risk")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the detail list before a new selection fills it and turns off sorting, so new rows
    ''' keep insertion order. The zero-width ObjectGUID column added here is dropped whenever
    ''' SetOrganizationalUnitsInformationListViewColumns clears the columns, and each branch of the
    ''' selection handler that adds rows calls that first.
    ''' </summary>
    Sub ResetFormListViews()
        Try

            'Listview Organizational Unit Information
            Me.lvOrganizationalUnitInformation.Items.Clear()
            Me.lvOrganizationalUnitInformation.Sorting = SortOrder.None
            Me.lvOrganizationalUnitInformation.Columns.Add("ObjectGUID", 0)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the detail list from the name of the selected tree node. Group names end in .00.00 and
    ''' return early, leaving the list untouched, except the Members By OU group, which lists every
    ''' member. The first eight characters choose between the OU list and the member views. The
    ''' first eleven choose one age bucket of the Created or Changed groups.
    ''' </summary>
    Private Sub tvTestResults_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TvTestResults.AfterSelect
        Try
            Dim dtrTreeNodeToSearch As TreeNode = TvTestResults.SelectedNode
            Dim strNodeName As String = dtrTreeNodeToSearch.Name
            ' For example, the root 05.00.00.00.00 and the Created group 05.03.00.00.00 stop here,
            ' while 05.02.00.00.00 continues and lists all members.
            If strNodeName.EndsWith(".00.00") And strNodeName <> "05.02.00.00.00" Then
                Exit Sub
            End If

            ' The list is cleared only after the group check, so clicking a group keeps the
            ' previous rows visible.
            ResetFormListViews()

            Select Case strNodeName.Substring(0, 8)
                Case "05.01.00"
                    'Sort lstClOrganizationalUnitsAttributes by OU Name
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.OU.CompareTo(y.OU))
                    ' Re-sorts by OU name first, since an earlier age-bucket selection may have
                    ' left the shared list ordered by date.
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    ShowOrganizationalUnitsInListView()
                Case "05.02.00"
                    ' Member rows are numbered from 1 continuously across all OUs shown, not
                    ' restarted for each OU.
                    Dim intOUCounter As Integer = 1
                    Dim intColOrganizationalUnitsAttributesIndexFound As Integer = -1
                    SetOrganizationalUnitsInformationListViewColumns("OUObjectsInformationColumns")

                    ' The group node lists every member of every OU that has members, in the
                    ' current order of the OU list. Each OU's rows come from a full scan of the
                    ' member list, so within an OU they follow member-name order.
                    If strNodeName.EndsWith(".00.00") = True Then
                        For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                            If clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID.Count > 0 Then
                                For Each clOrganizationalUnitsMembers In lstClOrganizationalUnitsMembers
                                    If clOrganizationalUnitsMembers.ObjectParentGUID = clOrganizationalUnitsAttributes.ObjectGUID Then
                                        InsertOrganizationalUnitObjectRowInListView(clOrganizationalUnitsAttributes.Name, clOrganizationalUnitsMembers, intOUCounter)
                                        intOUCounter += 1
                                    End If
                                Next
                            End If
                        Next
                    Else
                        ' A single OU node: its Tag holds the OU value that GetTestResults stored,
                        ' which finds the OU again. Each GUID in the OU's list is then looked up
                        ' in the member list. A GUID with no match adds no row and uses no row
                        ' number.
                        intColOrganizationalUnitsAttributesIndexFound = lstClOrganizationalUnitsAttributes.FindIndex(Function(F) F.OU = dtrTreeNodeToSearch.Tag)
                        If intColOrganizationalUnitsAttributesIndexFound >= 0 Then
                            For Each strObjectGUIDToBeSearched In lstClOrganizationalUnitsAttributes.Item(intColOrganizationalUnitsAttributesIndexFound).lstOrganizationalUnitObjectsGUID
                                Dim intOrganizationalUnitObjectIndexFound As Integer = -1
                                intOrganizationalUnitObjectIndexFound = lstClOrganizationalUnitsMembers.FindIndex(Function(F) F.ObjectGUID = strObjectGUIDToBeSearched)
                                If intOrganizationalUnitObjectIndexFound >= 0 Then
                                    InsertOrganizationalUnitObjectRowInListView(lstClOrganizationalUnitsAttributes(intColOrganizationalUnitsAttributesIndexFound).Name, lstClOrganizationalUnitsMembers(intOrganizationalUnitObjectIndexFound), intOUCounter)
                                    intOUCounter += 1
                                End If
                            Next
                        End If
                    End If
            End Select

            ' Eleven characters keep the bucket number, so 05.04.00.05.01 becomes 05.04.00.05.
            ' Each bucket sorts the shared OU list ascending by its date field and lists only the
            ' OUs inside that bucket's day range, numbering rows from 1. The ranges are the same
            ' ones GetTestResults used to count the bucket, so the rows correspond to the number
            ' in the node's brackets.
            Select Case strNodeName.Substring(0, 11)
                Case "05.03.00.01"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    'Sort lstClOrganizationalUnitsAttributes by creation date
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    'Amount of OU's created in the last 24 hours period
                    Dim intOUsCount1Day As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created in the last 24 hours period
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 1 Then
                            intOUsCount1Day += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsCount1Day)
                        End If

                    Next

                Case "05.03.00.02"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    'Amount of OU's created in the last 7 days period
                    Dim intOUsCount7Day As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created more than 1 and up to 7 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated > 1 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 7 Then
                            intOUsCount7Day += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsCount7Day)
                        End If
                    Next
                Case "05.03.00.03"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    'Amount of OU's created in the last 30 days period
                    Dim intOUsCount30Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created more than 7 and up to 30 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated > 7 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 30 Then
                            intOUsCount30Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsCount30Days)
                        End If
                    Next
                Case "05.03.00.04"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    'Amount of OU's created in the last 90 days period
                    Dim intOUsCount90Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created more than 30 and up to 90 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated > 30 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 90 Then
                            intOUsCount90Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsCount90Days)
                        End If
                    Next
                Case "05.03.00.05"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    'Amount of OU's created in the last 180 days period
                    Dim intOUsCount180Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created more than 90 and up to 180 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated > 90 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 180 Then
                            intOUsCount180Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsCount180Days)
                        End If
                    Next
                Case "05.03.00.06"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    'Amount of OU's created more than 180 days ago
                    Dim intOUsCountMoreThan180Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created more than 180 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated > 180 Then
                            intOUsCountMoreThan180Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsCountMoreThan180Days)
                        End If
                    Next
                ' The Changed buckets mirror the Created ones but sort by whenChanged and test
                ' NumberOfDaysAfterBeingChanged with the same limits.
                Case "05.04.00.01"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    'Amount of OU's changed in the last 24 hours period
                    Dim intOUsChangeCount1Day As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed in the last 24 hours period
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 1 Then
                            intOUsChangeCount1Day += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsChangeCount1Day)
                        End If

                    Next
                Case "05.04.00.02"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    'Amount of OU's changed in the last 7 days period
                    Dim intOUsChanged7Day As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed more than 1 and up to 7 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged > 1 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 7 Then
                            intOUsChanged7Day += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsChanged7Day)
                        End If

                    Next
                Case "05.04.00.03"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    'Amount of OU's changed in the last 30 days period
                    Dim intOUsChanged30Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed more than 7 and up to 30 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged > 7 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 30 Then
                            intOUsChanged30Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsChanged30Days)
                        End If

                    Next
                Case "05.04.00.04"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    'Amount of OU's changed in the last 90 days period
                    Dim intOUsChanged90Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed more than 30 and up to 90 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged > 30 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 90 Then
                            intOUsChanged90Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsChanged90Days)
                        End If

                    Next
                Case "05.04.00.05"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    'Amount of OU's changed in the last 180 days period
                    Dim intOUsChanged180Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed more than 90 and up to 180 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged > 90 And clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 180 Then
                            intOUsChanged180Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsChanged180Days)
                        End If

                    Next
                Case "05.04.00.06"
                    SetOrganizationalUnitsInformationListViewColumns("OUInformationColumns")
                    lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    'Amount of OU's changed more than 180 days ago
                    Dim intOUsChangedMoreThan180Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed more than 180 days ago
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged > 180 Then
                            intOUsChangedMoreThan180Days += 1
                            InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intOUsChangedMoreThan180Days)
                        End If
                    Next
            End Select
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Flips the shared disabled-objects status, greys the icon when hiding and restores white when
    ''' showing, then applies just that filter to the tree. GetShowStatus reads this status string,
    ''' so it has to change before ShowHideTVDisabledObjects runs.
    ''' </summary>
    Private Sub BtnShowHideTVDisabledObjects_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVDisabledObjects.Click
        Try
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                strBtnShowHideTVDisabledObjectsStatus = "Hide"
                Me.BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVDisabledObjectsStatus = "Show"
                Me.BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(255, 255, 255)
            End If
            ShowHideTVDisabledObjects()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle pattern for the zero-result filter; the status changes before
    ''' ShowHideTVNodesTestZeroResults reads it.
    ''' </summary>
    Private Sub BtnShowHideTVNodesTestZero_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesTestZero.Click
        Try
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                strBtnShowHideTVNodesTestZeroStatus = "Hide"
                Me.BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesTestZeroStatus = "Show"
                Me.BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(255, 255, 255)
            End If
            ShowHideTVNodesTestZeroResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each risk-level button follows the same pattern. The colour restored on Show equals the
    ''' image-list entry for that level, here entry 1.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel1Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel1Risk.Click
        Try
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel1RiskStatus = "Hide"
                Me.BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel1RiskStatus = "Show"
                Me.BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(0, 255, 0)
            End If
            ShowHideTVNodesLevel1RiskResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 2 toggle; its Show colour equals image-list entry 2.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel2Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel2Risk.Click
        Try
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel2RiskStatus = "Hide"
                Me.BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel2RiskStatus = "Show"
                Me.BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(175, 213, 16)
            End If
            ShowHideTVNodesLevel2RiskResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 3 toggle; its Show colour equals image-list entry 3.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel3Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel3Risk.Click
        Try
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel3RiskStatus = "Hide"
                Me.BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel3RiskStatus = "Show"
                Me.BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(255, 235, 44)
            End If
            ShowHideTVNodesLevel3RiskResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 4 toggle; its Show colour equals image-list entry 4.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel4Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel4Risk.Click
        Try
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel4RiskStatus = "Hide"
                Me.BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel4RiskStatus = "Show"
                Me.BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(252, 115, 0)
            End If
            ShowHideTVNodesLevel4RiskResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 5 toggle; its Show colour equals image-list entry 5.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel5Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel5Risk.Click
        Try
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel5RiskStatus = "Hide"
                Me.BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel5RiskStatus = "Show"
                Me.BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(255, 0, 0)
            End If
            ShowHideTVNodesLevel5RiskResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a detached node may return when one filter is switched to Show. It first
    ''' requires that node's risk-level filter to be Show; risk 00, or any level not listed, leaves
    ''' the result False, so such nodes are never re-attached by a toggle. It then checks only the
    ''' filters the pressed button did not just set.
    ''' </summary>
    Function GetShowStatus(strObjectStatus As String, strTestRiskLevel As String, intTestResult As Integer, strButtonPressed As String) As Boolean
        Dim blnShow As Boolean = False
        Try
            'Check the RiskLevel
            Select Case strTestRiskLevel
                Case "00"
                Case "01"
                    If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                        blnShow = True
                    End If
                Case "02"
                    If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                        blnShow = True
                    End If
                Case "03"
                    If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                        blnShow = True
                    End If
                Case "04"
                    If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                        blnShow = True
                    End If
                Case "05"
                    If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                        blnShow = True
                    End If
            End Select
            If blnShow = True Then
                Select Case strButtonPressed
                    ' The disabled filter is already Show whenever this is called, so only the
                    ' zero-result filter can still keep the node out.
                    Case "TestDisabled"
                        'Check if TestResult = 0
                        If intTestResult = 0 Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                blnShow = True
                            Else
                                blnShow = False
                            End If
                        Else
                            blnShow = True
                        End If

                    ' The zero-result filter is already Show here, so only the disabled-object
                    ' filter matters; status D marks a disabled object.
                    Case "TestZero"
                        If strObjectStatus = "D" Then
                            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blnShow = True
                            Else
                                blnShow = False
                            End If
                        Else
                            blnShow = True
                        End If
                    ' Risk buttons: a node that has a zero result and is also disabled needs both
                    ' filters on Show, a node with only one of these conditions needs that one
                    ' filter, and any other node shows. Example: risk 03, result 0, status empty,
                    ' with zero results hidden, returns False even though level 3 was just shown.
                    Case Else
                        If intTestResult = 0 And strObjectStatus = "D" Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" And strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blnShow = True
                            Else
                                blnShow = False
                            End If
                        ElseIf intTestResult = 0 Or strObjectStatus = "D" Then
                            ' Only one of the two tests below can be true here, because the case
                            ' where both hold was handled above, so the second If never overrides
                            ' the first.
                            If intTestResult = 0 Then
                                If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                    blnShow = True
                                Else
                                    blnShow = False
                                End If
                            End If
                            If strObjectStatus = "D" Then
                                If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                    blnShow = True
                                Else
                                    blnShow = False
                                End If
                            End If
                        Else
                            blnShow = True
                        End If

                End Select

            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try
        Return blnShow
    End Function
    ''' <summary>
    ''' Applies the disabled-object filter. Showing re-attaches, under each recorded parent, only
    ''' disabled nodes that are currently detached and pass every other filter, then sorts with
    ''' SortNodesByName because Add appends at the end. Hiding detaches every disabled node whatever
    ''' the other filters say. Either way, the group nodes are then adjusted to whether they still
    ''' have children.
    ''' </summary>
    Sub ShowHideTVDisabledObjects()
        Try
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "TestDisabled") = True Then
                        ' The IsVisible check keeps a node that is already in the tree from being
                        ' added a second time, which TreeNodeCollection.Add refuses for a node
                        ' that already has an owner.
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.ObjectStatus = "D" Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.ObjectStatus = "D" Then
                        ' Remove detaches the node from whichever parent holds it. The node and
                        ' its parent stay recorded for later.
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the zero-result filter with the same show-then-sort or hide pattern. Example:
    ''' showing zero results brings back empty age buckets (risk 01) and OUs without members (risk
    ''' 03), but only for risk levels whose own filter is Show and only if the node is not disabled
    ''' or disabled objects are shown.
    ''' </summary>
    Sub ShowHideTVNodesTestZeroResults()
        Try
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "TestZero") = True Then
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.TestResult = 0 Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If

                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestResult = 0 Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 1 filter. In this form, risk 01 covers every OU that has members and every age bucket,
    ''' so hiding level 1 empties the Members By OU, Created and Changed groups, and
    ''' ShowHideEmptyParentNodes then detaches the groups left without children. Group nodes carry
    ''' risk 00, so a risk toggle never detaches them directly.
    ''' </summary>
    Sub ShowHideTVNodesLevel1RiskResults()
        Try
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel1") = True Then
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.TestRiskLevel = "01" Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If

                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "01" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 2 filter. No node built by this form uses risk 02, 04 or 05, so those toggles move no
    ''' test node. They still change later GetShowStatus decisions and run the group pass.
    ''' </summary>
    Sub ShowHideTVNodesLevel2RiskResults()
        Try
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel2") = True Then
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.TestRiskLevel = "02" Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If

                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "02" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 3 filter. Risk 03 marks OUs without members. These start detached because their result
    ''' is 0, so showing level 3 brings them back only while zero results are also shown.
    ''' </summary>
    Sub ShowHideTVNodesLevel3RiskResults()
        Try
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel3") = True Then
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.TestRiskLevel = "03" Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If

                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "03" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 4 filter, the same pattern keyed on TestRiskLevel 04.
    ''' </summary>
    Sub ShowHideTVNodesLevel4RiskResults()
        Try
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel4") = True Then
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.TestRiskLevel = "04" Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If

                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "04" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 5 filter, the same pattern keyed on TestRiskLevel 05.
    ''' </summary>
    Sub ShowHideTVNodesLevel5RiskResults()
        Try
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel5") = True Then
                        If clPCTVTestResultNodes.IsVisible = False And clPCTVTestResultNodes.TestRiskLevel = "05" Then
                            clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                            clPCTVTestResultNodes.IsVisible = True
                        End If

                    End If
                Next
                'Sort the Nodes
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                Dim clPCTVTestResultNodes As PCTVTestResultNodes
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "05" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps group nodes (test number 0) in step with their children. A detached group that has
    ''' regained children is re-attached, and an attached group with no children left is detached. A
    ''' child re-added by a toggle goes into its group's Nodes even while the group is detached,
    ''' which is what the first test sees. The root has no recorded parent, so the IsNothing check
    ''' keeps it in place.
    ''' </summary>
    Sub ShowHideEmptyParentNodes()
        Try
            Dim clPCTVTestResultNodes As PCTVTestResultNodes
            For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                ' GetNodeCount(True) counts the whole subtree, and the callers have already
                ' re-attached children, so one pass in list order is enough for this two-level
                ' tree.
                If clPCTVTestResultNodes.IsVisible = False And Convert.ToInt64(clPCTVTestResultNodes.TestNumber) = 0 And clPCTVTestResultNodes.tvNode.GetNodeCount(True) > 0 Then
                    clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                    clPCTVTestResultNodes.IsVisible = True
                End If
                If clPCTVTestResultNodes.IsVisible = True And Convert.ToInt64(clPCTVTestResultNodes.TestNumber) = 0 And clPCTVTestResultNodes.tvNode.GetNodeCount(True) = 0 And IsNothing(clPCTVTestResultNodes.tvParentNode) = False And clPCTVTestResultNodes.tvNode.Name <> "04.00.01.00.00" Then
                    clPCTVTestResultNodes.tvParentNode.Nodes.Remove(clPCTVTestResultNodes.tvNode)
                    clPCTVTestResultNodes.IsVisible = False
                End If
            Next
            ' Sorting lays every row out again: Mono's TreeView misplaces rows after removals.
            TvTestResults.TreeViewNodeSorter = New SortNodesByName
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one member row whose seven cells follow the member layout: padded row number, OU name,
    ''' member name, class, status, changed, created. The number is left-padded to five characters,
    ''' so 7 becomes four spaces followed by 7.
    ''' </summary>
    Sub InsertOrganizationalUnitObjectRowInListView(strOUName As String, clOrganizationalUnitsMembers As ClassOrganizationalUnitsMembers, intRowIterator As Integer)
        Try
            Dim lvItem As New ListViewItem(intRowIterator.ToString.PadLeft(5))
            lvItem.SubItems.Add(strOUName)
            lvItem.SubItems.Add(clOrganizationalUnitsMembers.Name)
            lvItem.SubItems.Add(clOrganizationalUnitsMembers.SchemaClassName)
            lvItem.SubItems.Add(clOrganizationalUnitsMembers.Status)
            lvItem.SubItems.Add(clOrganizationalUnitsMembers.whenChanged)
            lvItem.SubItems.Add(clOrganizationalUnitsMembers.whenCreated)
            lvOrganizationalUnitInformation.Items.Add(lvItem)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one OU row in the OU layout. # Members is the number of GUIDs linked to the OU during
    ''' Load, turned into text, so it reads 0 for an OU with no matched members.
    ''' </summary>
    Sub InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes As ClassOrganizationalUnitsAttributes, intRowIterator As Integer)
        Try
            Dim lvItem As New ListViewItem(intRowIterator.ToString.PadLeft(5))
            lvItem.SubItems.Add(clOrganizationalUnitsAttributes.Name)
            lvItem.SubItems.Add(clOrganizationalUnitsAttributes.Description)
            lvItem.SubItems.Add(clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID.Count)
            lvItem.SubItems.Add(clOrganizationalUnitsAttributes.DistinguishedName)
            lvItem.SubItems.Add(clOrganizationalUnitsAttributes.whenChanged)
            lvItem.SubItems.Add(clOrganizationalUnitsAttributes.whenCreated)
            lvOrganizationalUnitInformation.Items.Add(lvItem)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every OU in the current order of the shared list, numbering rows from 1; with no OUs
    ''' it returns and leaves the list empty. The columns must already be set, because the rows do
    ''' not create them.
    ''' </summary>
    Sub ShowOrganizationalUnitsInListView()
        Try
            'Insert the Information in the ListView
            If lstClOrganizationalUnitsAttributes.Count = 0 Then
                Exit Sub
            End If
            Dim intItemCounter As Integer = 1
            For Each clOrganizationalUnitsAttributes As ClassOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                InsertOrganizationalUnitRowInListView(clOrganizationalUnitsAttributes, intItemCounter)
                intItemCounter += 1
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the detail list by the clicked column: clicking the same column again flips the
    ''' direction, and a new column starts ascending. Example: clicking # Members twice sorts
    ''' ascending and then descending with the number comparer. With no rows nothing changes and the
    ''' clicked column is not recorded as the last one.
    ''' </summary>
    Private Sub lvOrganizationalUnitInformation_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvOrganizationalUnitInformation.ColumnClick
        Try
            ' Get the new sorting column.
            lvOrganizationalUnitSortColumn = e.Column
            Dim sort_order As System.Windows.Forms.SortOrder
            Dim new_sort_column As String = lvOrganizationalUnitInformation.Columns(lvOrganizationalUnitSortColumn).Text

            ' Figure out the new sorting order.
            If (lvOrganizationalUnitInformation.Items.Count > 0) Then
                If (lvOrganizationalUnitLastSortColumn = lvOrganizationalUnitSortColumn) Then
                    ' Reverse the current sort direction for this column.
                    If (lvOrganizationalUnitInformation.Sorting = SortOrder.Ascending) Then
                        sort_order = SortOrder.Descending
                    Else
                        sort_order = SortOrder.Ascending
                    End If
                Else
                    ' Sort a new column in ascending order.
                    sort_order = SortOrder.Ascending
                End If

                ' Display the new sort order.
                lvOrganizationalUnitInformation.Sorting = sort_order
                ' Only row 0 is tested, so the comparer chosen for the column assumes every row
                ' holds the same kind of value there.
                If IsNumeric(lvOrganizationalUnitInformation.Items(0).SubItems(lvOrganizationalUnitSortColumn).Text) Then
                    lvOrganizationalUnitInformation.ListViewItemSorter = New ListViewItemComparer_Number(lvOrganizationalUnitSortColumn, lvOrganizationalUnitInformation.Sorting)
                Else
                    lvOrganizationalUnitInformation.ListViewItemSorter = New ListViewItemComparer_String(lvOrganizationalUnitSortColumn, lvOrganizationalUnitInformation.Sorting)
                End If
                lvOrganizationalUnitInformation.Sort()
                ' Save the new sort column number.
                lvOrganizationalUnitLastSortColumn = lvOrganizationalUnitSortColumn
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the tree: a root showing the OU count, then the OU total node and three groups. The
    ''' groups pass -1, so their text shows no count. With no OUs only the root is added.
    ''' </summary>
    Sub ShowOrganizationalUnitsTestResults()
        Try
            'Insert the data in the treeview
            Me.TvTestResults.Nodes.Clear()
            Dim intOrganizationalUnitsCount As Integer = lstClOrganizationalUnitsAttributes.Count
            Dim tnTwnOrganizationalUnitsTestResultNode As TreeNode = InsertNodeInTreeViewTestResults(Nothing, "05.00.00.00.00", "Organizational Units", "F", intOrganizationalUnitsCount)
            'Exit the sub if the Number of OU's is < 1
            If intOrganizationalUnitsCount > 0 Then
                ' Builds node 05.01.00.01.00 directly under the root. Its risk part 00 gives it
                ' the neutral icon, and GetShowStatus never approves risk 00, so it is only ever
                ' attached here; its count is above zero on this branch.
                GetTestResults(tnTwnOrganizationalUnitsTestResultNode, "05.01.00.01", "OU's")
            Else
                Exit Sub
            End If

            ' The three group IDs end in .00.00.00, which the selection handler treats as groups;
            ' only Members By OU is given a view of its own.
            Dim tnTwnOrganizationalUnitsByMembers As TreeNode = InsertNodeInTreeViewTestResults(tnTwnOrganizationalUnitsTestResultNode, "05.02.00.00.00", "Members By OU", "", -1)
            GetTestResults(tnTwnOrganizationalUnitsByMembers, "05.02.00", "Members By OU")

            Dim tnTwnOrganizationalUnitsByCreated As TreeNode = InsertNodeInTreeViewTestResults(tnTwnOrganizationalUnitsTestResultNode, "05.03.00.00.00", "Created", "", -1)
            GetTestResults(tnTwnOrganizationalUnitsByCreated, "05.03.00", "Created")

            Dim tnTwnOrganizationalUnitsByChanged As TreeNode = InsertNodeInTreeViewTestResults(tnTwnOrganizationalUnitsTestResultNode, "05.04.00.00.00", "Changed", "", -1)
            GetTestResults(tnTwnOrganizationalUnitsByChanged, "05.04.00", "Changed")


        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a node from a five-part ID such as 05.03.00.02.01 (class 05, attribute 03, attribute
    ''' risk 00, test number 02, test risk 01) and records it in lstPCTVTestResultNodes. An ID with
    ''' fewer than five parts makes the array index throw; the Catch logs it and the node is
    ''' returned unrecorded. The node is returned even when not attached, so callers can still hang
    ''' children on it.
    ''' </summary>
    Function InsertNodeInTreeViewTestResults(tvParentNode As TreeNode, strTestID As String, strNodeText As String, strObjectStatus As String, intTestResul As Integer, Optional strInfoForNodeTag As String = "") As TreeNode
        Dim tnTwnTestResultNode As New TreeNode
        Try
            Dim strArrTestIDParts() As String = strTestID.Split(New Char() {"."c})
            Dim strTestClasse As String = strArrTestIDParts(0)
            Dim strTestAttribute As String = strArrTestIDParts(1)
            Dim strTestAttributeRiskLevel As String = strArrTestIDParts(2)
            Dim strTestNumber As String = strArrTestIDParts(3)
            Dim strTestRiskLevel As String = strArrTestIDParts(4)

            Dim blnIsVisible As Boolean
            ' No parent: a top-level node with the neutral icon, always attached. Its label is
            ' used as given, without a count.
            If IsNothing(tvParentNode) Then
                tnTwnTestResultNode.Name = strTestID
                tnTwnTestResultNode.Text = strNodeText
                tnTwnTestResultNode.Tag = strInfoForNodeTag
                tnTwnTestResultNode.SelectedImageIndex = 0
                tnTwnTestResultNode.ImageIndex = 0
                Me.TvTestResults.Nodes.Add(tnTwnTestResultNode)
                blnIsVisible = True
            Else
                ' Test number 0 marks a group: neutral icon, plus a bracketed count unless
                ' intTestResul is negative. Example: Created with -1 stays Created, while a result
                ' of 4 would read Created [4].
                If Convert.ToInt64(strTestNumber) = 0 Then
                    tnTwnTestResultNode.Name = strTestID
                    tnTwnTestResultNode.Text = strNodeText
                    tnTwnTestResultNode.Tag = strInfoForNodeTag
                    tnTwnTestResultNode.SelectedImageIndex = 0
                    tnTwnTestResultNode.ImageIndex = 0
                    If intTestResul >= 0 Then
                        tnTwnTestResultNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tnTwnTestResultNode.Text = strNodeText
                    End If
                Else
                    ' A test node: the label followed by the result in brackets, prefixed by the
                    ' object status when one is given, so a status of D, label X and result 3 give
                    ' [D] X [3]. The icon comes from the test risk part, and a level not listed
                    ' keeps icon 0.
                    tnTwnTestResultNode.Name = strTestID
                    tnTwnTestResultNode.Tag = strInfoForNodeTag
                    tnTwnTestResultNode.SelectedImageIndex = 0
                    tnTwnTestResultNode.ImageIndex = 0
                    If strObjectStatus.Length > 0 Then
                        tnTwnTestResultNode.Text = "[" & strObjectStatus & "] " & strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tnTwnTestResultNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    End If
                    Select Case strTestRiskLevel
                        Case "00"
                            tnTwnTestResultNode.ImageIndex = 0
                            tnTwnTestResultNode.SelectedImageIndex = 0
                        Case "01"
                            tnTwnTestResultNode.ImageIndex = 1
                            tnTwnTestResultNode.SelectedImageIndex = 1
                        Case "02"
                            tnTwnTestResultNode.ImageIndex = 2
                            tnTwnTestResultNode.SelectedImageIndex = 2
                        Case "03"
                            tnTwnTestResultNode.ImageIndex = 3
                            tnTwnTestResultNode.SelectedImageIndex = 3
                        Case "04"
                            tnTwnTestResultNode.ImageIndex = 4
                            tnTwnTestResultNode.SelectedImageIndex = 4
                        Case "05"
                            tnTwnTestResultNode.ImageIndex = 5
                            tnTwnTestResultNode.SelectedImageIndex = 5
                    End Select
                End If
                ' Groups are always attached, and their parent is expanded so they are visible.
                ' Test nodes attach only when the object status is empty or E and the result is
                ' above zero. Disabled objects and zero results start detached, and the filter
                ' toggles can attach them later through the recorded parent.
                If Convert.ToInt64(strTestNumber) = 0 Then
                    tvParentNode.Nodes.Add(tnTwnTestResultNode)
                    blnIsVisible = True
                    If tvParentNode.IsExpanded = False Then
                        tvParentNode.Expand()
                    End If
                Else
                    If strObjectStatus = "" Or strObjectStatus = "E" Then
                        If intTestResul > 0 Then
                            tvParentNode.Nodes.Add(tnTwnTestResultNode)
                            blnIsVisible = True
                        Else
                            blnIsVisible = False
                        End If
                    Else
                        blnIsVisible = False
                    End If
                End If
            End If
            ' Every node is recorded, attached or not, with its parent, ID parts, result and
            ' visibility; the show/hide routines work only from these records.
            Dim clPCTVTestResultNodes As New PCTVTestResultNodes
            clPCTVTestResultNodes.tvParentNode = tvParentNode
            clPCTVTestResultNodes.tvNode = tnTwnTestResultNode
            clPCTVTestResultNodes.ObjectStatus = strObjectStatus
            clPCTVTestResultNodes.ClasseNumber = strTestClasse
            clPCTVTestResultNodes.AttributeNumber = strTestAttribute
            clPCTVTestResultNodes.AttributeRiskLevel = strTestAttributeRiskLevel
            clPCTVTestResultNodes.TestNumber = strTestNumber
            clPCTVTestResultNodes.TestRiskLevel = strTestRiskLevel
            clPCTVTestResultNodes.TestResult = intTestResul
            clPCTVTestResultNodes.IsVisible = blnIsVisible
            lstPCTVTestResultNodes.Add(clPCTVTestResultNodes)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try
        Return tnTwnTestResultNode
    End Function

    ''' <summary>
    ''' Builds the test nodes under one group, picked by the first eight characters of strTestID.
    ''' Each branch reads the shared OU list, so the OU GUID lists must be filled before this runs.
    ''' </summary>
    Sub GetTestResults(tvParentNode As TreeNode, strTestID As String, strTestDescription As String)
        Try
            Select Case strTestID.Substring(0, 8)
                Case "05.01.00"
                    Dim intAllOrganizationalUnitsCount As Integer = lstClOrganizationalUnitsAttributes.Count
                    ' Appending .00 completes a five-part ID whose test risk is 00, giving the
                    ' neutral icon.
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".00", strTestDescription, "", intAllOrganizationalUnitsCount)
                Case "05.02.00"
                    ' Each OU gets a node numbered by its position in the OU list, which is sorted
                    ' by OU at load, padded to five digits: the 7th becomes 00007, giving
                    ' 05.02.00.00007.01. Test risk 01 marks an OU with members and 03 one without.
                    ' The OU value goes into the Tag so selecting the node finds the OU again. The
                    ' padding covers counters up to 99999.
                    Dim intOUCounter As Integer = 0
                    Dim strOUCounterWithCorrectLength As String
                    Dim intOUObjectsCount As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        intOUObjectsCount = clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID.Count
                        If intOUObjectsCount > 0 Then
                            intOUCounter += 1
                            strOUCounterWithCorrectLength = New String("0"c, 5 - intOUCounter.ToString.Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strOUCounterWithCorrectLength & intOUCounter.ToString & ".01", clOrganizationalUnitsAttributes.OU, "", intOUObjectsCount, clOrganizationalUnitsAttributes.OU)
                        Else
                            ' An OU without members gets result 0, so its node starts detached
                            ' until both the zero-result and level 3 filters are Show.
                            intOUCounter += 1
                            strOUCounterWithCorrectLength = New String("0"c, 5 - intOUCounter.ToString.Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strOUCounterWithCorrectLength & intOUCounter.ToString & ".03", clOrganizationalUnitsAttributes.OU, "", intOUObjectsCount, clOrganizationalUnitsAttributes.OU)

                        End If


                    Next
                Case "05.03.00"
                    'Amount of OU's created in the last 1 day period
                    Dim intOUsCount1Day As Integer = 0
                    'Amount of OU's created in the last 7 day period
                    Dim intOUsCount7Days As Integer = 0
                    'Amount of OU's created in the last 30 day period
                    Dim intOUsCount30Days As Integer = 0
                    'Amount of OU's created in the last 90 day period
                    Dim intOUsCount90Days As Integer = 0
                    'Amount of OU's created in the last 180 day period
                    Dim intOUsCount180Days As Integer = 0
                    'Amount OU's created more than 180 day period
                    Dim intOUsCountMoreThan180Days As Integer = 0
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's created in the last 24 hours period
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 1 Then
                            intOUsCount1Day += 1
                            'OU's created in the last 7 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 7 Then
                            intOUsCount7Days += 1
                            'OU's created in the last 30 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 30 Then
                            intOUsCount30Days += 1
                            'OU's created in the last 90 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 90 Then
                            intOUsCount90Days += 1
                            'OU's created in the last 180 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingCreated <= 180 Then
                            intOUsCount180Days += 1
                            'OU's more than 180 Days
                        Else
                            intOUsCountMoreThan180Days += 1
                        End If
                    Next
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intOUsCount1Day)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intOUsCount7Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intOUsCount30Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intOUsCount90Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intOUsCount180Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intOUsCountMoreThan180Days)
                ' Same six buckets for change age, read from NumberOfDaysAfterBeingChanged with
                ' the same limits and node numbering under the Changed group.
                Case "05.04.00"
                    'Amount of OU's changed in the last 1 day period
                    Dim intOUsCount1Day As Integer = 0
                    'Amount of OU's changed in the last 7 day period
                    Dim intOUsCount7Days As Integer = 0
                    'Amount of OU's changed in the last 30 day period
                    Dim intOUsCount30Days As Integer = 0
                    'Amount of OU's changed in the last 90 day period
                    Dim intOUsCount90Days As Integer = 0
                    'Amount of OU's changed in the last 180 day period
                    Dim intOUsCount180Days As Integer = 0
                    'Amount OU's changed more than 180 day period
                    Dim intOUsCountMoreThan180Days As Integer = 0

                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes
                        'OU's changed in the last 24 hours period
                        If clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 1 Then
                            intOUsCount1Day += 1
                            'OU's changed in the last 7 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 7 Then
                            intOUsCount7Days += 1
                            'OU's changed in the last 30 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 30 Then
                            intOUsCount30Days += 1
                            'OU's changed in the last 90 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 90 Then
                            intOUsCount90Days += 1
                            'OU's changed in the last 180 days period
                        ElseIf clOrganizationalUnitsAttributes.NumberOfDaysAfterBeingChanged <= 180 Then
                            intOUsCount180Days += 1
                            'OU's more than 180 Days
                        Else
                            intOUsCountMoreThan180Days += 1
                        End If
                    Next
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intOUsCount1Day)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intOUsCount7Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intOUsCount30Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intOUsCount90Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intOUsCount180Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intOUsCountMoreThan180Days)
            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every edit searches again, because the new text differs from the previous search and so
    ''' forces a fresh result list.
    ''' </summary>
    Private Sub TxtBoxTextToFind_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxTextToFind.TextChanged
        Try
            ExecuteTvFind()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enter reruns the search with unchanged text, which moves to the next match. Marking the key
    ''' handled and suppressed keeps the keypress from reaching the text box.
    ''' </summary>
    Private Sub TxtBoxTextToFind_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBoxTextToFind.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ExecuteTvFind()
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Finds tree nodes whose text contains the box text, ignoring case by upper-casing both sides.
    ''' A fresh search selects the first match and paints the box white, or light red when nothing
    ''' matched. Repeating the same text steps to the next match and wraps: with three matches the
    ''' index goes 0, 1, 2, 0.
    ''' </summary>
    Private Sub ExecuteTvFind()
        Try
            strCurrentTextToSearch = TxtBoxTextToFind.Text.ToUpper

            ' The Count = 0 test makes a repeated text that had no matches search again instead of
            ' indexing an empty list.
            If strCurrentTextToSearch <> strPreviousTextToSearch Or LstNodesThatMatch.Count = 0 Then
                LstNodesThatMatch.Clear()
                intFoundTreeNodeIndex = 0
                LstNodesThatMatch = SearchTheTreeView(Me.TvTestResults, Me.TxtBoxTextToFind.Text.ToUpper)
                If LstNodesThatMatch.Count > 0 Then
                    Me.TxtBoxTextToFind.BackColor = Color.FromArgb(255, 255, 255)
                    Me.TvTestResults.SelectedNode = LstNodesThatMatch(intFoundTreeNodeIndex)
                Else
                    Me.TxtBoxTextToFind.BackColor = Color.FromArgb(255, 192, 192)
                End If
                strPreviousTextToSearch = strCurrentTextToSearch
            Else
                If intFoundTreeNodeIndex < LstNodesThatMatch.Count - 1 Then
                    intFoundTreeNodeIndex += 1
                Else
                    intFoundTreeNodeIndex = 0
                End If
                Me.TvTestResults.SelectedNode = LstNodesThatMatch(intFoundTreeNodeIndex)
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks only nodes currently in the tree, so nodes detached by the filters are not found.
    ''' Results come out in depth-first pre-order, each parent before its children.
    ''' </summary>
    Private Function SearchTheTreeView(TvToBeSearched As TreeView, strTextToSearch As String) As List(Of TreeNode)
        Dim LstLocalNodesThatMatch As New List(Of TreeNode)
        Try
            Dim tnSearchTreeNode As TreeNode
            For Each tnSearchTreeNode In TvToBeSearched.Nodes
                If tnSearchTreeNode.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(tnSearchTreeNode)
                End If
                RecursiveSearch(tnSearchTreeNode, strTextToSearch, LstLocalNodesThatMatch)
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try
        Return LstLocalNodesThatMatch
    End Function

    ''' <summary>
    ''' Checks each child, then descends into it before moving to the next sibling, appending
    ''' matches to the caller's list.
    ''' </summary>
    Private Sub RecursiveSearch(TnTreeNodeToBeSearched As TreeNode, strTextToSearch As String, LstLocalNodesThatMatch As List(Of TreeNode))
        Try
            Dim tnSearchTreeNode As TreeNode
            For Each tnSearchTreeNode In TnTreeNodeToBeSearched.Nodes
                If tnSearchTreeNode.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(tnSearchTreeNode)
                End If
                RecursiveSearch(tnSearchTreeNode, strTextToSearch, LstLocalNodesThatMatch)
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passing 0 as wParam makes the hint disappear once the box has focus; it is drawn only while
    ''' the box is empty.
    ''' </summary>
    Private Sub SetCueText(control As Control, text As String)
        Try
            SendMessage(control.Handle, EM_SETCUEBANNER, 0, text)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the list view columns for one of two layouts: OUInformationColumns for OU rows, and
    ''' any other value for member rows. Each width is a share of the list view's width at the time
    ''' of the call, raised to the measured minimum; at 1000 pixels, OU Name gets 200 unless its
    ''' minimum is larger.
    ''' </summary>
    Sub SetOrganizationalUnitsInformationListViewColumns(strColumnsToShow As String)
        Try
            'Clear list view columns
            Me.lvOrganizationalUnitInformation.Columns.Clear()
            Dim intColWidthSize As Integer
            If strColumnsToShow = "OUInformationColumns" Then
                Me.lvOrganizationalUnitInformation.View = View.Details
                Me.lvOrganizationalUnitInformation.Columns.Add("#", intLVOrganizationalUnitInfoColumn00MinSize, HorizontalAlignment.Right)
                ' Convert.ToInt64 rounds to the nearest whole number, with halves going to even,
                ' so 1003 times 0.2, which is 200.6, becomes 201.
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.2)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn01MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn01MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("OU Name", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.2)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn02MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn02MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Description", intColWidthSize, HorizontalAlignment.Left)
                ' The # Members share is small, 40 pixels at a width of 1000, so its measured
                ' minimum usually decides the width.
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.04)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn03MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn03MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("# Members", intColWidthSize, HorizontalAlignment.Right)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.2)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn04MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn04MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("DistinguishedName", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.11)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn05MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn05MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Changed", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.11)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn06MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn06MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Created", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = 0
                ' The zero-width ObjectGUID column lands at index 7 and is removed right after,
                ' leaving columns 0 to 6 in the order InsertOrganizationalUnitRowInListView fills
                ' them.
                Me.lvOrganizationalUnitInformation.Columns.Add("ObjectGUID", intColWidthSize, HorizontalAlignment.Left)

                Me.lvOrganizationalUnitInformation.Columns.RemoveAt(7)

            Else
                ' Member layout: #, OU Name, Member Name, Type, Status, Changed and Created, the
                ' order InsertOrganizationalUnitObjectRowInListView fills.
                Me.lvOrganizationalUnitInformation.View = View.Details
                Me.lvOrganizationalUnitInformation.Columns.Add("#", intLVOrganizationalUnitInfoColumn00MinSize, HorizontalAlignment.Right)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.2)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn01MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn01MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("OU Name", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.2)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn011MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn011MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Member Name", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.1)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn021MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn021MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Type", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.1)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn031MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn031MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Status", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.11)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn04MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn04MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Changed", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = Convert.ToInt64(Me.lvOrganizationalUnitInformation.Width * 0.11)
                If intColWidthSize < intLVOrganizationalUnitInfoColumn05MinSize Then
                    intColWidthSize = intLVOrganizationalUnitInfoColumn05MinSize
                End If
                Me.lvOrganizationalUnitInformation.Columns.Add("Created", intColWidthSize, HorizontalAlignment.Left)
                intColWidthSize = 0
                Me.lvOrganizationalUnitInformation.Columns.Add("ObjectGUID", intColWidthSize, HorizontalAlignment.Left)
                ' As in the OU layout, index 7 is the ObjectGUID column just added, so seven
                ' columns remain.
                Me.lvOrganizationalUnitInformation.Columns.RemoveAt(7)
            End If
            ' Sorting goes back to None on every rebuild, so the next header click sorts ascending
            ' even on the column clicked last.
            Me.lvOrganizationalUnitInformation.Sorting = SortOrder.None
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Select All and Copy act on whichever control opened the context menu, through the shared
    ''' list-view helpers.
    ''' </summary>
    Private Sub tsmiSelectAll_Click(sender As Object, e As EventArgs) Handles tsmiSelectAll.Click
        Try
            SelectAllLVItems(cmdGroupTestResults.SourceControl)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs) Handles tsmiCopy.Click
        Try
            CopyLVItemsToClipboard(cmdGroupTestResults.SourceControl, 1)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
End Class
