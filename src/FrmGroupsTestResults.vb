''' <summary>
''' Shows the group test results for the chosen inventory. On load it reads the directory objects
''' and the group attributes into two lists. It then builds a tree of tests whose node names encode
''' class, attribute, attribute risk, test number and test risk, and lists every group in the upper
''' list view. Selecting a tree node refills the group list with the groups that fit that test, and
''' selecting a group row fills the lower list with that group's members and the groups it belongs
''' to. Every tree node is also recorded in lstPCTVTestResultNodes with its parent and a visibility
''' flag, so the filter buttons detach and reattach nodes through GetShowStatus instead of
''' rebuilding the tree. Both data lists must be filled, and the group columns built, before either
''' view is filled.
''' </summary>
Public Class FrmGroupsTestResults

    ''' <summary>
    ''' Column last clicked in the group list and the one before it. LvGroupInformation_ColumnClick
    ''' compares the two, so a second click on the same column reverses the order instead of
    ''' starting ascending again. Both start at 0, so the very first click on the row-number column
    ''' is treated as a repeat; because Sorting is None at that point it still resolves to
    ''' ascending.
    ''' </summary>
    Private lvGroupInformationSortColumn As Integer = 0
    Private lvGroupInformationLastSortColumn As Integer = 0
    ''' <summary>
    ''' The same pair of sort-column values for the member list, used the same way by
    ''' LvGroupMemberInfo_ColumnClick and kept apart so each list remembers its own last column.
    ''' </summary>
    Private lvGroupMemberInformationSortColumn As Integer = 0
    Private lvGroupMemberInformationLastSortColumn As Integer = 0
    ''' <summary>
    ''' GUID of the group row last selected in the group list. It is read from sub-item 9 of that
    ''' row, which stays on the row after its column is removed, and PutMembersInListView matches it
    ''' against ObjectGUID to find the group whose members to show.
    ''' </summary>
    Private strSelectedGroupObjectGUID As String
    ''' <summary>
    ''' Directory objects loaded once on form load. The Groups by User branch of the tree is built
    ''' by walking this list for user objects, and selecting one of those nodes finds the object
    ''' again here by distinguished name.
    ''' </summary>
    Private lstADObjectInfo As List(Of PublicVariables.ClassADObjectInfo)
    ''' <summary>
    ''' Primary group IDs read by GetPrimaryGroupUserStats, where each one is compared with the end
    ''' of every group SID.
    ''' </summary>
    Private lstOfUniquePrimaryGroupIDs As List(Of String)
    ''' <summary>
    ''' Attributes of every group, filled once on load. Every tree count and every list refill walks
    ''' this list in order, so its order fixes both the row order in the group list and the counter
    ''' built into the names of per-group tree nodes.
    ''' </summary>
    Private lstDomainGroupsAttributes As List(Of PublicVariables.ClassGroupAttributes)
    ''' <summary>
    ''' Shared loop variable. The For Each loops in this form that name it without an As clause
    ''' assign it, so after such a loop it holds the last group visited and says nothing about any
    ''' selection.
    ''' </summary>
    Private clGroupAttributes As PublicVariables.ClassGroupAttributes
    ''' <summary>
    ''' Scratch fields that PutMembersInListView sets while it builds each member row; each holds
    ''' only the entry for the row being built at that moment.
    ''' </summary>
    Private clClassGroupMember As PublicVariables.ClassGroupMember
    Private clClassGroupMemberOf As PublicVariables.ClassGroupMemberOf
    ''' <summary>
    ''' Minimum widths for the nine visible group columns, measured at field creation as the pixel
    ''' width of sample text in Consolas 9.75. Columns 01 to 04 use their header text, while 00 and
    ''' 05 to 08 use runs of 6, 10, 12, 20 and 20 spaces. SetGroupInformationListViewColumns never
    ''' makes a column narrower than its minimum, and the member list reuses the row-number minimum.
    ''' </summary>
    Private intLVGroupInfoColumn00MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(6)))
    Private intLVGroupInfoColumn01MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Group"))
    Private intLVGroupInfoColumn02MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Type"))
    Private intLVGroupInfoColumn03MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Description"))
    Private intLVGroupInfoColumn04MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Distinguished Name"))
    Private intLVGroupInfoColumn05MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(10)))
    Private intLVGroupInfoColumn06MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(12)))
    Private intLVGroupInfoColumn07MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    Private intLVGroupInfoColumn08MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    ''' <summary>
    ''' Tree icons indexed by test risk level. InsertNodeInTreeViewTestResults maps the risk values
    ''' "00" to "05" onto indices 0 to 5, so the order of the Add calls in the Load handler is part
    ''' of that mapping and must be kept.
    ''' </summary>
    Private imglstLVImageList As New ImageList
    ''' <summary>
    ''' One record per tree node created, in creation order, holding the node, its parent, its
    ''' object status, the five parts of its test ID, its count and whether it is attached. The
    ''' filters walk this list rather than the tree, because a hidden node is detached and can no
    ''' longer be reached from TvTestResults.Nodes.
    ''' </summary>
    Private lstPCTVTestResultNodes As New List(Of PublicVariables.PCTVTestResultNodes)

    'TextBox Search Variables
    Private LstNodesThatMatch As New List(Of TreeNode)
    ''' <summary>
    ''' Search state: the upper-cased text of the last search, the nodes it matched (the list
    ''' declared above) and the position reached within them. ExecuteTvFind compares the current
    ''' text with the previous text to decide between searching again and stepping to the next
    ''' match.
    ''' </summary>
    Private strCurrentTextToSearch As String = ""
    Private strPreviousTextToSearch As String = ""
    Private intFoundTreeNodeIndex As Integer = 0
    ''' <summary>
    ''' Edit control message that sets the grey placeholder text shown while the search box is
    ''' empty.
    ''' </summary>
    Private Const EM_SETCUEBANNER = &H1501

    ''' <summary>
    ''' lParam is marshalled as a wide string, so the cue text is passed straight in as a managed
    ''' String with no manual buffer handling.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lParam As String) As Int32
    End Function

    ''' <summary>
    ''' Builds the form in a fixed order: visual settings and icons, then both column sets, then the
    ''' inventory ID, then the two data lists, and only then the group rows and the tree, since both
    ''' read lstDomainGroupsAttributes. Any exception skips the remaining steps and is logged.
    ''' FrmMain.EnableAllButtons sits after the Try block, so the main form's buttons are re-enabled
    ''' even when loading fails part way.
    ''' </summary>
    Private Sub FrmGroupsTestResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Application.EnableVisualStyles()

            'Set the search box cue text
            SetCueText(TxtBoxTextToFind, "Search Results...")

            'Load Form Controls Tooltips
            LoadFormControlsToolTips()

            'Make controls less sloppy with regards to resizing...
            Extensions.DoubleBuffered(SplitContainerGroupsInformation.Panel1, True)
            ' Double buffering both split panels and both list views reduces flicker while they
            ' are resized or refilled.
            Extensions.DoubleBuffered(lvGroupInformation, True)
            Extensions.DoubleBuffered(SplitContainerGroupsInformation.Panel2, True)
            Extensions.DoubleBuffered(lvGroupMemberInfo, True)

            'Make LvResult Icons
            Dim intSizeOfGlyph As Integer = 64
            ' Glyphs are drawn at 64 pixels, and the image list then scales each one to the 22 by
            ' 22 size set below, so icons are downsampled from a larger drawing rather than drawn
            ' at icon size.
            Dim intSizeOfIcon As Integer = 22

            imglstLVImageList.ImageSize = New Size(intSizeOfIcon, intSizeOfIcon)
            imglstLVImageList.ColorDepth = ColorDepth.Depth32Bit
            ' Index 0 serves the root, every grouping node and leaves at risk "00". Indices 1 to 5
            ' use the same colours that the five risk filter buttons get back when switched to
            ' Show, so each button matches its icon.
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE0E3), "Segoe MDL2 Assets", intSizeOfGlyph, Color.White)) 'TestZero
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE904), "Segoe MDL2 Assets", intSizeOfGlyph, Color.FromArgb(0, 255, 0))) 'TestLevel1Risk - Reduced
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE905), "Segoe MDL2 Assets", intSizeOfGlyph, Color.FromArgb(175, 213, 16))) 'TestLevel2Risk - Low
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE906), "Segoe MDL2 Assets", intSizeOfGlyph, Color.FromArgb(255, 235, 44))) 'TestLevel3Risk - Medium
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE907), "Segoe MDL2 Assets", intSizeOfGlyph, Color.FromArgb(252, 115, 0))) 'TestLevel4Risk - High

            'TestLevel5Risk - Critical
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE908), "Segoe MDL2 Assets", intSizeOfGlyph, Color.FromArgb(255, 0, 0)))

            ' The tree takes its icons from this list, so the ImageIndex values set on nodes refer
            ' to the six images just added.
            TvTestResults.ImageList = imglstLVImageList

            'Clear and set list view columns
            SetGroupInformationListViewColumns()

            'Clear and set list view columns
            SetGroupMemberInforListViewColumns()

            ' The inventory ID is refreshed only when the main form has forests listed; with an
            ' empty list the earlier lngIDInventory value is kept. Both main form combo boxes need
            ' a selected item here, otherwise ToString on Nothing throws and the rest of loading
            ' is skipped into the Catch.
            If FrmMain.CbInventoryForests.Items.Count > 0 Then
                'Get Inventory ID
                lngIDInventory = GetSelectedInventoryID(FrmMain.CbInventoryForests.SelectedItem.ToString.Trim, FrmMain.CBInventoryDatesByForest.SelectedItem.ToString.Trim)
                Dim lngTest = CInt(lngIDInventory)
            End If

            'Get ObjectInfo into list
            lstADObjectInfo = New List(Of PublicVariables.ClassADObjectInfo)
            ' lstADObjectInfo must be filled before the group properties are read, because it is
            ' passed to GetGroupProperties as an argument.
            lstADObjectInfo = GetADObjectInfo()

            'Get Group Attributes
            lstDomainGroupsAttributes = New List(Of PublicVariables.ClassGroupAttributes)
            ' The list returned here drives every view below: the first list of group rows, every
            ' tree count, every list refill and the member list.
            lstDomainGroupsAttributes = GetGroupProperties(True, lstADObjectInfo)

            'Populate the List View Control
            ShowGroupsInListView()

            'Get Group tests performed
            ShowGroupTestResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

        'End of procedure...
        FrmMain.EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Attaches hover text to the seven filter buttons; the Load handler calls it once before any
    ''' data is read.
    ''' </summary>
    Public Sub LoadFormControlsToolTips()

        Try

            TTFormControlsToolTips.SetToolTip(BtnShowHideTVDisabledObjects, "Show / Hide Disabled Objects")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesTestZero, "Show / Hide tests with [0] zero results")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel1Risk, "Show / Hide tests with Reduced Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel2Risk, "Show / Hide tests with Low Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel3Risk, "Show / Hide tests with Medium Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel4Risk, "Show / Hide tests with High Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel5Risk, "Show / Hide tests with Critical Risk")

        Catch ex As Exception
            'Error Logging
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the group list for a refill. Both lists lose their rows and their sort order, and
    ''' three zero-width columns are appended to the nine built by
    ''' SetGroupInformationListViewColumns, giving twelve, one for each text that
    ''' InsertRowInGroupListView and InsertUsersGroupInGroupListView write.
    ''' FinalizeFormListViewsPresentation removes the three again once the rows are in, so the two
    ''' must be called as a pair around each refill, as TvTestResults_AfterSelect does.
    ''' </summary>
    Public Sub ResetFormListViews()

        Try

            'Clear list view controls
            lvGroupInformation.Items.Clear()
            lvGroupInformation.Sorting = SortOrder.None
            lvGroupMemberInfo.Items.Clear()
            lvGroupMemberInfo.Sorting = SortOrder.None

            'If the same list view is been populated with the same number of columns, on the fly, after adding or removing columns
            'the code is very likely to crash. If you just wipe the Columns collection and then run Columns.Add repeatedly, once
            'per column, it is less likely to crash. Make sure you completely populate the ListView with all columns and
            'items before starting to add new columns on the same ListView.

            lvGroupInformation.Columns.Add("ObjectGUID", 0)
            lvGroupInformation.Columns.Add("Member", 0)
            lvGroupInformation.Columns.Add("ObjectMemberOfGUID", 0)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the helper columns from the highest index down, 11 then 10 then 9, so each RemoveAt
    ''' still points at the intended column. Rows keep all twelve texts after the columns go, which
    ''' is why LvGroupInformation_SelectedIndexChanged can still read the GUID from sub-item 9. With
    ''' fewer than twelve columns the first RemoveAt throws, nothing is removed and the error is
    ''' logged.
    ''' </summary>
    Public Sub FinalizeFormListViewsPresentation()

        Try

            lvGroupInformation.Columns.RemoveAt(11)
            lvGroupInformation.Columns.RemoveAt(10)
            lvGroupInformation.Columns.RemoveAt(9)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    Private Sub TvTestResults_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TvTestResults.AfterSelect

        Dim strNodeText As String

        Try

            ' Names built in this form have five dot-separated parts and at least 14 characters,
            ' so the 11- and 8-character Substring calls below stay within the text.
            strNodeText = TvTestResults.SelectedNode.Name

            If strNodeText.EndsWith(".00.00") And strNodeText.Substring(0, 11) <> "02.00.01.00" Then
                Exit Sub
            End If

            'Reset List view columns
            ResetFormListViews()

            Select Case strNodeText.Substring(0, 11)

                Case "02.00.01.00"

                    ' Lists every group numbered from 1, the same rows the form shows on load.
                    ShowGroupsInListView()

                    'Distribution
                Case "02.01.01.01"

                    ' The type branches share one pattern: walk lstDomainGroupsAttributes in
                    ' order, test one condition and number the matches consecutively. The strings
                    ' compared must equal the GroupTypeDescription values exactly, including case
                    ' and spacing, or the branch lists nothing.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Local" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.01.01.02"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Domain Local" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.01.01.03"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Global" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.01.01.04"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Universal" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.01.01.05"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Unknown" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                    'Security

                Case "02.02.01.01"

                    ' The security branches mirror the distribution ones above, comparing against
                    ' the "Security - ..." descriptions instead.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Local" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.02.01.02"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Domain Local" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.02.01.03"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Global" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.02.01.04"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Universal" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                Case "02.02.01.05"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Unknown" Then
                            intLvGroupInfoRowInserted += 1
                            InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                        End If

                    Next

                    'Privileged Groups
                Case "02.03.01.01"

                    ' Here a group is chosen when GetPrivilegedGroupConfirmation accepts its SID
                    ' and RID, while the count shown on this test's tree node comes from the
                    ' IsPrivilegedGroup flag in GetTestResults.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If GetPrivilegedGroupConfirmation(.SID, .RID) Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                    'Primary Groups
                Case "02.04.01.01"

                    ' Primary groups are chosen by the IsPrimaryGroup flag, the same flag
                    ' GetTestResults counts, so the number of rows equals the count shown on the
                    ' node.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .IsPrimaryGroup Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                    'Memberships
                Case "02.05.01.01"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .lstClassGroupMember.Count > 0 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.05.01.02"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .lstClassGroupMember.Count = 0 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.05.01.03"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .lstClassGroupMemberOf.Count > 0 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.11.01.01"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingCreated <= 1 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.11.01.02"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingCreated > 1 And .NumberOfDaysAfterBeingCreated <= 7 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.11.01.03"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingCreated > 7 And .NumberOfDaysAfterBeingCreated <= 30 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next
                Case "02.11.01.04"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingCreated > 30 And .NumberOfDaysAfterBeingCreated <= 90 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.11.01.05"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingCreated > 90 And .NumberOfDaysAfterBeingCreated <= 180 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.11.01.06"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingCreated > 180 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.12.01.01"

                    ' Change-age buckets use the same six ranges, applied to
                    ' NumberOfDaysAfterBeingChanged, and match the "02.12.01" counts built in
                    ' GetTestResults.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingChanged <= 1 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.12.01.02"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingChanged > 1 And .NumberOfDaysAfterBeingChanged <= 7 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.12.01.03"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingChanged > 7 And .NumberOfDaysAfterBeingChanged <= 30 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next
                Case "02.12.01.04"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingChanged > 30 And .NumberOfDaysAfterBeingChanged <= 90 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.12.01.05"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingChanged > 90 And .NumberOfDaysAfterBeingChanged <= 180 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                Case "02.12.01.06"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .NumberOfDaysAfterBeingChanged > 180 Then
                                intLvGroupInfoRowInserted += 1
                                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                            End If

                        End With

                    Next

                ' Any other prefix, per-object nodes included, adds no rows at this stage.
                Case Else

            End Select

            'Tests that display Users by Group
            Select Case strNodeText.Substring(0, 8)

                ' Per-object tests read the selected node's Tag, which GetTestResults sets to a
                ' distinguished name. For Users by Group, the group whose distinguished name
                ' equals the Tag is listed without the primary marker.
                Case "02.06.01"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.DistinguishedName = TvTestResults.SelectedNode.Tag Then
                            intLvGroupInfoRowInserted += 1
                            InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, False)
                        End If

                    Next

                Case "02.07.01"

                    Dim intLvGroupInfoRowInserted As Integer = 0
                    ' Finds the directory object whose distinguished name is the node Tag.
                    ' FindIndex returns -1 when none matches, and the list then stays empty.
                    Dim intIndexOfGroupMember As Integer = lstADObjectInfo.FindIndex(Function(F)
                                                                                         Return F.DistinguishedName = TvTestResults.SelectedNode.Tag
                                                                                     End Function)

                    If intIndexOfGroupMember >= 0 Then

                        Dim clADObjectInfo As PublicVariables.ClassADObjectInfo = lstADObjectInfo(intIndexOfGroupMember)

                        For Each clGroupAttributes As PublicVariables.ClassGroupAttributes In lstDomainGroupsAttributes
                            ' A group is listed when any entry of its member list carries the
                            ' object's distinguished name. The " (P)" marker is added when the
                            ' object's PrimaryGroupID equals the group's RID, so only this user's
                            ' own primary group is marked, not every group that is some object's
                            ' primary group.
                            If clGroupAttributes.lstClassGroupMember.FindIndex(Function(F)
                                                                                   Return F.DistinguishedName = clADObjectInfo.DistinguishedName
                                                                               End Function) >= 0 Then
                                intLvGroupInfoRowInserted += 1

                                If clADObjectInfo.PrimaryGroupID = clGroupAttributes.RID Then
                                    InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, True)
                                Else
                                    InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, False)
                                End If

                            End If
                        Next

                    End If

                Case "02.08.01"

                    ' Lists the selected group first, marked when it is a primary group, then
                    ' every group whose Member text contains the selected distinguished name. The
                    ' second pass searches the Member string for that text, and numbering carries
                    ' on from the first pass, so the selected group is row 1 when found.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.DistinguishedName = TvTestResults.SelectedNode.Tag Then
                            intLvGroupInfoRowInserted += 1

                            If clGroupAttributes.IsPrimaryGroup Then
                                InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, True)
                            Else
                                InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, False)
                            End If

                        End If

                    Next

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.Member.IndexOf(TvTestResults.SelectedNode.Tag) >= 0 Then

                            intLvGroupInfoRowInserted += 1
                            InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, False)

                        End If

                    Next

                Case "02.09.01"

                    ' The foreign security principal and computer branches list only the selected
                    ' group, marked when it is a primary group. The counts on their tree nodes
                    ' come from GetTestResults, not from these rows.
                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.DistinguishedName = TvTestResults.SelectedNode.Tag Then
                            intLvGroupInfoRowInserted += 1

                            If clGroupAttributes.IsPrimaryGroup Then
                                InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, True)
                            Else
                                InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, False)
                            End If

                        End If

                    Next

                Case "02.10.01"

                    Dim intLvGroupInfoRowInserted As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.DistinguishedName = TvTestResults.SelectedNode.Tag Then
                            intLvGroupInfoRowInserted += 1

                            If clGroupAttributes.IsPrimaryGroup Then
                                InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, True)
                            Else
                                InsertUsersGroupInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted, False)
                            End If

                        End If

                    Next

                ' Both Selects run for every selection, and the helper columns are then removed
                ' whichever branch added the rows.
                Case Else

            End Select

            'Finalize List View Presentation
            FinalizeFormListViewsPresentation()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                   ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each filter button flips its status string between "Show" and "Hide", turns its icon grey
    ''' when hiding and restores its own colour when showing, then applies the change to the tree.
    ''' The status strings are not fields of this form; GetShowStatus reads all seven of them
    ''' whenever a node is considered for reattaching.
    ''' </summary>
    Private Sub BtnShowHideTVDisabledObjects_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVDisabledObjects.Click

        If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
            strBtnShowHideTVDisabledObjectsStatus = "Hide"
            BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVDisabledObjectsStatus = "Show"
            BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(255, 255, 255)
        End If

        ShowHideTVDisabledObjects()

    End Sub

    ''' <summary>
    ''' The test-zero button controls whether leaves whose count is 0 may be shown.
    ''' </summary>
    Private Sub BtnShowHideTVNodesTestZero_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesTestZero.Click

        If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
            strBtnShowHideTVNodesTestZeroStatus = "Hide"
            BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVNodesTestZeroStatus = "Show"
            BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(255, 255, 255)
        End If

        ShowHideTVNodesTestZeroResults()

    End Sub

    ''' <summary>
    ''' Risk buttons 1 to 5 follow the same pattern, each restoring the colour of the tree icon at
    ''' the same index.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel1Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel1Risk.Click

        If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
            strBtnShowHideTVNodesLevel1RiskStatus = "Hide"
            BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVNodesLevel1RiskStatus = "Show"
            BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(0, 255, 0)
        End If

        ShowHideTVNodesLevel1RiskResults()

    End Sub

    Private Sub BtnShowHideTVNodesLevel2Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel2Risk.Click

        If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
            strBtnShowHideTVNodesLevel2RiskStatus = "Hide"
            BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVNodesLevel2RiskStatus = "Show"
            BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(175, 213, 16)
        End If

        ShowHideTVNodesLevel2RiskResults()

    End Sub

    Private Sub BtnShowHideTVNodesLevel3Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel3Risk.Click

        If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
            strBtnShowHideTVNodesLevel3RiskStatus = "Hide"
            BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVNodesLevel3RiskStatus = "Show"
            BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(255, 235, 44)
        End If

        ShowHideTVNodesLevel3RiskResults()

    End Sub

    Private Sub BtnShowHideTVNodesLevel4Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel4Risk.Click

        If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
            strBtnShowHideTVNodesLevel4RiskStatus = "Hide"
            BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVNodesLevel4RiskStatus = "Show"
            BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(252, 115, 0)
        End If

        ShowHideTVNodesLevel4RiskResults()

    End Sub

    Private Sub BtnShowHideTVNodesLevel5Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel5Risk.Click

        If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
            strBtnShowHideTVNodesLevel5RiskStatus = "Hide"
            BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(128, 128, 128)
        Else
            strBtnShowHideTVNodesLevel5RiskStatus = "Show"
            BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(255, 0, 0)
        End If

        ShowHideTVNodesLevel5RiskResults()

    End Sub

    ''' <summary>
    ''' Decides whether a detached node may be reattached. Its test risk level must first be
    ''' switched on: "01" to "05" follow the five risk buttons, and "00" or any other value gives
    ''' False. The caller then names the filter being switched on, and the remaining filters are
    ''' checked: from "TestDisabled" a zero count still needs the zero filter, from "TestZero" a
    ''' disabled object still needs the disabled filter, and from a risk button both apply.
    ''' </summary>
    Public Function GetShowStatus(strObjectStatus As String, strTestRiskLevel As String, intTestResult As Integer, strButtonPressed As String) As Boolean

        GetShowStatus = False

        'Check Risk Status of the nodes to be displayed
        Select Case strTestRiskLevel
            Case "00"

            Case "01"

                If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                    GetShowStatus = True
                End If

            Case "02"

                If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                    GetShowStatus = True
                End If

            Case "03"

                If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                    GetShowStatus = True
                End If

            Case "04"

                If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                    GetShowStatus = True
                End If

            Case "05"

                If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                    GetShowStatus = True
                End If

        End Select

        If GetShowStatus = True Then

            ' strObjectStatus is "D" for disabled objects; the other values set in this form are
            ' "E", "F" and empty, and none of the checks below hide those.
            Select Case strButtonPressed

                Case "TestDisabled"

                    If intTestResult = 0 Then

                        If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                            GetShowStatus = True
                        Else
                            GetShowStatus = False
                        End If

                    Else
                        GetShowStatus = True
                    End If

                Case "TestZero"

                    If strObjectStatus = "D" Then

                        If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                            GetShowStatus = True
                        Else
                            GetShowStatus = False
                        End If

                    Else
                        GetShowStatus = True
                    End If

                ' Example from a risk button: risk "03" switched on, count 0, status "E". The
                ' first condition fails, the ElseIf runs and the answer follows the zero filter
                ' alone. With count 0 and status "D", both the zero and disabled filters must be
                ' on.
                Case Else

                    If intTestResult = 0 And strObjectStatus = "D" Then

                        If strBtnShowHideTVNodesTestZeroStatus = "Show" And
                            strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                            GetShowStatus = True
                        Else
                            GetShowStatus = False
                        End If

                    ElseIf intTestResult = 0 Or strObjectStatus = "D" Then

                        ' Only one of the two conditions can hold here, since both together are
                        ' handled above, so at most one of these two blocks sets the result.
                        If intTestResult = 0 Then

                            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                GetShowStatus = True
                            Else
                                GetShowStatus = False
                            End If

                        End If

                        If strObjectStatus = "D" Then

                            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                GetShowStatus = True
                            Else
                                GetShowStatus = False
                            End If

                        End If

                    Else
                        GetShowStatus = True
                    End If

            End Select

        End If

    End Function

    ''' <summary>
    ''' Applies the disabled filter. On Show it reattaches each disabled record that GetShowStatus
    ''' allows and that is not yet attached, then sorts the tree, because Nodes.Add appends at the
    ''' end of the parent's collection. On Hide it detaches every record with status "D". Either way
    ''' ShowHideEmptyParentNodes then reattaches or detaches the grouping nodes whose children
    ''' changed.
    ''' </summary>
    Public Sub ShowHideTVDisabledObjects()

        Try

            'Hide or Show Disabled Objects
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'TestDisabled
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "TestDisabled") And Not .IsVisible And
                            .ObjectStatus = "D" Then

                            ' The stored parent may itself be detached. The child is still added
                            ' to it, and ShowHideEmptyParentNodes then reattaches that parent
                            ' because it now has a descendant.
                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True

                        End If

                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        ' Hiding ignores GetShowStatus: every disabled record is detached whatever
                        ' its risk level or count.
                        If .ObjectStatus = "D" Then

                            'Hide Disabled Objects
                            .tvNode.Remove()
                            .IsVisible = False

                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the zero-count filter the same way. On Show only records with a count of 0 that the
    ''' other filters allow are reattached; on Hide every record with a count of 0 is detached. The
    ''' tree is sorted after reattaching so the appended nodes return to their place.
    ''' </summary>
    Public Sub ShowHideTVNodesTestZeroResults()

        Try

            'Hide or Show Nodes with results equal to Zero
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'Test Zero
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "TestZero") And Not .IsVisible And
                            .TestResult = 0 Then
                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True
                        End If

                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        If .TestResult = 0 Then

                            'Hide Test Result Zero
                            .tvNode.Remove()
                            .IsVisible = False

                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    ''' <summary>
    ''' Risk filters 1 to 5 work alike, each matching records whose last test-ID part equals its
    ''' level. Grouping records always have "00" in that part, so only ShowHideEmptyParentNodes
    ''' moves them.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel1RiskResults()

        Try

            'Hide or Show Nodes by Risk Level
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'Risk Level 1
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "RiskLevel1") And Not .IsVisible And
                            .TestRiskLevel = "01" Then
                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True
                        End If

                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                ' Hiding a risk level detaches every record at that level, whatever the disabled
                ' and zero filters say.
                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        If .TestRiskLevel = "01" Then
                            .tvNode.Remove()
                            .IsVisible = False
                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    Public Sub ShowHideTVNodesLevel2RiskResults()

        Try

            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'Risk Level 2
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "RiskLevel2") And Not .IsVisible And
                            .TestRiskLevel = "02" Then

                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True

                        End If

                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        If .TestRiskLevel = "02" Then
                            .tvNode.Remove()
                            .IsVisible = False
                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    Public Sub ShowHideTVNodesLevel3RiskResults()

        Try

            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'Risk Level 3
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "RiskLevel3") And Not .IsVisible And
                            .TestRiskLevel = "03" Then

                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True

                        End If
                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        If .TestRiskLevel = "03" Then
                            .tvNode.Remove()
                            .IsVisible = False
                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    Public Sub ShowHideTVNodesLevel4RiskResults()

        Try

            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'Risk Level 4
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "RiskLevel4") And Not .IsVisible And
                            .TestRiskLevel = "04" Then
                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True
                        End If

                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        If .TestRiskLevel = "04" Then
                            .tvNode.Remove()
                            .IsVisible = False
                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    Public Sub ShowHideTVNodesLevel5RiskResults()

        Try

            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        'Risk Level 5
                        If GetShowStatus(.ObjectStatus, .TestRiskLevel, .TestResult, "RiskLevel5") And Not .IsVisible And
                            .TestRiskLevel = "05" Then
                            .tvParentNode.Nodes.Add(.tvNode)
                            .IsVisible = True
                        End If
                    End With

                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In lstPCTVTestResultNodes

                    With clPCTVTestResultNodes

                        If .TestRiskLevel = "05" Then

                            .tvNode.Remove()
                            .IsVisible = False

                        End If

                    End With

                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                                    ex)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only on grouping records (test number 0). A detached one that still holds descendants
    ''' is reattached; an attached one with none is detached. The counts include children of
    ''' detached nodes, since a detached node keeps its own children. Records are visited last to
    ''' first, so a nested grouping node is settled before the grouping node that holds it.
    ''' </summary>
    Public Sub ShowHideEmptyParentNodes()

        Try

            'Show Empty Parent Nodes
            For Each clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes In Enumerable.Reverse(lstPCTVTestResultNodes)

                With clPCTVTestResultNodes

                    'Show Parent Nodes which Status did not change but that has child nodes whose Status changed and have children
                    If Not .IsVisible And
                       Convert.ToInt64(.TestNumber) = 0 And .tvNode.GetNodeCount(True) > 0 Then
                        .tvParentNode.Nodes.Add(.tvNode)
                        .IsVisible = True
                    End If

                    'Hide Parent Nodes which Status did not change when no child nodes exist
                    If .IsVisible And
                       Convert.ToInt64(.TestNumber) = 0 And .tvNode.GetNodeCount(True) = 0 And
                       Not IsNothing(.tvParentNode) And .tvNode.Name <> "02.00.01.00.00" Then
                        ' A record with no parent is the root and stays attached; the Groups node
                        ' is excluded by name, since it has no children of its own yet must stay
                        ' listed.
                        .tvParentNode.Nodes.Remove(.tvNode)
                        .IsVisible = False
                    End If

                End With

            Next
            ' Sorting lays every row out again: Mono's TreeView misplaces rows after removals.
            TvTestResults.TreeViewNodeSorter = New SortNodesByName

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the GUID from sub-item 9 of the first selected row, a text no longer shown as a column
    ''' but still held by every row, and fills the member list. The event also fires when the
    ''' selection is cleared, and the count checks skip that case.
    ''' </summary>
    Private Sub LvGroupInformation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroupInformation.SelectedIndexChanged

        Try

            If lvGroupInformation.Items.Count > 0 AndAlso lvGroupInformation.SelectedItems.Count > 0 Then
                strSelectedGroupObjectGUID = lvGroupInformation.SelectedItems(0).SubItems(9).Text
                PutMembersInListView()
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary>
    ''' For each group and each primary group ID, a group whose SID ends with a dash and that ID
    ''' gains one for every directory object with that PrimaryGroupID. Example: SID ending "-1105",
    ''' ID "1105", three objects using it, so 3 is added. The dash stops "105" from matching. The
    ''' count only grows, so a second call adds the same amounts again.
    ''' </summary>
    Public Sub GetPrimaryGroupUserStats()

        Try

            For Each clGroupAttributes In lstDomainGroupsAttributes

                For Each strPrimaryGroupID As String In lstOfUniquePrimaryGroupIDs

                    If clGroupAttributes.ObjectSID.EndsWith("-" & strPrimaryGroupID) Then

                        For Each clADObjectInfo In lstADObjectInfo

                            If clADObjectInfo.PrimaryGroupID = strPrimaryGroupID Then
                                clGroupAttributes.NumberOfUsersAsPrimaryGroup += 1
                            End If

                        Next

                    End If

                Next

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try


    End Sub

    ''' <summary>
    ''' Builds one group row of twelve texts: row number padded to width 5, name with " (P)" for
    ''' primary groups, type, description, distinguished name, member and member-of counts, changed
    ''' and created dates, then GUID, Member and MemberOf at positions 9 to 11, which lie beyond the
    ''' visible columns.
    ''' </summary>
    Public Sub InsertRowInGroupListView(clGroupAttributes As PublicVariables.ClassGroupAttributes, intRowIterator As Integer)

        Dim lviTvGroupsOVRow As ListViewItem
        Dim strGroupDescription As String = ""

        Try

            lviTvGroupsOVRow = New ListViewItem(intRowIterator.ToString.PadLeft(5))

            '############################# Insert Row on listview
            'Name
            If clGroupAttributes.IsPrimaryGroup Then
                lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Name & " (P)")
            Else
                lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Name)
            End If

            'Group Type Description
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.GroupTypeDescription)

            'Description
            If clGroupAttributes.Description.Trim.Length > 0 And clGroupAttributes.Info.Trim.Length > 0 Then
                ' Description and info are joined as "Sales staff [Floor 2]" only when both are
                ' non-blank; otherwise whichever one is non-blank is shown alone, and the text is
                ' empty when both are blank.
                strGroupDescription = clGroupAttributes.Description.Trim & " [" & clGroupAttributes.Info.Trim & "]"
            Else
                strGroupDescription = clGroupAttributes.Description.Trim & clGroupAttributes.Info.Trim
            End If

            lviTvGroupsOVRow.SubItems.Add(strGroupDescription)

            'Distinguished Name
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.DistinguishedName)

            'Number of members
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.lstClassGroupMember.Count)

            'Number of Member of Other Groups
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.lstClassGroupMemberOf.Count)

            'When Changed
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.WhenChanged)

            'When Created
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.WhenCreated)

            'GUID
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.ObjectGUID)

            'Members
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Member)

            'Member Of
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.MemberOf)

            lvGroupInformation.Items.Add(lviTvGroupsOVRow)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same twelve-text layout as InsertRowInGroupListView, except that the description is not
    ''' joined with Info and the " (P)" marker comes from the caller, which lets Groups by User mark
    ''' the user's own primary group.
    ''' </summary>
    Public Sub InsertUsersGroupInGroupListView(clGroupAttributes As PublicVariables.ClassGroupAttributes,
                                               intRowIterator As Integer,
                                               boolIsUsersPrimaryGroup As Boolean)

        Dim lviTvGroupsOVRow As ListViewItem

        Try

            lviTvGroupsOVRow = New ListViewItem(intRowIterator.ToString.PadLeft(5))

            '############################# Insert Row on listview
            'Name
            If boolIsUsersPrimaryGroup Then
                lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Name & " (P)")
            Else
                lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Name)
            End If

            'Group Type Description
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.GroupTypeDescription)

            'Description
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Description)

            'Distinguished Name
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.DistinguishedName)

            'Number of members
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.lstClassGroupMember.Count)

            'Number of Member of Other Groups
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.lstClassGroupMemberOf.Count)

            'When Changed
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.WhenChanged)

            'When Created
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.WhenCreated)

            'GUID
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.ObjectGUID)

            'Members
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.Member)

            'Member Of
            lviTvGroupsOVRow.SubItems.Add(clGroupAttributes.MemberOf)

            lvGroupInformation.Items.Add(lviTvGroupsOVRow)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Numbers rows from 1 in list order. With no groups it returns at once and leaves the view
    ''' empty. The columns must already exist, since the rows are added without checking them.
    ''' </summary>
    Public Sub ShowGroupsInListView()

        Try

            'Validate If there are any groups on the list
            If lstDomainGroupsAttributes.Count = 0 Then Exit Sub

            Dim intLvGroupInfoRowInserted As Integer = 1

            For Each clGroupAttributes In lstDomainGroupsAttributes

                'Insert Groups in ListView
                InsertRowInGroupListView(clGroupAttributes, intLvGroupInfoRowInserted)
                intLvGroupInfoRowInserted += 1

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the member list for the group whose GUID was last selected. Members and parent groups
    ''' are paired by index, with as many rows as the longer list and "-" filling the shorter side.
    ''' Example: 3 members and 1 parent group give 3 rows, and rows 2 and 3 show "-" under Member
    ''' Of. The loop stops at the first group whose GUID matches.
    ''' </summary>
    Public Sub PutMembersInListView()

        Dim intCount As Integer = 0
        Dim intGroupMemberCount As Integer = 0
        Dim intGroupMemberOfCount As Integer = 0

        Try

            lvGroupMemberInfo.Items.Clear()
            lvGroupMemberInfo.Sorting = SortOrder.None

            For Each clGroupAttributes In lstDomainGroupsAttributes

                'Display Members
                If strSelectedGroupObjectGUID = clGroupAttributes.ObjectGUID Then
                    intGroupMemberCount = clGroupAttributes.lstClassGroupMember.Count
                    intGroupMemberOfCount = clGroupAttributes.lstClassGroupMemberOf.Count

                    If intGroupMemberCount >= intGroupMemberOfCount Then
                        intCount = intGroupMemberCount
                    Else
                        intCount = intGroupMemberOfCount
                    End If

                    ' With both lists empty the upper bound is -1, so the loop body never runs and
                    ' the member list stays empty.
                    For intRow As Integer = 0 To intCount - 1

                        Dim lwiGroupMember As New ListViewItem((intRow + 1).ToString.PadLeft(5))

                        If intRow <= intGroupMemberCount - 1 Then
                            clClassGroupMember = clGroupAttributes.lstClassGroupMember(intRow)

                            lwiGroupMember.SubItems.Add(clClassGroupMember.Name)
                            lwiGroupMember.SubItems.Add(clClassGroupMember.GroupMemberType)
                            lwiGroupMember.SubItems.Add(clClassGroupMember.GroupMemberStatus)

                        Else
                            lwiGroupMember.SubItems.Add("-")
                            lwiGroupMember.SubItems.Add("-")
                            lwiGroupMember.SubItems.Add("-")
                        End If

                        If intRow <= intGroupMemberOfCount - 1 Then
                            'Member Of
                            clClassGroupMemberOf = clGroupAttributes.lstClassGroupMemberOf(intRow)
                            lwiGroupMember.SubItems.Add(clClassGroupMemberOf.Name)
                        Else

                            lwiGroupMember.SubItems.Add("-")
                        End If

                        lvGroupMemberInfo.Items.Add(lwiGroupMember)
                    Next

                    Exit For

                End If

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Clicking the same column again flips the direction; any other column starts ascending. The
    ''' comparer is chosen from the first row's text in the clicked column: numeric if it parses as
    ''' a number, else date if it parses as a date, else string. Example: "# Members" with "4" in
    ''' the first row sorts numerically, while a first row holding a blank text gives string
    ''' comparison for every row.
    ''' </summary>
    Private Sub LvGroupInformation_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvGroupInformation.ColumnClick

        Try

            lvGroupInformationSortColumn = e.Column

            'Validate if there is any items on the list view
            If lvGroupInformation.Items.Count > 0 Then

                'Code for Sorting
                If lvGroupInformationLastSortColumn = lvGroupInformationSortColumn Then
                    'Reverse the sort direction
                    If lvGroupInformation.Sorting = SortOrder.Ascending Then
                        lvGroupInformation.Sorting = SortOrder.Descending
                    Else
                        lvGroupInformation.Sorting = SortOrder.Ascending
                    End If
                Else
                    lvGroupInformation.Sorting = SortOrder.Ascending
                End If

                If IsNumeric(lvGroupInformation.Items(0).SubItems(lvGroupInformationSortColumn).Text) Then
                    lvGroupInformation.ListViewItemSorter = New ListViewItemComparer_Number(
                        lvGroupInformationSortColumn, lvGroupInformation.Sorting)
                Else
                    If IsDate(lvGroupInformation.Items(0).SubItems(lvGroupInformationSortColumn).Text) Then
                        lvGroupInformation.ListViewItemSorter = New ListViewItemComparer_Date(
                            lvGroupInformationSortColumn, lvGroupInformation.Sorting)
                    Else
                        lvGroupInformation.ListViewItemSorter = New ListViewItemComparer_String(
                            lvGroupInformationSortColumn, lvGroupInformation.Sorting)
                    End If
                End If

                lvGroupInformation.Sort()
                lvGroupInformationLastSortColumn = lvGroupInformationSortColumn

            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same logic for the member list. The "-" placeholders written by PutMembersInListView are
    ''' neither numbers nor dates, so a column whose first row holds "-" sorts as strings.
    ''' </summary>
    Private Sub LvGroupMemberInfo_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvGroupMemberInfo.ColumnClick

        Try

            lvGroupMemberInformationSortColumn = e.Column

            'Validate if there is any items on the list view
            If lvGroupMemberInfo.Items.Count > 0 Then

                'Code for Sorting
                If lvGroupMemberInformationLastSortColumn = lvGroupMemberInformationSortColumn Then
                    'Reverse the sort direction
                    If lvGroupMemberInfo.Sorting = SortOrder.Ascending Then
                        lvGroupMemberInfo.Sorting = SortOrder.Descending
                    Else
                        lvGroupMemberInfo.Sorting = SortOrder.Ascending
                    End If
                Else
                    lvGroupMemberInfo.Sorting = SortOrder.Ascending
                End If

                If IsNumeric(lvGroupMemberInfo.Items(0).SubItems(lvGroupMemberInformationSortColumn).Text) Then
                    lvGroupMemberInfo.ListViewItemSorter = New ListViewItemComparer_Number(
                        lvGroupMemberInformationSortColumn, lvGroupMemberInfo.Sorting)
                Else
                    If IsDate(lvGroupMemberInfo.Items(0).SubItems(lvGroupMemberInformationSortColumn).Text) Then
                        lvGroupMemberInfo.ListViewItemSorter = New ListViewItemComparer_Date(
                            lvGroupMemberInformationSortColumn, lvGroupMemberInfo.Sorting)
                    Else
                        lvGroupMemberInfo.ListViewItemSorter = New ListViewItemComparer_String(
                            lvGroupMemberInformationSortColumn, lvGroupMemberInfo.Sorting)
                    End If
                End If

                lvGroupMemberInfo.Sort()
                lvGroupMemberInformationLastSortColumn = lvGroupMemberInformationSortColumn

            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the tree: the root, the Groups node, then grouping nodes for type, membership, the
    ''' per-object lists and the two age ranges, each filled by GetTestResults. A full test ID ends
    ''' with its risk level, so "02.01.01.03.01" is test 03 at risk 01 and takes icon 1. With no
    ''' groups only the root is added.
    ''' </summary>
    Public Sub ShowGroupTestResults()

        Dim tvChildNode As TreeNode

        Try
            'Clear all Nodes
            TvTestResults.Nodes.Clear()
            Dim intGroupsIDsMain As Integer = lstDomainGroupsAttributes.Count

            'Insert Root node
            tvChildNode = InsertNodeInTreeViewTestResults(Nothing, "02.00.00.00.00", "Groups", "F", intGroupsIDsMain, "")

            ' The root shows no count, because InsertNodeInTreeViewTestResults does not use the
            ' count for nodes without a parent.
            If intGroupsIDsMain > 0 Then
                'Tests performed to Group ID
                GetTestResults(tvChildNode, "02.00.01.00.00", "Groups")
            Else
                Exit Sub
            End If

            'Group Type
            Dim tvType As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.01.00.00.00", "Group Type", "", -1, "")

            ' Grouping nodes are given a count of -1 so their text has no "[n]"; only their
            ' children show counts.
            Dim tvDistribution As TreeNode = InsertNodeInTreeViewTestResults(tvType, "02.01.01.00.00", "Distribution", "", -1, "")
            GetTestResults(tvDistribution, "02.01.01.01.05", "Local")
            GetTestResults(tvDistribution, "02.01.01.02.05", "Domain Local")

            GetTestResults(tvDistribution, "02.01.01.03.01", "Global")

            GetTestResults(tvDistribution, "02.01.01.04.02", "Universal")

            GetTestResults(tvDistribution, "02.01.01.05.05", "Unknown")

            Dim tvSecurity As TreeNode = InsertNodeInTreeViewTestResults(tvType, "02.02.01.00.00", "Security", "", -1, "")
            GetTestResults(tvSecurity, "02.02.01.01.01", "Local")
            GetTestResults(tvSecurity, "02.02.01.02.02", "Domain Local")
            GetTestResults(tvSecurity, "02.02.01.03.02", "Global")
            GetTestResults(tvSecurity, "02.02.01.04.03", "Universal")
            GetTestResults(tvSecurity, "02.02.01.05.05", "Unknown")

            GetTestResults(tvType, "02.03.01.01.04", "Privileged Groups")
            GetTestResults(tvType, "02.04.01.01.01", "Primary Groups")

            Dim tvMembership As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.05.01.00.00", "Group Membership", "", -1, "")
            GetTestResults(tvMembership, "02.05.01.01.01", "With Members")
            GetTestResults(tvMembership, "02.05.01.02.03", "Without Members")
            GetTestResults(tvMembership, "02.05.01.03.01", "Member Of Other Groups")

            Dim tvUsersByGroup As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.06.01.00.00", "Users by Group", "", -1, "")
            ' Per-object branches receive only an 8-character ID; GetTestResults appends a counter
            ' and each object's risk level to name every child.
            GetTestResults(tvUsersByGroup, "02.06.01", "Users By Group")

            Dim tvGroupsByUser As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.07.01.00.00", "Groups by User", "", -1, "")
            GetTestResults(tvGroupsByUser, "02.07.01", "Groups by User")

            Dim tvGroupsByGroup As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.08.01.00.00", "Groups by Group", "", -1, "")
            GetTestResults(tvGroupsByGroup, "02.08.01", "Groups by Group")

            Dim tvForeignSecurityPrincipalsByGroup As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.09.01.00.00", "ForeignSecurityPrincipals By Group", "", -1, "")
            GetTestResults(tvForeignSecurityPrincipalsByGroup, "02.09.01", "ForeignSecurityPrincipals By Group")

            Dim tvComputersByGroup As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.10.01.00.00", "Computers By Group", "", -1, "")
            GetTestResults(tvComputersByGroup, "02.10.01", "Computers By Group")

            Dim tvWhenCreated As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.11.01.00.00", "When Created", "", -1, "")
            GetTestResults(tvWhenCreated, "02.11.01", "When Created")

            Dim tvWhenChanged As TreeNode = InsertNodeInTreeViewTestResults(tvChildNode, "02.11.01.00.00", "When Changed", "", -1, "")
            GetTestResults(tvWhenChanged, "02.12.01", "When Changed")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Creates a tree node from a five-part test ID: class, attribute, attribute risk, test number,
    ''' test risk. Without a parent it is a root and is attached. Test number 0 gives a grouping
    ''' node, attached with its parent expanded and followed by " [n]" when the count is 0 or more.
    ''' Any other number gives a leaf with a risk icon, attached only when its status is empty or
    ''' "E" and its count is above 0. Every node is recorded, and it is returned even when left
    ''' detached.
    ''' </summary>
    Public Function InsertNodeInTreeViewTestResults(tvParentNode As TreeNode, strTestID As String, strNodeText As String, strObjectStatus As String,
                                                    intTestResul As Integer, Optional strInfoForNodeTag As String = "") As TreeNode

        Dim clPCTVTestResultNodes As PublicVariables.PCTVTestResultNodes
        Dim tvTestResultNode As TreeNode = New TreeNode

        Dim blIsVisible As Boolean

        Try

            '########################## Get Test ID Number #########################################
            Dim strTestIDArray() As String = strTestID.Split(".")
            ' An ID with fewer than five parts throws here; the error is logged and an empty,
            ' unnamed node is returned with no record kept for it.
            Dim strClasseNumber As String = strTestIDArray(0)
            Dim strAttributeNumber As String = strTestIDArray(1)
            Dim strAttributeRiskLevel As String = strTestIDArray(2)
            Dim strTestNumber As String = strTestIDArray(3)
            Dim strTestRiskLevel As String = strTestIDArray(4)

            If IsNothing(tvParentNode) Then

                'Insert Root - Level 00
                tvTestResultNode.Name = strTestID
                tvTestResultNode.Text = strNodeText
                tvTestResultNode.Tag = strInfoForNodeTag
                tvTestResultNode.SelectedImageIndex = 0
                tvTestResultNode.ImageIndex = 0

                TvTestResults.Nodes.Add(tvTestResultNode)
                blIsVisible = True

            Else

                ' The test number is read as a number, so "00" and "00000" both count as 0 and
                ' make a grouping node.
                If Convert.ToInt64(strTestNumber) = 0 Then
                    'Insert Classe, Attribute or Attribute Level Risk - Level 01, 02 and 03
                    tvTestResultNode.Name = strTestID
                    tvTestResultNode.Text = strNodeText
                    tvTestResultNode.Tag = strInfoForNodeTag
                    tvTestResultNode.SelectedImageIndex = 0
                    tvTestResultNode.ImageIndex = 0

                    If intTestResul >= 0 Then
                        tvTestResultNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tvTestResultNode.Text = strNodeText
                    End If

                Else
                    'Insert Test Level Risk - Level 04

                    tvTestResultNode.Name = strTestID
                    tvTestResultNode.Tag = strInfoForNodeTag
                    tvTestResultNode.SelectedImageIndex = 0
                    tvTestResultNode.ImageIndex = 0

                    If strObjectStatus.Length > 0 Then
                        ' Example: status "D", name "svc01" and a count of 2 give "[D] svc01 [2]".
                        tvTestResultNode.Text = "[" & strObjectStatus & "] " & strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tvTestResultNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    End If

                    ' Risk values "00" to "05" select images 0 to 5; any other value keeps the
                    ' image 0 set above.
                    Select Case strTestRiskLevel

                        Case "00"
                            tvTestResultNode.ImageIndex = 0
                            tvTestResultNode.SelectedImageIndex = 0
                        Case "01"
                            tvTestResultNode.ImageIndex = 1
                            tvTestResultNode.SelectedImageIndex = 1
                        Case "02"
                            tvTestResultNode.ImageIndex = 2
                            tvTestResultNode.SelectedImageIndex = 2
                        Case "03"
                            tvTestResultNode.ImageIndex = 3
                            tvTestResultNode.SelectedImageIndex = 3
                        Case "04"
                            tvTestResultNode.ImageIndex = 4
                            tvTestResultNode.SelectedImageIndex = 4
                        Case "05"
                            tvTestResultNode.ImageIndex = 5
                            tvTestResultNode.SelectedImageIndex = 5

                    End Select

                End If

                If Convert.ToInt64(strTestNumber) = 0 Then
                    'Inserts Classe, Attribute or Attribute Level Risk if and only if one of its Child Has at least one Test Object
                    tvParentNode.Nodes.Add(tvTestResultNode)
                    blIsVisible = True

                    If Not tvParentNode.IsExpanded Then
                        tvParentNode.Expand()
                    End If

                ElseIf strObjectStatus = "" Or strObjectStatus = "E" Then
                    'Insert Test Level Risk if it is NOT 0 and object NOT disabled
                    If intTestResul > 0 Then
                        ' Disabled objects ("D") and leaves with a count of 0 are created
                        ' detached, so they start hidden until the matching filter shows them.
                        tvParentNode.Nodes.Add(tvTestResultNode)
                        blIsVisible = True
                    Else
                        blIsVisible = False
                    End If
                Else
                    blIsVisible = False
                End If

            End If

            'Insert into TVTestResultNodes List of Objects of type PCTVTestResultNodes
            clPCTVTestResultNodes = New PublicVariables.PCTVTestResultNodes
            ' The parent is what the filters use to reattach the node later, so it is stored even
            ' when the node was never attached.
            clPCTVTestResultNodes.tvParentNode = tvParentNode
            clPCTVTestResultNodes.tvNode = tvTestResultNode
            clPCTVTestResultNodes.ObjectStatus = strObjectStatus
            clPCTVTestResultNodes.ClasseNumber = strClasseNumber
            clPCTVTestResultNodes.AttributeNumber = strAttributeNumber
            clPCTVTestResultNodes.AttributeRiskLevel = strAttributeRiskLevel
            clPCTVTestResultNodes.TestNumber = strTestNumber
            clPCTVTestResultNodes.TestRiskLevel = strTestRiskLevel
            clPCTVTestResultNodes.TestResult = intTestResul
            clPCTVTestResultNodes.IsVisible = blIsVisible
            lstPCTVTestResultNodes.Add(clPCTVTestResultNodes)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function",
                           ex)
        End Try

        'Return Created Tree View Node for further processing (expansion))
        Return tvTestResultNode

    End Function

    ''' <summary>
    ''' Adds the nodes for one test under tvParentNode. A full five-part ID matches the first Select
    ''' and adds one counted leaf; an 8-character ID matches the second Select and adds one child
    ''' per object or per age range. Both Selects are evaluated on every call, but each ID in use
    ''' matches a case in only one of them.
    ''' </summary>
    Public Sub GetTestResults(tvParentNode As TreeNode, strTestID As String, strTestDescription As String)

        Dim tvChildNode As TreeNode

        Dim intTotalGroupsIDs As Integer

        Try

            Select Case strTestID

                Case "02.00.01.00.00" 'Groups

                    intTotalGroupsIDs = lstDomainGroupsAttributes.Count
                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "F", intTotalGroupsIDs, "")

                Case "02.01.01.01.05" 'Distribution - Local

                    'Distribution [Local]
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Local" Then
                            intTotal += 1
                        End If

                    Next

                    ' Distribution Local, Domain Local and Unknown, and Security Unknown, add a
                    ' node only when at least one group matches, so otherwise no record exists for
                    ' them. The other group-type tests always add one, which starts detached while
                    ' its count is 0.
                    If intTotal > 0 Then
                        tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")
                    End If

                Case "02.01.01.02.05" 'Distribution - Domain Local

                    'Distribution [Domain Local]
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Domain Local" Then
                            intTotal += 1
                        End If

                    Next

                    If intTotal > 0 Then
                        tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")
                    End If

                Case "02.01.01.03.01" 'Distribution - Global

                    'Distribution [Global]
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Global" Then
                            intTotal += 1
                        End If

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.01.01.04.02" 'Distribution - Universal

                    'Distribution [Universal]
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Universal" Then
                            intTotal += 1
                        End If

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.01.01.05.05" 'Distribution - Unknown

                    'Distribution [Unknown]
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Distribution - Unknown" Then
                            intTotal += 1
                        End If

                    Next

                    If intTotal > 0 Then
                        tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")
                    End If

                Case "02.02.01.01.01" 'Security - Local
                    'Security
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Local" Then
                            intTotal += 1
                        End If

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.02.01.02.02" 'Security - Domain Local
                    'Security
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Domain Local" Then
                            intTotal += 1
                        End If

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.02.01.03.02" 'Security - Global
                    'Security
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Global" Then
                            intTotal += 1
                        End If

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.02.01.04.03" 'Security - Universal

                    'Security
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Universal" Then
                            intTotal += 1
                        End If

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.02.01.05.05" 'Security - Unknown

                    'Security - Unknown
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.GroupTypeDescription = "Security - Unknown" Then
                            intTotal += 1
                        End If

                    Next

                    If intTotal > 0 Then
                        tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")
                    End If

                Case "02.03.01.01.04" 'Privileged Groups

                    'Privileged Groups
                    Dim intTotal As Integer = 0

                    ' Counted from the group's IsPrivilegedGroup flag.
                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        With clGroupAttributes

                            If .IsPrivilegedGroup Then
                                intTotal += 1
                            End If

                        End With
                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.04.01.01.01" 'Primary Groups

                    'Primary Groups
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        With clGroupAttributes

                            If .IsPrimaryGroup Then
                                intTotal += 1
                            End If

                        End With
                    Next
                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.05.01.01.01" 'Groups with Members

                    'Membership With Members
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        With clGroupAttributes

                            If .lstClassGroupMember.Count > 0 Then
                                intTotal += 1
                            End If

                        End With

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.05.01.02.03" 'Groups without Members

                    'Membership Without Members
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .lstClassGroupMember.Count = 0 Then
                                intTotal += 1
                            End If

                        End With

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

                Case "02.05.01.03.01" 'Groups that are members of other groups

                    'Membership Member Of Other Groups
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        With clGroupAttributes

                            If .lstClassGroupMemberOf.Count > 0 Then
                                intTotal += 1
                            End If

                        End With

                    Next

                    tvChildNode = InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "", intTotal, "")

            End Select

            Select Case strTestID.Substring(0, 8)

                Case "02.06.01"

                    'Users by Group
                    Dim intArrayCounter As Integer = 0
                    Dim strArrayCounter As String
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        ' The counter is left-padded with zeros to five digits and followed by
                        ' ".0" and the group's RiskLevel. Example: the 7th group with RiskLevel 3
                        ' becomes "02.06.01.00007.03", test number 7 at risk "03", so it gets icon
                        ' 3. The padding covers counters up to 99999.
                        intArrayCounter += 1
                        strArrayCounter = New String("0"c, 5 - intArrayCounter.ToString.Length)

                        intTotal = clGroupAttributes.lstClassGroupMember.Count

                        ' The group's distinguished name goes into the node Tag, which
                        ' TvTestResults_AfterSelect compares with the group list. The count shown
                        ' is the group's number of members.
                        InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strArrayCounter & intArrayCounter.ToString & ".0" & clGroupAttributes.RiskLevel.ToString, clGroupAttributes.Name, "", intTotal, clGroupAttributes.DistinguishedName)

                    Next

                Case "02.07.01"

                    'Groups by User
                    Dim intArrayCounter As Integer = 0
                    Dim strArrayCounter As String

                    For Each clADObjectInfo In lstADObjectInfo

                        ' Only objects whose schema class is "user", in any case, are listed.
                        ' Disabled accounts get status "D" and start detached; enabled ones get
                        ' "E". The count shown is the number of groups the object belongs to.
                        If clADObjectInfo.SchemaClassName.ToUpper = "USER" Then
                            intArrayCounter += 1
                            strArrayCounter = New String("0"c, 5 - intArrayCounter.ToString.Length)

                            If clADObjectInfo.UAC_02_ACCOUNTDISABLE = "1" Then
                                InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strArrayCounter & intArrayCounter.ToString & ".0" & clADObjectInfo.RiskLevel.ToString, clADObjectInfo.Name, "D", clADObjectInfo.NumberOfGroupsThatIsMemberOf, clADObjectInfo.DistinguishedName)
                            Else
                                InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strArrayCounter & intArrayCounter.ToString & ".0" & clADObjectInfo.RiskLevel.ToString, clADObjectInfo.Name, "E", clADObjectInfo.NumberOfGroupsThatIsMemberOf, clADObjectInfo.DistinguishedName)
                            End If

                        End If

                    Next

                Case "02.08.01"

                    'Groups by Group
                    Dim intArrayCounter As Integer = 0
                    Dim strArrayCounter As String
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        intArrayCounter += 1
                        strArrayCounter = New String("0"c, 5 - intArrayCounter.ToString.Length)

                        ' Here the count is the number of groups this group belongs to.
                        intTotal = clGroupAttributes.lstClassGroupMemberOf.Count

                        InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strArrayCounter & intArrayCounter.ToString & ".0" & clGroupAttributes.RiskLevel.ToString, clGroupAttributes.Name, "", intTotal, clGroupAttributes.DistinguishedName)

                    Next

                Case "02.09.01"

                    'Foreign Security Principal By Groups
                    Dim intArrayCounter As Integer = 0
                    Dim strArrayCounter As String
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        intArrayCounter += 1
                        strArrayCounter = New String("0"c, 5 - intArrayCounter.ToString.Length)

                        intTotal = clGroupAttributes.NumberOfForeignSecurityPrincipals

                        InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strArrayCounter & intArrayCounter.ToString & ".0" & clGroupAttributes.RiskLevel.ToString, clGroupAttributes.Name, "", intTotal, clGroupAttributes.DistinguishedName)

                    Next

                Case "02.10.01"

                    'Computers By Groups
                    Dim intArrayCounter As Integer = 0
                    Dim strArrayCounter As String
                    Dim intTotal As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes
                        intArrayCounter += 1
                        strArrayCounter = New String("0"c, 5 - intArrayCounter.ToString.Length)

                        intTotal = clGroupAttributes.NumberOfComputers

                        InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strArrayCounter & intArrayCounter.ToString & ".0" & clGroupAttributes.RiskLevel.ToString, clGroupAttributes.Name, "", intTotal, clGroupAttributes.DistinguishedName)

                    Next

                Case "02.11.01"

                    'When Created
                    Dim intTotalLevel1Days As Integer = 0
                    Dim intTotalLevel2Days As Integer = 0
                    Dim intTotalLevel3Days As Integer = 0
                    Dim intTotalLevel4Days As Integer = 0
                    Dim intTotalLevel5Days As Integer = 0
                    Dim intTotalLevel6Days As Integer = 0

                    ' Each group lands in exactly one of six ranges, the first bound it does not
                    ' exceed. Example: 45 days fails the 1, 7 and 30 checks and is counted in
                    ' range 4.
                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.NumberOfDaysAfterBeingCreated <= 1 Then
                            intTotalLevel1Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingCreated <= 7 Then
                            intTotalLevel2Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingCreated <= 30 Then
                            intTotalLevel3Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingCreated <= 90 Then
                            intTotalLevel4Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingCreated <= 180 Then
                            intTotalLevel5Days += 1
                        Else
                            intTotalLevel6Days += 1
                        End If

                    Next

                    ' Range IDs run from "02.11.01.01.01" to "02.11.01.06.01", all at risk "01".
                    ' Their 11-character prefixes are the cases TvTestResults_AfterSelect lists
                    ' groups for, and ranges with no groups are created detached.
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intTotalLevel1Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intTotalLevel2Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intTotalLevel3Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intTotalLevel4Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intTotalLevel5Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intTotalLevel6Days, "")

                Case "02.12.01"

                    'When Changed
                    Dim intTotalLevel1Days As Integer = 0
                    Dim intTotalLevel2Days As Integer = 0
                    Dim intTotalLevel3Days As Integer = 0
                    Dim intTotalLevel4Days As Integer = 0
                    Dim intTotalLevel5Days As Integer = 0
                    Dim intTotalLevel6Days As Integer = 0

                    For Each clGroupAttributes In lstDomainGroupsAttributes

                        If clGroupAttributes.NumberOfDaysAfterBeingChanged <= 1 Then
                            intTotalLevel1Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingChanged <= 7 Then
                            intTotalLevel2Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingChanged <= 30 Then
                            intTotalLevel3Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingChanged <= 90 Then
                            intTotalLevel4Days += 1
                        ElseIf clGroupAttributes.NumberOfDaysAfterBeingChanged <= 180 Then
                            intTotalLevel5Days += 1
                        Else
                            intTotalLevel6Days += 1
                        End If

                    Next

                    ' The change-age ranges get IDs "02.12.01.01.01" to "02.12.01.06.01" and are
                    ' attached or detached by the same rule as the creation ranges.
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intTotalLevel1Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intTotalLevel2Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intTotalLevel3Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intTotalLevel4Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intTotalLevel5Days, "")
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intTotalLevel6Days, "")

            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Every change of text starts a new search, because the text then differs from the previous
    ''' search.
    ''' </summary>
    Private Sub TxtBoxTextToFind_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxTextToFind.TextChanged

        Try

            ExecuteTvFind()

        Catch ex As Exception
            'Error Logging
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Enter with unchanged text steps to the next match. Marking the key handled and suppressed
    ''' stops the key press from reaching the text box.
    ''' </summary>
    Private Sub TxtBoxTextToFind_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBoxTextToFind.KeyDown

        Try

            'Event used to find node in TreeView

            If e.KeyCode = Keys.Enter Then

                ExecuteTvFind()

                e.Handled = True
                e.SuppressKeyPress = True

            End If

        Catch ex As Exception
            'Error Logging
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Matching is case-insensitive because both sides are upper-cased. A new search runs when the
    ''' text changed or the last search found nothing; it selects the first match, or tints the box
    ''' pink when there is none. Otherwise the next match is selected, wrapping after the last.
    ''' Example: with 3 matches, repeated Enter selects matches 0, 1, 2, then 0 again.
    ''' </summary>
    Private Sub ExecuteTvFind()

        Try

            strCurrentTextToSearch = TxtBoxTextToFind.Text.ToUpper

            'Verify if the Text to Search has changed, because the List of Nodes that Match have to be refreshed (searched)
            If strCurrentTextToSearch <> strPreviousTextToSearch Or LstNodesThatMatch.Count = 0 Then
                'Clear Variables
                LstNodesThatMatch.Clear()
                intFoundTreeNodeIndex = 0
                ' Only nodes attached to the tree are searched, so nodes hidden by the filters are
                ' never found.
                LstNodesThatMatch = SearchTheTreeView(TvTestResults, TxtBoxTextToFind.Text.ToUpper)
                If LstNodesThatMatch.Count > 0 Then
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 255, 255)
                    TvTestResults.SelectedNode = LstNodesThatMatch(intFoundTreeNodeIndex)

                Else
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 192, 192)
                End If
                strPreviousTextToSearch = strCurrentTextToSearch

            Else

                If intFoundTreeNodeIndex < LstNodesThatMatch.Count - 1 Then
                    intFoundTreeNodeIndex += 1
                Else
                    intFoundTreeNodeIndex = 0
                End If

                TvTestResults.SelectedNode = LstNodesThatMatch(intFoundTreeNodeIndex)

            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Depth-first and pre-order: each top-level node is tested and then its subtree, so matches
    ''' come in the order the nodes appear when the tree is fully expanded.
    ''' </summary>
    Private Function SearchTheTreeView(TvToBeSearched As TreeView, strTextToSearch As String) As List(Of TreeNode)

        Dim LstLocalNodesThatMatch As New List(Of TreeNode)

        Try

            For Each tnNode As TreeNode In TvToBeSearched.Nodes

                If tnNode.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(tnNode)
                End If

                RecursiveSearch(tnNode, strTextToSearch, LstLocalNodesThatMatch)

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

        Return LstLocalNodesThatMatch

    End Function

    ''' <summary>
    ''' Adds matching descendants to the list passed in, in the same pre-order, so one shared list
    ''' collects matches from the whole tree.
    ''' </summary>
    Private Sub RecursiveSearch(TnTreeNodeToBeSearched As TreeNode, strTextToSearch As String, LstLocalNodesThatMatch As List(Of TreeNode))

        Try

            For Each tnNode As TreeNode In TnTreeNodeToBeSearched.Nodes

                If tnNode.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(tnNode)
                End If

                RecursiveSearch(tnNode, strTextToSearch, LstLocalNodesThatMatch)

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reading control.Handle creates the window handle if it does not exist yet, so this also
    ''' works during Load. A wParam of 0 makes the cue text disappear while the box has focus.
    ''' </summary>
    Private Sub SetCueText(control As Control, text As String)

        Try

            ' Set the Cue text property
            SendMessage(control.Handle, EM_SETCUEBANNER, 0, text)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the nine visible group columns. Each width is a share of the list's width, floored at
    ''' its measured minimum; for example, at 1000 pixels the Group column gets 200 unless "Group"
    ''' in Consolas is wider. Three zero-width columns are then added and removed again, leaving
    ''' columns 0 to 8 and Sorting None, the state ResetFormListViews adds its three columns to.
    ''' </summary>
    Public Sub SetGroupInformationListViewColumns()

        Dim intColumnWidth As Integer

        Try

            'Initialize variables
            lvGroupInformation.View = View.Details

            lvGroupInformation.Columns.Add("#", intLVGroupInfoColumn00MinSize, HorizontalAlignment.Right)

            ' The list width is read once, when this runs during Load, so later resizing does not
            ' change these column widths.
            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.2)
            If intColumnWidth < intLVGroupInfoColumn01MinSize Then
                intColumnWidth = intLVGroupInfoColumn01MinSize
            End If

            'Name
            lvGroupInformation.Columns.Add("Group", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.14)
            If intColumnWidth < intLVGroupInfoColumn02MinSize Then
                intColumnWidth = intLVGroupInfoColumn02MinSize
            End If
            'Group Type Description
            lvGroupInformation.Columns.Add("Type", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.15)
            If intColumnWidth < intLVGroupInfoColumn03MinSize Then
                intColumnWidth = intLVGroupInfoColumn03MinSize
            End If
            'Description
            lvGroupInformation.Columns.Add("Description", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.1)
            If intColumnWidth < intLVGroupInfoColumn04MinSize Then
                intColumnWidth = intLVGroupInfoColumn04MinSize
            End If
            'Distinguished Name
            lvGroupInformation.Columns.Add("Distinguished Name", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.03)
            If intColumnWidth < intLVGroupInfoColumn05MinSize Then
                intColumnWidth = intLVGroupInfoColumn05MinSize
            End If
            'Number of members
            lvGroupInformation.Columns.Add("# Members", intColumnWidth, HorizontalAlignment.Right)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.03)
            If intColumnWidth < intLVGroupInfoColumn06MinSize Then
                intColumnWidth = intLVGroupInfoColumn06MinSize
            End If
            'Number of Member of Other Groups
            lvGroupInformation.Columns.Add("# Member Of", intColumnWidth, HorizontalAlignment.Right)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.12)
            If intColumnWidth < intLVGroupInfoColumn07MinSize Then
                intColumnWidth = intLVGroupInfoColumn07MinSize
            End If
            'When Changed
            lvGroupInformation.Columns.Add("Changed", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64((lvGroupInformation.Width) * 0.12)
            If intColumnWidth < intLVGroupInfoColumn08MinSize Then
                intColumnWidth = intLVGroupInfoColumn08MinSize
            End If
            'When Created
            lvGroupInformation.Columns.Add("Created", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = 0
            'GUID
            lvGroupInformation.Columns.Add("ObjectGUID", intColumnWidth, HorizontalAlignment.Left)
            'Members and Member Of
            lvGroupInformation.Columns.Add("Members", intColumnWidth, HorizontalAlignment.Right)
            lvGroupInformation.Columns.Add("Member Of", intColumnWidth, HorizontalAlignment.Right)

            lvGroupInformation.Columns.RemoveAt(11)
            lvGroupInformation.Columns.RemoveAt(10)
            lvGroupInformation.Columns.RemoveAt(9)
            lvGroupInformation.Sorting = SortOrder.None

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Five member columns sized as shares of the list width; only the row-number column has a
    ''' minimum. They line up with the row number and the four texts PutMembersInListView adds to
    ''' each row.
    ''' </summary>
    Public Sub SetGroupMemberInforListViewColumns()

        Dim intColumnWidth As Integer

        Try

            'Initialize variables
            lvGroupMemberInfo.View = View.Details

            lvGroupMemberInfo.Columns.Add("#", intLVGroupInfoColumn00MinSize, HorizontalAlignment.Right)

            'Name
            intColumnWidth = Convert.ToInt64((lvGroupMemberInfo.Width) * 0.4)
            lvGroupMemberInfo.Columns.Add("Member", intColumnWidth, HorizontalAlignment.Left)

            'Member Type
            intColumnWidth = Convert.ToInt64((lvGroupMemberInfo.Width) * 0.05)
            lvGroupMemberInfo.Columns.Add("Type", intColumnWidth, HorizontalAlignment.Left)

            'Member Status
            intColumnWidth = Convert.ToInt64((lvGroupMemberInfo.Width) * 0.06)
            lvGroupMemberInfo.Columns.Add("Enabled", intColumnWidth, HorizontalAlignment.Left)

            'Member Of
            intColumnWidth = Convert.ToInt64((lvGroupMemberInfo.Width) * 0.4)
            lvGroupMemberInfo.Columns.Add("Member Of", intColumnWidth, HorizontalAlignment.Left)

            lvGroupMemberInfo.Sorting = SortOrder.None

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' The context menu acts on whichever list view opened it. SourceControl is cast to ListView,
    ''' and a failed cast is logged.
    ''' </summary>
    Private Sub TsmiSelectAll_Click(sender As Object, e As EventArgs) Handles tsmiSelectAll.Click

        Try

            SelectAllLVItems(CType(cmdGroupTestResults.SourceControl, ListView))

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the selected rows of the list view that opened the menu, passing 1 through unchanged
    ''' as the second argument.
    ''' </summary>
    Private Sub TsmiCopy_Click(sender As Object, e As EventArgs) Handles tsmiCopy.Click

        Try

            CopyLVItemsToClipboard(CType(cmdGroupTestResults.SourceControl, ListView), 1)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure",
                           ex)
        End Try

    End Sub

End Class
