' Builds a results screen for computer accounts. At load it reads an OS version catalogue, AD
' object info and computer attributes, then counts computers per OS version, per service class and
' per primary group. It turns those counts, plus account-flag and age buckets, into a tree of test
' nodes whose dot-separated IDs encode class, attribute, test number and risk level. Every node
' created is recorded in lstPCTVTestResultNodes with its parent, so the seven filter buttons can
' detach and re-attach nodes later; GetShowStatus combines their Show/Hide states, and
' ShowHideEmptyParentNodes then tidies the category headers. Selecting a node refills the computer
' list by filtering lstComputerAttributes again, and selecting a computer row fills the SPN list
' by that computer's ObjectGUID.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports FontAwesome.Sharp
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing

Public Class FrmComputersTestResults
    '********************************************************************************************************************************************
    '********************************************************************************************************************************************
    '********************************************************************************************************************************************
    Private lvComputerSortColumn As Integer = 0
    ''' <summary>
    ''' Last-clicked column for each list view. A click on the same column as last time flips the
    ''' sort direction; any other column starts ascending. Both start at 0, so the very first click
    ''' on column 0 takes the flip branch, which turns an unsorted list (Sorting None) into
    ''' Ascending.
    ''' </summary>
    Private lvComputerLastSortColumn As Integer = 0
    Private lvComputerSPNInformationSortColumn As Integer = 0
    Private lvComputerSPNInformationLastSortColumn As Integer = 0

    ''' <summary>
    ''' Filled from GetADObjectInfo during form load.
    ''' </summary>
    Private lstADObjectInfo As List(Of ClassADObjectInfo)
    Private lstOfUniquePrimaryGroupIDs As List(Of String)

    ''' <summary>
    ''' One entry per computer, filled at load. Every list-view filter, every bucket count and every
    ''' ObjectGUID lookup in this form reads it, so it must be loaded before
    ''' ShowComputersInListView, the tallying loop or ShowComputerTestResults runs.
    ''' </summary>
    Private lstComputerAttributes As List(Of ClassComputerAttributes)
    ''' <summary>
    ''' Shared state. The For Each loops that name clComputerAttributes without declaring it use
    ''' this field as their loop variable, and PutSPNInListView assigns the selected computer to it.
    ''' After any of those calls it therefore holds whichever computer was handled last.
    ''' </summary>
    Private clComputerAttributes As ClassComputerAttributes
    ''' <summary>
    ''' OS version catalogue from GetOSVersion. Load adds to each entry's NumberOfComputersInDomain
    ''' and then sorts the list by release date, and that order fixes the order and item numbers of
    ''' the OS Version leaves.
    ''' </summary>
    Private lstClOSVersion As New List(Of ClassOSVersion)

    ''' <summary>
    ''' One entry per upper-cased service class, each holding the distinct ObjectGUIDs of computers
    ''' that have an SPN of that class. It is sorted by class name before the tree is built, so SPN
    ''' leaves appear alphabetically.
    ''' </summary>
    Private lstclComputersBySPN As New List(Of ClassComputersBySPN)
    ''' <summary>
    ''' One entry per PrimaryGroupID, holding the GUIDs of its computers, in order of the group's
    ''' first appearance in lstComputerAttributes.
    ''' </summary>
    Private lstclComputersByPrimaryGroup As New List(Of ClassComputersByPrimaryGroup)
    ''' <summary>
    ''' Also serves as the loop variable of the primary-group loop in GetTestResults, because that
    ''' loop names it without declaring a local.
    ''' </summary>
    Private clComputersByPrimaryGroup As ClassComputersByPrimaryGroup

    ''' <summary>
    ''' Minimum column widths, each taken from GetListViewColumnWidth with a sample header text (or
    ''' a run of spaces) in Consolas 9.75. SetComputerInformationListViewColumns never makes a
    ''' column narrower than its minimum, and the column 00 value also sizes the # column of the SPN
    ''' list.
    ''' </summary>
    Private intLVComputerInfoColumn00MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, Space(6)))
    Private intLVComputerInfoColumn01MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, "Computer "))
    Private intLVComputerInfoColumn02MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, "Operating System "))
    Private intLVComputerInfoColumn03MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, "Primary Group "))
    Private intLVComputerInfoColumn04MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, "Distinguished Name "))
    Private intLVComputerInfoColumn05MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    Private intLVComputerInfoColumn06MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, "End Of Support "))
    Private intLVComputerInfoColumn07MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    Private intLVComputerInfoColumn08MinSize As Integer = CLng(GetListViewColumnWidth("Consolas", 9.75, Space(20)))

    ''' <summary>
    ''' Its indexes are a contract with the tree: 0 is for headers and neutral nodes, and 1 to 5 are
    ''' for risk levels 01 to 05. These match the ImageIndex that InsertNodeInTreeViewTestResults
    ''' sets from the last part of a node ID.
    ''' </summary>
    Private ReadOnly imglstLVImageList As New ImageList()

    ''' <summary>
    ''' Every node InsertNodeInTreeViewTestResults creates, attached or not, with its recorded
    ''' parent, ID parts, result and visibility flag. The show/hide methods walk this list instead
    ''' of the tree, because only this list can reach nodes that are currently detached.
    ''' </summary>
    Private lstPCTVTestResultNodes As New List(Of PCTVTestResultNodes)
    '******************************************************************************************************************
    '******************************************************************************************************************
    '******************************************************************************************************************
    Public Sub LoadFormControlsToolTips()
        ' Tooltips for the seven filter buttons. The five risk buttons stand for levels 01
        ' (reduced) to 05 (critical), the same codes GetShowStatus and the show/hide methods test
        ' against the last part of a node ID.
        Try
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVDisabledObjects, "Show / Hide Disabled Objects")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesTestZero, "Show / Hide tests with [0] zero results")

            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel1Risk, "Show / Hide tests with Reduced Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel2Risk, "Show / Hide tests with Low Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel3Risk, "Show / Hide tests with Medium Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel4Risk, "Show / Hide tests with High Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel5Risk, "Show / Hide tests with Critical Risk")
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs before the computer list is refilled for a selected test. It clears both list views and
    ''' drops their sort order, then puts back column 9 for the ObjectGUID, which
    ''' FinalizeFormListViewsPresentation removes again after the rows are in. The two must run in
    ''' that order, because RemoveAt(9) needs a tenth column to exist.
    ''' </summary>
    Public Sub ResetFormListViews()
        Try
            lvComputerInformation.Items.Clear()
            ' Sorting None keeps rows in insertion order while they are added, and makes the next
            ' column click start at Ascending whichever column it is.
            lvComputerInformation.Sorting = SortOrder.None

            lvComputerSPNInfo.Items.Clear()
            lvComputerSPNInfo.Sorting = SortOrder.None
            '*********************************************************************************************************************************
            'This line adds a Hidden 0 width column for the ObjectGUID.
            lvComputerInformation.Columns.Add("ObjectGUID", 0)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs after the rows are inserted and takes the ObjectGUID column out again.
    ''' lvComputerInformation_SelectedIndexChanged still reads the GUID from SubItems index 9 of the
    ''' selected row, which InsertRowInComputerListView always fills. Called without a preceding
    ''' ResetFormListViews, the list has only nine columns, RemoveAt(9) throws, and the Catch logs
    ''' it.
    ''' </summary>
    Public Sub FinalizeFormListViewsPresentation()
        Try
            lvComputerInformation.Columns.RemoveAt(9)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' The order of steps matters. The image list and list-view columns are set up first; then OS
    ''' versions, AD object info and computer attributes are loaded and the full computer list is
    ''' shown. Next the per-OS, per-SPN and per-primary-group tallies are built, and only after that
    ''' is the tree built from them. FrmMain.EnableAllButtons sits after the Try block, so the main
    ''' form's buttons come back even when a step fails and is logged.
    ''' </summary>
    Private Sub FrmComputersTestResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim intBitMapSize As Integer
        Dim intListViewImageSize As Integer
        Try
            Application.EnableVisualStyles()
            ' Puts hint text in the empty search box through the EM_SETCUEBANNER message sent by
            ' SetCueText.
            SetCueText(TxtBoxTextToFind, "Search Results...")
            LoadFormControlsToolTips()
            '************************************************************************************************************************************
            Extensions.DoubleBuffered(PnlTestResults, True)
            Extensions.DoubleBuffered(SplitContainerTestResults, True)
            Extensions.DoubleBuffered(SplitContainerTestResults.Panel1, True)
            Extensions.DoubleBuffered(SplitContainerTestResults.Panel2, True)

            Extensions.DoubleBuffered(SplitContainerComputersInformation, True)
            Extensions.DoubleBuffered(SplitContainerComputersInformation.Panel1, True)
            Extensions.DoubleBuffered(lvComputerInformation, True)
            Extensions.DoubleBuffered(SplitContainerComputersInformation.Panel2, True)
            Extensions.DoubleBuffered(lvComputerSPNInfo, True)


            ' Glyphs are drawn at 64 pixels and the image list holds them at 22 by 22 with 32-bit
            ' colour. The add order gives index 0 the white glyph and indexes 1 to 5 the same
            ' colours the five risk buttons show when set to Show; for example, index 2 and
            ' BtnShowHideTVNodesLevel2Risk both use RGB 175, 213, 16.
            intBitMapSize = 64
            intListViewImageSize = 22
            imglstLVImageList.ImageSize = New Size(intListViewImageSize, intListViewImageSize)
            imglstLVImageList.ColorDepth = ColorDepth.Depth32Bit
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE0E3), "Segoe MDL2 Assets", intBitMapSize, Color.White))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE904), "Segoe MDL2 Assets", intBitMapSize, Color.FromArgb(0, 255, 0)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE905), "Segoe MDL2 Assets", intBitMapSize, Color.FromArgb(175, 213, 16)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE906), "Segoe MDL2 Assets", intBitMapSize, Color.FromArgb(255, 235, 44)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE907), "Segoe MDL2 Assets", intBitMapSize, Color.FromArgb(252, 115, 0)))
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE908), "Segoe MDL2 Assets", intBitMapSize, Color.FromArgb(255, 0, 0)))
            ' Assigned before ShowComputerTestResults, so each node's ImageIndex resolves against
            ' these six images.
            TvTestResults.ImageList = imglstLVImageList

            ' Both column sets are built once, here. Later selections only add and remove the
            ' hidden ObjectGUID column of lvComputerInformation.
            SetComputerInformationListViewColumns()
            SetComputerSPNInfoListViewColumns()

            ' The inventory ID is worked out from the forest and date selected on FrmMain and
            ' stored in lngIDInventory before the loading calls below run; with an empty forest
            ' list it is left as it was. SelectedItem is read on both combo boxes, so both need a
            ' selection whenever forests are listed.
            If FrmMain.CbInventoryForests.Items.Count > 0 Then
                lngIDInventory = GetSelectedInventoryID(FrmMain.CbInventoryForests.SelectedItem.ToString.Trim, FrmMain.CBInventoryDatesByForest.SelectedItem.ToString.Trim)
                Dim intIDInventory As Integer = CInt(lngIDInventory)
            End If
            '****************************************************************************************************************************
            lstClOSVersion = GetOSVersion()
            '****************************************************************************************************************************

            lstADObjectInfo = New List(Of ClassADObjectInfo)
            lstADObjectInfo = GetADObjectInfo()

            lstComputerAttributes = New List(Of ClassComputerAttributes)
            lstComputerAttributes = GetComputerAttributes()
            '****************************************************************************************************************************
            ShowComputersInListView()
            '****************************************************************************************************************************
            Dim intOSVersionIndex As Integer
            Dim intSPNIndex As Integer
            Dim intPrimaryGroupIDIndex As Integer
            ' One pass over the computers builds all three tallies. The loop variable is the
            ' clComputerAttributes field, which the FindIndex lambdas inside the loop read.
            For Each clComputerAttributes In lstComputerAttributes
                ' Server and client entries can share a build number, so the OS type decides which
                ' catalogue entry a computer counts toward. A name containing SERVER, in any case,
                ' matches only entries whose OSType is SERVER; any other name matches only CLIENT
                ' entries.
                If clComputerAttributes.OperatingSystem.ToUpper.Contains("SERVER") Then
                    intOSVersionIndex = lstClOSVersion.FindIndex(Function(F) F.OSBuildNumber = clComputerAttributes.OSBuildNumber And F.OSType.ToUpper = "SERVER")
                Else
                    intOSVersionIndex = lstClOSVersion.FindIndex(Function(F) F.OSBuildNumber = clComputerAttributes.OSBuildNumber And F.OSType.ToUpper = "CLIENT")
                End If
                If intOSVersionIndex >= 0 Then
                    lstClOSVersion(intOSVersionIndex).NumberOfComputersInDomain += 1
                Else
                    ' A computer whose build and type match no entry is counted on the entry with
                    ' build number 999999999, if the catalogue has one; otherwise it is counted
                    ' nowhere. For example, a client whose build is absent from the catalogue adds
                    ' 1 to that entry's NumberOfComputersInDomain.
                    intOSVersionIndex = lstClOSVersion.FindIndex(Function(F) F.OSBuildNumber = "999999999")
                    If intOSVersionIndex >= 0 Then
                        lstClOSVersion(intOSVersionIndex).NumberOfComputersInDomain += 1
                    End If
                End If
                '************************************************************************************************************************************
                For Each clServicePrincipalName In clComputerAttributes.lstServicePrincipalName
                    ' Service classes are compared upper-cased, so host and HOST land in one
                    ' entry.
                    intSPNIndex = lstclComputersBySPN.FindIndex(Function(F) F.ServiceClass = clServicePrincipalName.ServiceClass.ToUpper)
                    If intSPNIndex >= 0 Then
                        ' A computer can carry several SPNs of the same class with different hosts
                        ' or ports, so its GUID is added only once per class and the node count is
                        ' computers, not SPNs. For example, SPNs HOST/a and HOST/b on one computer
                        ' leave a single GUID under HOST.
                        If lstclComputersBySPN(intSPNIndex).lstComputerObjectGUID.FindIndex(Function(F) F = clComputerAttributes.ObjectGUID) < 0 Then
                            lstclComputersBySPN(intSPNIndex).lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                        End If
                    Else
                        ' The first SPN of a new class starts that class's entry, with a fresh
                        ' GUID list holding this computer. Because of this, no entry is ever
                        ' created empty.
                        Dim clComputersBySPN As New ClassComputersBySPN
                        Dim lstComputerObjectGUID As New List(Of String)
                        clComputersBySPN.ServiceClass = clServicePrincipalName.ServiceClass.ToUpper
                        lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                        clComputersBySPN.lstComputerObjectGUID = lstComputerObjectGUID
                        lstclComputersBySPN.Add(clComputersBySPN)
                    End If
                Next

                ' Each computer is visited once, so the per-group GUID lists need no duplicate
                ' check. The group name comes from the first computer seen with that ID.
                intPrimaryGroupIDIndex = lstclComputersByPrimaryGroup.FindIndex(Function(F) F.PrimaryGroupID = clComputerAttributes.PrimaryGroupID)
                If intPrimaryGroupIDIndex < 0 Then
                    clComputersByPrimaryGroup = New ClassComputersByPrimaryGroup
                    clComputersByPrimaryGroup.PrimaryGroupID = clComputerAttributes.PrimaryGroupID
                    clComputersByPrimaryGroup.PrimaryGroupName = clComputerAttributes.PrimaryGroupName
                    clComputersByPrimaryGroup.lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                    lstclComputersByPrimaryGroup.Add(clComputersByPrimaryGroup)
                Else
                    lstclComputersByPrimaryGroup(intPrimaryGroupIDIndex).lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                End If
                '*********************************************************************
            Next
            ' Sorting after counting fixes the node order. GetTestResults numbers OS version
            ' leaves in this release-date order and SPN leaves in alphabetical class order, and
            ' those numbers become part of each node's ID and therefore of its Name.
            lstClOSVersion.Sort(Function(x, y) x.OSReleaseDate.CompareTo(y.OSReleaseDate))
            lstclComputersBySPN.Sort(Function(x, y) x.ServiceClass.CompareTo(y.ServiceClass))

            ' Runs last, because it reads every list filled above.
            ShowComputerTestResults()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
        FrmMain.EnableAllButtons()
    End Sub
    ''' <summary>
    ''' Rebuilds the computer list for the selected node, whose Name is its test ID. The first 11
    ''' characters pick the fixed tests (account flags and age buckets) in the first Select. The
    ''' first 8 characters pick the per-item groups (OS version, primary group, SPN) in the second
    ''' Select, where the node Tag carries the build number, group ID or service class. Row numbers
    ''' restart at 1 for every selection.
    ''' </summary>
    Private Sub tvTestResults_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TvTestResults.AfterSelect
        Try
            Dim tnAttributeNode As TreeNode = TvTestResults.SelectedNode
            Dim strTestId As String = tnAttributeNode.Name

            ' Category headers have IDs ending in .00.00, such as 03.05.00.00.00, and selecting
            ' one returns before the lists are cleared, so the previous rows stay. The exception
            ' is 03.00.01.00.00, the all-computers node, which falls through and lists everything.
            If strTestId.EndsWith(".00.00") And strTestId.Substring(0, 11) <> "03.00.01.00" Then
                Exit Sub
            End If
            '****************************************************************************************************************************
            ResetFormListViews()
            '****************************************************************************************************************************
            Dim strTestNumber As String = strTestId.Substring(0, 11)
            Select Case strTestNumber
                Case "03.00.01.00"
                    ShowComputersInListView()
                Case "03.04.00.01"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        ' Flag fields are compared with the string 1. Any other value, including
                        ' an empty one, leaves the computer out, which matches how GetTestResults
                        ' counts the same flag.
                        If clComputerAttributes.UAC_02_AccountDisable = "1" Then
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.04.00.02"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.UAC_06_PassWD_NotReqd = "1" Then
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.04.00.03"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.UAC_17_Dont_Expire_Password = "1" Then
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.04.00.04"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.UAC_20_Trusted_For_Delegation = "1" Then
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.01"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn < 0 Then '- Never
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.02"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn >= 0 And clComputerAttributes.NumberOfDaysAfterLastLogOn <= 1 Then '<= 1 Day
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.03"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn > 1 And clComputerAttributes.NumberOfDaysAfterLastLogOn <= 7 Then '> 1 Day And <= 7 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.04"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn > 7 And clComputerAttributes.NumberOfDaysAfterLastLogOn <= 30 Then '> 7 Days And <= 30 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.05"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn > 30 And clComputerAttributes.NumberOfDaysAfterLastLogOn <= 90 Then '> 30 Days and <= 90 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.06"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn > 90 And clComputerAttributes.NumberOfDaysAfterLastLogOn <= 180 Then '> 90 Days and <= 180 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.05.00.07"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn > 180 Then '> 180 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.06.00.01"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        ' There is no lower bound here, unlike the last-logon buckets. Any value
                        ' <= 1, negative included, falls in this first creation bucket, just as in
                        ' the first branch of the creation count in GetTestResults.
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated <= 1 Then '<= 1 Day
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.06.00.02"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated > 1 And clComputerAttributes.NumberOfDaysAfterBeingCreated <= 7 Then '> 1 Day And <= 7 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.06.00.03"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated > 7 And clComputerAttributes.NumberOfDaysAfterBeingCreated <= 30 Then '> 7 Days And <= 30 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.06.00.04"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated > 30 And clComputerAttributes.NumberOfDaysAfterBeingCreated <= 90 Then '> 30 Days and <= 90 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.06.00.05"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated > 90 And clComputerAttributes.NumberOfDaysAfterBeingCreated <= 180 Then '> 90 Days and <= 180 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.06.00.06"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated > 180 Then '> 180 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.07.00.01"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        ' As with creation, the first modification bucket has no lower bound, so
                        ' any negative day count is listed here and counted here by
                        ' GetTestResults.
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged <= 1 Then '<= 1 Day
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.07.00.02"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged > 1 And clComputerAttributes.NumberOfDaysAfterBeingChanged <= 7 Then '> 1 Day And <= 7 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.07.00.03"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged > 7 And clComputerAttributes.NumberOfDaysAfterBeingChanged <= 30 Then '> 7 Days And <= 30 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.07.00.04"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged > 30 And clComputerAttributes.NumberOfDaysAfterBeingChanged <= 90 Then '> 30 Days and <= 90 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.07.00.05"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged > 90 And clComputerAttributes.NumberOfDaysAfterBeingChanged <= 180 Then '> 90 Days and <= 180 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
                Case "03.07.00.06"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged > 180 Then '> 180 Days
                            InsertedItems += 1
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems)
                        End If
                    Next
            End Select

            ' The 8-character prefix is the attribute part of the ID, for example 03.02.00 for
            ' every primary-group leaf. These cases run after the first Select as well, but no ID
            ' matches both Selects: 03.00.01.00.00 gives 03.00.01, which is not listed here.
            Dim strTestNumberSubstring As String = strTestId.Substring(0, 8)

            Select Case strTestNumberSubstring
                Case "03.01.00"

                    Dim InsertedItems As Integer = 0
                    ' An OS leaf's text is the OS name plus its count, so SERVER anywhere in the
                    ' text decides whether the leaf matches server or non-server computers with
                    ' the build number held in the node Tag.
                    Dim bl_IsServer As Boolean = tnAttributeNode.Text.ToUpper.Contains("SERVER")

                    For Each clComputerAttributes In lstComputerAttributes
                        ' The 999999999 leaf lists computers whose own OSBuildNumber field equals
                        ' 999999999, with no server/client split.
                        If tnAttributeNode.Tag = "999999999" Then
                            If clComputerAttributes.OSBuildNumber = "999999999" Then
                                ' Passing InsertedItems + 1 and then incrementing numbers the rows
                                ' 1, 2, 3, the same as the other cases.
                                InsertRowInComputerListView(clComputerAttributes, InsertedItems + 1)
                                InsertedItems += 1
                            End If
                        ElseIf bl_IsServer Then
                            If clComputerAttributes.OSBuildNumber = tnAttributeNode.Tag And clComputerAttributes.OperatingSystem.ToUpper.Contains("SERVER") Then
                                InsertRowInComputerListView(clComputerAttributes, InsertedItems + 1)
                                InsertedItems += 1
                            End If
                        ElseIf clComputerAttributes.OSBuildNumber = tnAttributeNode.Tag And Not clComputerAttributes.OperatingSystem.ToUpper.Contains("SERVER") Then
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems + 1)
                            InsertedItems += 1
                        End If
                    Next
                Case "03.02.00"
                    Dim InsertedItems As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        ' The node Tag holds the PrimaryGroupID that GetTestResults stored, so
                        ' this lists exactly the computers the node count was taken from.
                        If clComputerAttributes.PrimaryGroupID = tnAttributeNode.Tag Then
                            InsertRowInComputerListView(clComputerAttributes, InsertedItems + 1)
                            InsertedItems += 1
                        End If
                    Next
                Case "03.03.00"

                    ' The Tag holds the service class as stored, already upper-cased. Rows follow
                    ' the class's GUID list, in the order computers were first seen, and each GUID
                    ' is looked up in lstComputerAttributes; a GUID with no matching computer is
                    ' skipped and does not use up a row number.
                    Dim strSPN As String = tnAttributeNode.Tag
                    Dim intSPNIndex As Integer
                    ' Starts at 1 and is passed before being incremented, which gives the same
                    ' numbering as the + 1 form used by the other cases.
                    Dim InsertedItems As Integer = 1

                    intSPNIndex = lstclComputersBySPN.FindIndex(Function(F) F.ServiceClass = strSPN.ToUpper)
                    If intSPNIndex >= 0 Then
                        Dim clComputersbySPN As New ClassComputersBySPN
                        Dim lstComputerObjectGUID As New List(Of String)

                        lstComputerObjectGUID = lstclComputersBySPN(intSPNIndex).lstComputerObjectGUID
                        For Each clComputerObjectGUID In lstComputerObjectGUID
                            Dim intIndex = lstComputerAttributes.FindIndex(Function(F) F.ObjectGUID = clComputerObjectGUID)
                            If intIndex >= 0 Then
                                InsertRowInComputerListView(lstComputerAttributes.Item(intIndex), InsertedItems)
                                InsertedItems += 1
                            End If
                        Next
                    End If

            End Select
            ' Removes the ObjectGUID column that ResetFormListViews added. It runs on every path
            ' that got past the early exit for header nodes.
            FinalizeFormListViewsPresentation()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each filter button keeps its state in a Show/Hide string that GetShowStatus also reads, so
    ''' the string is flipped before ShowHideTVDisabledObjects runs. Grey (128, 128, 128) marks Hide
    ''' and white marks Show.
    ''' </summary>
    Private Sub BtnShowHideTVDisabledObjects_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVDisabledObjects.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                strBtnShowHideTVDisabledObjectsStatus = "Hide"
                BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVDisabledObjectsStatus = "Show"
                BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(255, 255, 255)
            End If
            ShowHideTVDisabledObjects()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle for zero-result tests. The string must change before
    ''' ShowHideTVNodesTestZeroResults runs, because that method and GetShowStatus both branch on
    ''' it.
    ''' </summary>
    Private Sub BtnShowHideTVNodesTestZero_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesTestZero.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                strBtnShowHideTVNodesTestZeroStatus = "Hide"
                BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesTestZeroStatus = "Show"
                BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(255, 255, 255)
            End If
            ShowHideTVNodesTestZeroResults()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle pattern. The Show colour is the green of image index 1, so the button matches
    ''' the icons of level 01 nodes.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel1Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel1Risk.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel1RiskStatus = "Hide"
                BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel1RiskStatus = "Show"
                BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(0, 255, 0)
            End If
            ShowHideTVNodesLevel1RiskResults()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 02 toggle. Its Show colour equals image index 2.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel2Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel2Risk.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel2RiskStatus = "Hide"
                BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel2RiskStatus = "Show"
                BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(175, 213, 16)
            End If
            ShowHideTVNodesLevel2RiskResults()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 03 toggle. Its Show colour equals image index 3.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel3Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel3Risk.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel3RiskStatus = "Hide"
                BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel3RiskStatus = "Show"
                BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(255, 235, 44)
            End If
            ShowHideTVNodesLevel3RiskResults()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 04 toggle. Its Show colour equals image index 4.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel4Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel4Risk.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel4RiskStatus = "Hide"
                BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel4RiskStatus = "Show"
                BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(252, 115, 0)
            End If
            ShowHideTVNodesLevel4RiskResults()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Level 05 toggle. Its Show colour equals image index 5.
    ''' </summary>
    Private Sub BtnShowHideTVNodesLevel5Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel5Risk.Click
        Try
            '**************************************************************************************
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel5RiskStatus = "Hide"
                BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel5RiskStatus = "Show"
                BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(255, 0, 0)
            End If
            ShowHideTVNodesLevel5RiskResults()
            '*************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether a node may be shown, given all seven filter states. The risk filter acts as
    ''' a gate: only levels 01 to 05 whose button is on Show can pass, so 00 and any other code give
    ''' False. strButtonPressed names the filter being switched on; that filter's own condition is
    ''' left unchecked, because the caller has already picked only nodes it applies to, and the
    ''' remaining filters are checked. Any other name, such as RiskLevel3, checks both the
    ''' zero-result and disabled-object filters. An exception is logged and gives False.
    ''' </summary>
    Public Function GetShowStatus(ByVal strObjectStatus As String, ByVal strTestRiskLevel As String, ByVal intTestResult As Integer, ByVal strButtonPressed As String) As Boolean

        Dim blShowStatus As Boolean = False

        Try

            Select Case strTestRiskLevel
                Case "00"
                Case "01"
                    If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then blShowStatus = True
                Case "02"
                    If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then blShowStatus = True
                Case "03"
                    If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then blShowStatus = True
                Case "04"
                    If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then blShowStatus = True
                Case "05"
                    If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then blShowStatus = True
            End Select

            If blShowStatus = True Then

                Select Case strButtonPressed
                    ' Used when disabled objects are being shown, so only the zero-result filter
                    ' is left to apply: a zero result needs the TestZero button on Show.
                    Case "TestDisabled"
                        If intTestResult = 0 Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                blShowStatus = True
                            Else
                                blShowStatus = False
                            End If
                        Else
                            blShowStatus = True
                        End If
                    ' Used when zero results are being shown, so only the disabled-object filter
                    ' remains, and it applies when the status is D.
                    Case "TestZero"
                        If strObjectStatus = "D" Then
                            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blShowStatus = True
                            Else
                                blShowStatus = False
                            End If
                        Else
                            blShowStatus = True
                        End If
                    Case Else
                        ' For example: risk 04, result 0, status E, with the level 4 and
                        ' zero-result buttons on Show. The gate passes, this branch needs status D
                        ' so it is skipped, and the ElseIf sees the zero result and returns True.
                        ' With the zero-result button on Hide it returns False.
                        If intTestResult = 0 And strObjectStatus = "D" Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" And strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blShowStatus = True
                            Else
                                blShowStatus = False
                            End If
                        ElseIf intTestResult = 0 Or strObjectStatus = "D" Then
                            If intTestResult = 0 Then
                                If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                    blShowStatus = True
                                Else
                                    blShowStatus = False
                                End If
                            End If
                            If strObjectStatus = "D" Then
                                If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                    blShowStatus = True
                                Else
                                    blShowStatus = False
                                End If
                            End If
                        Else
                            blShowStatus = True
                        End If
                End Select
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return blShowStatus
    End Function
    ''' <summary>
    ''' On Show, re-attaches each hidden node with status D to its recorded parent, provided
    ''' GetShowStatus agrees the other filters allow it. On Hide, detaches every D node whatever its
    ''' other properties, so hiding always wins. Re-attached nodes are appended at the end of their
    ''' parent's Nodes, so the sorter is reassigned and Sort is called to restore order.
    ''' ShowHideEmptyParentNodes then restores or drops headers whose children changed.
    ''' </summary>
    Public Sub ShowHideTVDisabledObjects()
        Try
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    ' IsVisible keeps a node that is already in the tree from being added a second
                    ' time.
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "TestDisabled") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.ObjectStatus = "D" Then
                        ' If the recorded parent is itself detached, the node still goes under it;
                        ' the parent comes back through ShowHideEmptyParentNodes once it has a
                        ' child.
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.ObjectStatus = "D" Then
                        ' Remove detaches the node from whichever parent holds it, at any level.
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same show/hide pattern, keyed on a TestResult of 0. Headers are recorded with -1 and the
    ''' all-computers node with the computer count, so with computers present neither of them is
    ''' matched here.
    ''' </summary>
    Public Sub ShowHideTVNodesTestZeroResults()
        Try
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "TestZero") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.TestResult = 0 Then
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestResult = 0 Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for nodes whose last ID part is 01. These include the Disabled Account test,
    ''' every last-logon, creation and modification bucket, and every primary-group and SPN leaf.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel1RiskResults()
        Try
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel1") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.TestRiskLevel = "01" Then
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "01" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for level 02. None of the fixed tests uses 02, so only OS version leaves whose
    ''' catalogue RiskLevel is 2 can be affected.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel2RiskResults()
        Try
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel2") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.TestRiskLevel = "02" Then
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "02" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for level 03. As with 02, only OS version leaves can carry this level.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel3RiskResults()
        Try
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel3") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.TestRiskLevel = "03" Then
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "03" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for level 04, which covers PWD Not Required, PWD Does Not Expire and any OS
    ''' version leaf with RiskLevel 4.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel4RiskResults()
        Try
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel4") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.TestRiskLevel = "04" Then
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "04" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for level 05, which covers Trusted For Delegation and any OS version leaf with
    ''' RiskLevel 5.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel5RiskResults()
        Try
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If GetShowStatus(clPCTVTestResultNodes.ObjectStatus, clPCTVTestResultNodes.TestRiskLevel, clPCTVTestResultNodes.TestResult, "RiskLevel5") And Not clPCTVTestResultNodes.IsVisible And clPCTVTestResultNodes.TestRiskLevel = "05" Then
                        clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                        clPCTVTestResultNodes.IsVisible = True
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()
            Else
                '*****************************************************************************
                For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                    If clPCTVTestResultNodes.TestRiskLevel = "05" Then
                        clPCTVTestResultNodes.tvNode.Remove()
                        clPCTVTestResultNodes.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps header nodes (test number 0) in step with their children after a filter change. A
    ''' detached header with at least one descendant goes back under its recorded parent. An
    ''' attached header with none is detached, except the root, which has no recorded parent, and
    ''' 03.00.01.00.00, the all-computers node, which never has children. GetNodeCount(True) counts
    ''' the whole subtree, including children attached while the header was detached.
    ''' </summary>
    Public Sub ShowHideEmptyParentNodes()
        Try
            For Each clPCTVTestResultNodes In lstPCTVTestResultNodes
                ' CLng turns the test-number part into a number, so 00 and 00000 both count as a
                ' header, while a leaf part such as 00003 does not.
                If Not clPCTVTestResultNodes.IsVisible And CLng(clPCTVTestResultNodes.TestNumber) = 0 And clPCTVTestResultNodes.tvNode.GetNodeCount(True) > 0 Then
                    clPCTVTestResultNodes.tvParentNode.Nodes.Add(clPCTVTestResultNodes.tvNode)
                    clPCTVTestResultNodes.IsVisible = True
                End If
                If clPCTVTestResultNodes.IsVisible And CLng(clPCTVTestResultNodes.TestNumber) = 0 And clPCTVTestResultNodes.tvNode.GetNodeCount(True) = 0 And Not IsNothing(clPCTVTestResultNodes.tvParentNode) And clPCTVTestResultNodes.tvNode.Name <> ("03.00.01.00.00") Then
                    clPCTVTestResultNodes.tvParentNode.Nodes.Remove(clPCTVTestResultNodes.tvNode)
                    clPCTVTestResultNodes.IsVisible = False
                End If
            Next
            ' Sorting lays every row out again: Mono's TreeView misplaces rows after removals.
            TvTestResults.TreeViewNodeSorter = New SortNodesByName
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one row whose subitems follow the column order set in
    ''' SetComputerInformationListViewColumns, with the ObjectGUID as subitem index 9 for the SPN
    ''' lookup. The row number is padded on the left to five characters, so 7 becomes four spaces
    ''' then 7; it still passes IsNumeric, and the column-click sorter therefore compares it as a
    ''' number.
    ''' </summary>
    Public Sub InsertRowInComputerListView(ByVal ClComputerAttributes As ClassComputerAttributes, ByVal intRowIterator As Integer)
        Try

            Dim lvviNewRow As New ListViewItem(intRowIterator.ToString.PadLeft(5))
            lvviNewRow.SubItems.Add(ClComputerAttributes.Name)
            lvviNewRow.SubItems.Add(ClComputerAttributes.OperatingSystem)
            lvviNewRow.SubItems.Add(ClComputerAttributes.PrimaryGroupName)
            lvviNewRow.SubItems.Add(ClComputerAttributes.DistinguishedName)

            ' Shows the later of LastLogon and LastLogonTimeStamp, judged by the >= comparison of
            ' the two values, when both parse as dates. Otherwise it shows whichever one parses,
            ' and otherwise an empty cell. For example, a LastLogon one week earlier than
            ' LastLogonTimeStamp shows the timestamp.
            If IsDate(ClComputerAttributes.LastLogon) And IsDate(ClComputerAttributes.LastLogonTimeStamp) Then
                If ClComputerAttributes.LastLogon >= ClComputerAttributes.LastLogonTimeStamp Then
                    lvviNewRow.SubItems.Add(ClComputerAttributes.LastLogon)
                Else
                    lvviNewRow.SubItems.Add(ClComputerAttributes.LastLogonTimeStamp)
                End If
            ElseIf IsDate(ClComputerAttributes.LastLogon) Then
                lvviNewRow.SubItems.Add(ClComputerAttributes.LastLogon)
            ElseIf IsDate(ClComputerAttributes.LastLogonTimeStamp) Then
                lvviNewRow.SubItems.Add(ClComputerAttributes.LastLogonTimeStamp)
            Else
                lvviNewRow.SubItems.Add("")
            End If

            lvviNewRow.SubItems.Add(ClComputerAttributes.OSEndOfSupport)
            lvviNewRow.SubItems.Add(ClComputerAttributes.WhenChanged)
            lvviNewRow.SubItems.Add(ClComputerAttributes.WhenCreated)
            lvviNewRow.SubItems.Add(ClComputerAttributes.ObjectGUID)

            lvComputerInformation.Items.Add(lvviNewRow)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds every computer, numbered from 1 in list order, and leaves the view untouched when there
    ''' are none. It does not clear the view first, so callers either clear it through
    ''' ResetFormListViews or call it on a freshly built view, as load does.
    ''' </summary>
    Public Sub ShowComputersInListView()
        Try
            '*****************************************************************************************
            If lstComputerAttributes.Count = 0 Then Exit Sub

            Dim intRowIterator As Integer = 1
            For Each ClComputerAttributes In lstComputerAttributes
                InsertRowInComputerListView(ClComputerAttributes, intRowIterator)
                intRowIterator += 1
            Next
            '*****************************************************************************************

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Refills the SPN list for one computer, found by ObjectGUID; an unknown GUID leaves the list
    ''' empty. The computer's own lstServicePrincipalName is sorted in place by service class and
    ''' host joined into one string, so the new order stays in lstComputerAttributes. For example,
    ''' HOST plus web sorts before HTTP plus web because HOS comes before HTT. The found computer is
    ''' also stored in the clComputerAttributes field.
    ''' </summary>
    Public Sub PutSPNInListView(ByVal strSelectedComputerObjectGUID)
        Try
            '****************************************************************************************************************************
            lvComputerSPNInfo.Items.Clear()
            lvComputerSPNInfo.Sorting = SortOrder.None
            '****************************************************************************************************************************
            Dim intIterator As Integer
            Dim intComputerIndex As Integer = lstComputerAttributes.FindIndex(Function(F) F.ObjectGUID = strSelectedComputerObjectGUID)
            If intComputerIndex >= 0 Then
                clComputerAttributes = lstComputerAttributes(intComputerIndex)
                intIterator = 0
                clComputerAttributes.lstServicePrincipalName.Sort(Function(x, y) (x.ServiceClass & x.Host).CompareTo(y.ServiceClass & y.Host))
                For Each clServicePrincipalName In clComputerAttributes.lstServicePrincipalName
                    intIterator += 1
                    Dim lvviNewRow As New ListViewItem(intIterator.ToString.PadLeft(5))
                    lvviNewRow.SubItems.Add(clServicePrincipalName.ServiceClass)
                    lvviNewRow.SubItems.Add(clServicePrincipalName.Host)
                    lvviNewRow.SubItems.Add(clServicePrincipalName.Port)
                    lvviNewRow.SubItems.Add(clServicePrincipalName.ServiceName)
                    lvviNewRow.SubItems.Add(clServicePrincipalName.SPNApplication)
                    lvComputerSPNInfo.Items.Add(lvviNewRow)
                Next
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' The direction flips on repeated clicks of the same column and resets to ascending on a new
    ''' column. The comparer is chosen from the first row only: if its cell in that column passes
    ''' IsNumeric, the numeric comparer sorts the whole column, otherwise the string comparer does.
    ''' With an empty list the clicked column is recorded in lvComputerSortColumn, but the sort
    ''' settings and the last-column record stay as they were.
    ''' </summary>
    Private Sub lvComputerInformation_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvComputerInformation.ColumnClick
        Try
            lvComputerSortColumn = e.Column
            Dim strSortColumn As String = lvComputerInformation.Columns.Item(lvComputerSortColumn).Text
            If lvComputerInformation.Items.Count > 0 Then
                '********************************************************************************************************************************
                If lvComputerLastSortColumn = lvComputerSortColumn Then
                    ' For example, two clicks on Computer give Ascending then Descending, and a
                    ' third gives Ascending again.
                    If lvComputerInformation.Sorting = SortOrder.Ascending Then
                        lvComputerInformation.Sorting = SortOrder.Descending
                    Else
                        lvComputerInformation.Sorting = SortOrder.Ascending
                    End If
                Else
                    lvComputerInformation.Sorting = SortOrder.Ascending
                End If
                If IsNumeric(lvComputerInformation.Items(0).SubItems(lvComputerSortColumn).Text) Then
                    lvComputerInformation.ListViewItemSorter = New ListViewItemComparer_Number(CInt(lvComputerSortColumn), lvComputerInformation.Sorting)
                Else
                    lvComputerInformation.ListViewItemSorter = New ListViewItemComparer_String(CInt(lvComputerSortColumn), lvComputerInformation.Sorting)
                End If
                lvComputerInformation.Sort()
                lvComputerLastSortColumn = lvComputerSortColumn
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same logic as the computer list, with one extra check: a first-row cell that is not numeric
    ''' but parses as a date gets the date comparer.
    ''' </summary>
    Private Sub lvComputerSPNInfo_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvComputerSPNInfo.ColumnClick
        Try
            lvComputerSPNInformationSortColumn = e.Column
            If lvComputerSPNInfo.Items.Count > 0 Then
                '********************************************************************************************************************************
                If lvComputerSPNInformationLastSortColumn = lvComputerSPNInformationSortColumn Then
                    If lvComputerSPNInfo.Sorting = SortOrder.Ascending Then
                        lvComputerSPNInfo.Sorting = SortOrder.Descending
                    Else
                        lvComputerSPNInfo.Sorting = SortOrder.Ascending
                    End If
                Else
                    lvComputerSPNInfo.Sorting = SortOrder.Ascending
                End If
                If IsNumeric(lvComputerSPNInfo.Items(0).SubItems(lvComputerSPNInformationSortColumn).Text) Then
                    lvComputerSPNInfo.ListViewItemSorter = New ListViewItemComparer_Number(CInt(lvComputerSPNInformationSortColumn), lvComputerSPNInfo.Sorting)
                ElseIf IsDate(lvComputerSPNInfo.Items(0).SubItems(lvComputerSPNInformationSortColumn).Text) Then
                    lvComputerSPNInfo.ListViewItemSorter = New ListViewItemComparer_Date(CInt(lvComputerSPNInformationSortColumn), lvComputerSPNInfo.Sorting)
                Else
                    lvComputerSPNInfo.ListViewItemSorter = New ListViewItemComparer_String(CInt(lvComputerSPNInformationSortColumn), lvComputerSPNInfo.Sorting)
                End If
                lvComputerSPNInfo.Sort()
                lvComputerSPNInformationLastSortColumn = lvComputerSPNInformationSortColumn
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the tree from scratch: the root Computers node, the all-computers entry, and seven
    ''' category headers, each filled by GetTestResults. IDs have five parts, stored as
    ''' ClasseNumber, AttributeNumber, AttributeRiskLevel, TestNumber and TestRiskLevel; for
    ''' example, 03.05.00.00.00 is the Last LogOn header. A result of -1 keeps the count out of a
    ''' header's text. With no computers, only the root is added.
    ''' </summary>
    Public Sub ShowComputerTestResults()
        Try
            TvTestResults.Nodes.Clear()
            '*******************************************************************************************************************************************************************************************************
            Dim intComputerTestResult As Integer = lstComputerAttributes.Count
            ' The count is passed in, but a node without a parent is added with its plain text, so
            ' the root shows no count.
            Dim tnComputersNode As TreeNode = InsertNodeInTreeViewTestResults(Nothing, "03.00.00.00.00", "Computers", "F", intComputerTestResult)
            If intComputerTestResult > 0 Then
                ' 03.00.01.00.00 has test number 00, so it is added like a header, but with the
                ' computer count in its text and never any children.
                GetTestResults(tnComputersNode, "03.00.01.00.00", "Computers")
            Else
                Exit Sub
            End If
            '*******************************************************************************************************************************************************************************************************
            Dim tnOSVersionNode As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.01.00.00.00", "OS Version", "", -1)
            GetTestResults(tnOSVersionNode, "03.01.00", "OS Version")
            '*******************************************************************************************************************************************************************************************************
            Dim tnPrimaryGroupLevel1Node As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.02.00.00.00", "Primary Group", "", -1)
            GetTestResults(tnPrimaryGroupLevel1Node, "03.02.00", "Primary Group")
            '*******************************************************************************************************************************************************************************************************
            Dim tnSPNNode As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.03.00.00.00", "Service Principal Name", "", -1)
            GetTestResults(tnSPNNode, "03.03.00", "Service Principal Name")
            '*******************************************************************************************************************************************************************************************************
            Dim tnComputerAccountStatusNode As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.04.00.00.00", "Computer Account Status", "", -1)
            GetTestResults(tnComputerAccountStatusNode, "03.04.00", "Computer Account Status")
            '*******************************************************************************************************************************************************************************************************
            Dim tnLastLogOnNode As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.05.00.00.00", "Last LogOn", "", -1)
            GetTestResults(tnLastLogOnNode, "03.05.00", "Last LogOn")
            '*******************************************************************************************************************************************************************************************************
            Dim tnComputerCreationNode As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.06.00.00.00", "Created", "", -1)
            GetTestResults(tnComputerCreationNode, "03.06.00", "Created")
            '*******************************************************************************************************************************************************************************************************
            Dim tnComputerModificationNode As TreeNode = InsertNodeInTreeViewTestResults(tnComputersNode, "03.07.00.00.00", "Changed", "", -1)
            GetTestResults(tnComputerModificationNode, "03.07.00", "Changed")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates one node from a five-part ID and always records it in lstPCTVTestResultNodes, but
    ''' attaches it only when the rules below allow. Roots and nodes with test number 0 are always
    ''' attached. Leaves are attached only when the status is empty or E and the result is above 0;
    ''' the rest wait for a show filter. strInfoForNodeTag goes into Tag, where AfterSelect reads
    ''' build numbers, group IDs and service classes. The node is returned even when it is not
    ''' attached.
    ''' </summary>
    Public Function InsertNodeInTreeViewTestResults(tvParentNode As TreeNode, strTestID As String, strNodeText As String, strObjectStatus As String, intTestResul As Integer, Optional strInfoForNodeTag As String = "") As TreeNode

        Dim tnNewNode = New TreeNode
        Try
            ' An ID with fewer than five parts makes the indexing below throw; the Catch logs it
            ' and a blank, unrecorded node is returned.
            Dim strTestIDInfo As String() = strTestID.Split(".")
            Dim strClasseNumber As String = strTestIDInfo(0)
            Dim strAttributeNumber As String = strTestIDInfo(1)
            Dim strAttributeRiskLevel As String = strTestIDInfo(2)
            Dim strTestNumber As String = strTestIDInfo(3)
            Dim strTestRiskLevel As String = strTestIDInfo(4)

            Dim blIsVisible As Boolean

            If IsNothing(tvParentNode) Then

                tnNewNode.Name = strTestID
                tnNewNode.Text = strNodeText
                tnNewNode.Tag = strInfoForNodeTag
                tnNewNode.SelectedImageIndex = 0
                tnNewNode.ImageIndex = 0
                TvTestResults.Nodes.Add(tnNewNode)
                blIsVisible = True

            Else
                If CLng(strTestNumber) = 0 Then
                    tnNewNode.Name = strTestID
                    tnNewNode.Text = strNodeText
                    tnNewNode.Tag = strInfoForNodeTag
                    tnNewNode.SelectedImageIndex = 0
                    tnNewNode.ImageIndex = 0
                    ' A negative result marks a header without a count: 03.05.00.00.00 with -1
                    ' shows as Last LogOn, while 03.00.01.00.00 with 120 shows as Computers [120].
                    If intTestResul >= 0 Then
                        tnNewNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tnNewNode.Text = strNodeText
                    End If
                Else
                    ' Leaf path: the text always carries the count, and the icon follows the test
                    ' risk level.
                    tnNewNode.Name = strTestID
                    tnNewNode.Tag = strInfoForNodeTag
                    tnNewNode.SelectedImageIndex = 0
                    tnNewNode.ImageIndex = 0

                    ' The status code comes first, in brackets, when there is one. Status D, name
                    ' X and result 3 give [D] X [3]; no status gives X [3].
                    If strObjectStatus.Length > 0 Then
                        tnNewNode.Text = "[" & strObjectStatus & "] " & strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tnNewNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    End If

                    ' The last ID part picks the icon: 01 to 05 select images 1 to 5, while 00 or
                    ' any other code keeps the neutral image 0 set above.
                    Select Case strTestRiskLevel
                        Case "00"
                            tnNewNode.ImageIndex = 0
                            tnNewNode.SelectedImageIndex = 0
                        Case "01"
                            tnNewNode.ImageIndex = 1
                            tnNewNode.SelectedImageIndex = 1
                        Case "02"
                            tnNewNode.ImageIndex = 2
                            tnNewNode.SelectedImageIndex = 2
                        Case "03"
                            tnNewNode.ImageIndex = 3
                            tnNewNode.SelectedImageIndex = 3
                        Case "04"
                            tnNewNode.ImageIndex = 4
                            tnNewNode.SelectedImageIndex = 4
                        Case "05"
                            tnNewNode.ImageIndex = 5
                            tnNewNode.SelectedImageIndex = 5
                    End Select
                End If

                ' Headers expand their parent as they are added, so the tree opens down to the
                ' category level.
                If CLng(strTestNumber) = 0 Then
                    tvParentNode.Nodes.Add(tnNewNode)
                    blIsVisible = True
                    If Not tvParentNode.IsExpanded Then tvParentNode.Expand()
                Else
                    ' Leaves with a zero result, or with another status such as D, start detached
                    ' with IsVisible False and are attached only later by a show filter. Filter
                    ' button states are not consulted at this point.
                    If strObjectStatus = "" Or strObjectStatus = "E" Then
                        If intTestResul > 0 Then
                            tvParentNode.Nodes.Add(tnNewNode)
                            blIsVisible = True
                        Else
                            blIsVisible = False
                        End If
                    Else
                        blIsVisible = False
                    End If
                End If

            End If
            '************************************************************************************************************************************************************
            Dim clPCTVTestResultNodes As New PCTVTestResultNodes
            ' The parent is recorded even for detached leaves, because the show methods re-attach
            ' each node to exactly this parent; for a root it is Nothing, which
            ' ShowHideEmptyParentNodes relies on to leave roots alone.
            clPCTVTestResultNodes.tvParentNode = tvParentNode
            clPCTVTestResultNodes.tvNode = tnNewNode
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
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return tnNewNode
    End Function
    ''' <summary>
    ''' Adds the children of one category header, chosen by the first eight characters of strTestID.
    ''' The per-item categories (OS version, primary group, SPN) build leaf IDs from strTestID, a
    ''' five-digit item number and a risk part. The fixed categories append .test.risk suffixes such
    ''' as .04.05. All counts come from the lists built during form load.
    ''' </summary>
    Public Sub GetTestResults(tvParentNode As TreeNode, strTestID As String, strTestDescription As String)

        Try
            '********************************************************************************************************************************
            Dim strAttributeNumber As String = strTestID.Substring(0, 8)
            Select Case strAttributeNumber

                ' The all-computers entry is created here with test number 00, so it behaves like
                ' a header but carries the computer count.
                Case "03.00.01"
                    Dim intNumberOfComputers As Integer
                    intNumberOfComputers = lstComputerAttributes.Count
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "F", intNumberOfComputers)
                Case "03.01.00"
                    Dim intComputersOSVersionInvetoryItem As Integer = 0
                    Dim strItemNumber As String
                    Dim intComputersOSVersion As Integer = 0
                    For Each clOSVersion In lstClOSVersion
                        intComputersOSVersion = clOSVersion.NumberOfComputersInDomain
                        ' Only OS versions with at least one computer get a node, and only those
                        ' advance the item number, so the numbers stay consecutive.
                        If intComputersOSVersion > 0 Then
                            intComputersOSVersionInvetoryItem += 1
                            ' Zero-pads the item number to five digits: item 1 gives 0000 followed
                            ' by 1, and item 12 gives 000 followed by 12. With RiskLevel 3, the
                            ' first leaf ID is 03.01.00.00001.03, and its last part sets the icon
                            ' and the risk filter. Item numbers must stay within five digits,
                            ' since a sixth makes the pad count negative, which New String
                            ' rejects.
                            strItemNumber = New String("0"c, 5 - intComputersOSVersionInvetoryItem.ToString.Length)
                            ' The OSBuildNumber goes into the Tag so AfterSelect can match
                            ' computers by build number.
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strItemNumber & intComputersOSVersionInvetoryItem.ToString & ".0" & clOSVersion.RiskLevel.ToString, clOSVersion.OSName, "", intComputersOSVersion, clOSVersion.OSBuildNumber)
                        End If
                    Next
                Case "03.02.00"
                    Dim intPrimaryGroupInvetoryItem As Integer = 0
                    Dim strItemNumber As String
                    Dim intPrimaryGroup As Integer = 0
                    ' Every primary-group and SPN leaf gets risk 01, hence image 1 and the level
                    ' 01 filter.
                    Dim intRiskLevel As Integer = 1
                    For Each clComputersByPrimaryGroup In lstclComputersByPrimaryGroup
                        intPrimaryGroup = clComputersByPrimaryGroup.lstComputerObjectGUID.Count
                        If intPrimaryGroup > 0 Then
                            intPrimaryGroupInvetoryItem += 1
                            strItemNumber = New String("0"c, 5 - intPrimaryGroupInvetoryItem.ToString.Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strItemNumber & intPrimaryGroupInvetoryItem.ToString & ".0" & intRiskLevel.ToString, clComputersByPrimaryGroup.PrimaryGroupName, "", intPrimaryGroup, clComputersByPrimaryGroup.PrimaryGroupID)
                        End If
                    Next
                Case "03.03.00"
                    Dim intSPNCount As Integer = 0
                    Dim intComputersWithSPN As Integer = 0
                    Dim strItemNumber As String
                    Dim intRiskLevel As Integer = 1
                    ' Every service class gets a node; since each entry is created with its first
                    ' computer, none of these counts is 0.
                    For Each clComputersbySPN In lstclComputersBySPN
                        intSPNCount += 1
                        intComputersWithSPN = clComputersbySPN.lstComputerObjectGUID.Count
                        strItemNumber = New String("0"c, 5 - intSPNCount.ToString.Length)
                        InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strItemNumber & intSPNCount.ToString & ".0" & intRiskLevel.ToString, clComputersbySPN.ServiceClass, "", intComputersWithSPN, clComputersbySPN.ServiceClass)
                    Next
                Case "03.04.00"
                    Dim intCountDisabledAccount As Integer = 0
                    Dim intCountPasswordNotRequired As Integer = 0
                    Dim intCountPasswordNoExpire As Integer = 0
                    Dim intCountTrustedForDelegation As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.UAC_02_AccountDisable = "1" Then intCountDisabledAccount += 1
                        If clComputerAttributes.UAC_06_PassWD_NotReqd = "1" Then intCountPasswordNotRequired += 1
                        If clComputerAttributes.UAC_17_Dont_Expire_Password = "1" Then intCountPasswordNoExpire += 1
                        If clComputerAttributes.UAC_20_Trusted_For_Delegation = "1" Then intCountTrustedForDelegation += 1
                    Next
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "Disabled Account", "", intCountDisabledAccount)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.04", "PWD Not Required", "", intCountPasswordNotRequired)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.04", "PWD Does Not Expire", "", intCountPasswordNoExpire)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.05", "Trusted For Delegation", "", intCountTrustedForDelegation)
                Case "03.05.00"
                    Dim intComputersLastLogonNever As Integer = 0
                    Dim intComputersLastLogonLessOrEqual1Day As Integer = 0
                    Dim intComputersLastLogonGreaterThan1DayLessOrEqual7Days As Integer = 0
                    Dim intComputersLastLogonGreaterThan7DaysLessOrEqual30Days As Integer = 0
                    Dim intComputersLastLogonGreaterThan30DaysLessOrEqual90Days As Integer = 0
                    Dim intComputersLastLogonGreaterThan90DaysLessOrEqual180Days As Integer = 0
                    Dim intComputersLastLogonGreaterThan180Days As Integer = 0
                    ' The ElseIf chain puts each computer in exactly one bucket: a negative day
                    ' count is Never, then upper bounds of 1, 7, 30, 90 and 180, then everything
                    ' above. For example, 7 days goes to > 1 and <= 7, and 8 days goes to > 7 and
                    ' <= 30.
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterLastLogOn < 0 Then
                            intComputersLastLogonNever += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterLastLogOn <= 1 Then
                            intComputersLastLogonLessOrEqual1Day += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterLastLogOn <= 7 Then
                            intComputersLastLogonGreaterThan1DayLessOrEqual7Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterLastLogOn <= 30 Then
                            intComputersLastLogonGreaterThan7DaysLessOrEqual30Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterLastLogOn <= 90 Then
                            intComputersLastLogonGreaterThan30DaysLessOrEqual90Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterLastLogOn <= 180 Then
                            intComputersLastLogonGreaterThan90DaysLessOrEqual180Days += 1
                        Else
                            intComputersLastLogonGreaterThan180Days += 1
                        End If
                    Next
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "Never", "", intComputersLastLogonNever)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "<= 1 Day", "", intComputersLastLogonLessOrEqual1Day)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 1 Day and <= 7 Days", "", intComputersLastLogonGreaterThan1DayLessOrEqual7Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 7 Days And <= 30 Days", "", intComputersLastLogonGreaterThan7DaysLessOrEqual30Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 30 Days and <= 90 Days", "", intComputersLastLogonGreaterThan30DaysLessOrEqual90Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 90 Days and <= 180 Days", "", intComputersLastLogonGreaterThan90DaysLessOrEqual180Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".07.01", "> 180 Days", "", intComputersLastLogonGreaterThan180Days)

                Case "03.06.00"
                    Dim intComputersCreatedLessOrEqual1Day As Integer = 0
                    Dim intComputersCreatedGreaterThan1DayLessOrEqual7Days As Integer = 0
                    Dim intComputersCreatedGreaterThan7DaysLessOrEqual30Days As Integer = 0
                    Dim intComputersCreatedGreaterThan30DaysLessOrEqual90Days As Integer = 0
                    Dim intComputersCreatedGreaterThan90DaysLessOrEqual180Days As Integer = 0
                    Dim intComputersCreatedGreaterThan180Days As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingCreated <= 1 Then
                            intComputersCreatedLessOrEqual1Day += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingCreated <= 7 Then
                            intComputersCreatedGreaterThan1DayLessOrEqual7Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingCreated <= 30 Then
                            intComputersCreatedGreaterThan7DaysLessOrEqual30Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingCreated <= 90 Then
                            intComputersCreatedGreaterThan30DaysLessOrEqual90Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingCreated <= 180 Then
                            intComputersCreatedGreaterThan90DaysLessOrEqual180Days += 1
                        Else
                            intComputersCreatedGreaterThan180Days += 1
                        End If
                    Next
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intComputersCreatedLessOrEqual1Day)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intComputersCreatedGreaterThan1DayLessOrEqual7Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intComputersCreatedGreaterThan7DaysLessOrEqual30Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intComputersCreatedGreaterThan30DaysLessOrEqual90Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intComputersCreatedGreaterThan90DaysLessOrEqual180Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intComputersCreatedGreaterThan180Days)
                Case "03.07.00"
                    Dim intComputersChangedLessOrEqual1Day As Integer = 0
                    Dim intComputersChangedGreaterThan1DayLessOrEqual7Days As Integer = 0
                    Dim intComputersChangedGreaterThan7DaysLessOrEqual30Days As Integer = 0
                    Dim intComputersChangedGreaterThan30DaysLessOrEqual90Days As Integer = 0
                    Dim intComputersChangedGreaterThan90DaysLessOrEqual180Days As Integer = 0
                    Dim intComputersChangedGreaterThan180Days As Integer = 0
                    For Each clComputerAttributes In lstComputerAttributes
                        If clComputerAttributes.NumberOfDaysAfterBeingChanged <= 1 Then
                            intComputersChangedLessOrEqual1Day += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingChanged <= 7 Then
                            intComputersChangedGreaterThan1DayLessOrEqual7Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingChanged <= 30 Then
                            intComputersChangedGreaterThan7DaysLessOrEqual30Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingChanged <= 90 Then
                            intComputersChangedGreaterThan30DaysLessOrEqual90Days += 1
                        ElseIf clComputerAttributes.NumberOfDaysAfterBeingChanged <= 180 Then
                            intComputersChangedGreaterThan90DaysLessOrEqual180Days += 1
                        Else
                            intComputersChangedGreaterThan180Days += 1
                        End If
                    Next
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intComputersChangedLessOrEqual1Day)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intComputersChangedGreaterThan1DayLessOrEqual7Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intComputersChangedGreaterThan7DaysLessOrEqual30Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intComputersChangedGreaterThan30DaysLessOrEqual90Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intComputersChangedGreaterThan90DaysLessOrEqual180Days)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intComputersChangedGreaterThan180Days)
            End Select
            '********************************************************************************************************************************
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub TxtBoxTextToFind_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxTextToFind.TextChanged
        Try
            ' Each keystroke changes the text, so ExecuteTvFind searches afresh and selects the
            ' first match as the user types.
            ExecuteTvFind()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub TxtBoxTextToFind_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBoxTextToFind.KeyDown
        Try
            ' Enter with unchanged text makes ExecuteTvFind step to the next match instead of
            ' searching again.
            If e.KeyCode = Keys.Enter Then
                ' Execute the search logic here
                ExecuteTvFind()
                ' Prevent the newline character from being entered into the text box
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Search state kept between calls of ExecuteTvFind: the last searched text (upper-cased), the
    ''' nodes that matched it in tree order, and the position of the currently selected match.
    ''' </summary>
    Dim strCurrentTextToSearch As String = ""
    Dim strPreviousTextToSearch As String = ""
    Dim LstNodesThatMatch As New List(Of TreeNode)
    Dim intFoundTreeNodeIndex As Integer = 0
    ''' <summary>
    ''' Searches afresh when the text has changed or the last search found nothing, selecting the
    ''' first match or tinting the box light red when there is none. Otherwise it moves to the next
    ''' match and wraps: with three matches the index goes 0, 1, 2, then back to 0. Only nodes
    ''' attached to the tree are found, so nodes hidden by the filters are skipped.
    ''' </summary>
    Private Sub ExecuteTvFind()
        Try
            strCurrentTextToSearch = TxtBoxTextToFind.Text.ToUpper
            ' An empty match list also forces a new search, so pressing Enter after a miss retries
            ' the search rather than indexing an empty list.
            If strCurrentTextToSearch <> strPreviousTextToSearch Or LstNodesThatMatch.Count = 0 Then
                LstNodesThatMatch.Clear()
                intFoundTreeNodeIndex = 0
                ' Both the search and the saved previous text are upper-cased, so retyping the
                ' same word in another case steps to the next match rather than searching again.
                LstNodesThatMatch = SearchTheTreeView(TvTestResults, TxtBoxTextToFind.Text.ToUpper)
                If LstNodesThatMatch.Count > 0 Then
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 255, 255)
                    TvTestResults.SelectedNode = LstNodesThatMatch.Item(intFoundTreeNodeIndex)
                Else
                    ' A light red background signals no match; the white set in the branch above
                    ' restores it once a search succeeds.
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 192, 192)
                End If

                strPreviousTextToSearch = strCurrentTextToSearch
            Else
                If intFoundTreeNodeIndex < LstNodesThatMatch.Count - 1 Then
                    intFoundTreeNodeIndex += 1
                Else
                    intFoundTreeNodeIndex = 0
                End If
                TvTestResults.SelectedNode = LstNodesThatMatch.Item(intFoundTreeNodeIndex)
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first, each parent before its children, comparing upper-cased node text
    ''' with the already upper-cased search text, so matching ignores case. Every text contains the
    ''' empty string, so an empty box matches every attached node.
    ''' </summary>
    Private Function SearchTheTreeView(ByVal TvToBeSearched As TreeView, ByVal strTextToSearch As String) As List(Of TreeNode)
        Dim LstLocalNodesThatMatch As New List(Of TreeNode)
        Try
            Dim tnTreeNode As TreeNode
            For Each tnTreeNode In TvToBeSearched.Nodes
                If tnTreeNode.Text.ToUpper.Contains(strTextToSearch) Then LstLocalNodesThatMatch.Add(tnTreeNode)
                RecursiveSearch(tnTreeNode, strTextToSearch, LstLocalNodesThatMatch)
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return LstLocalNodesThatMatch
    End Function
    ''' <summary>
    ''' Adds matches to the list object the caller passed in, so the results from every depth gather
    ''' in one list, in tree order.
    ''' </summary>
    Private Sub RecursiveSearch(ByVal TnTreeNodeToBeSearched As TreeNode, ByVal strTextToSearch As String, ByVal LstLocalNodesThatMatch As List(Of TreeNode))
        Try
            Dim tnChildTreeNode As TreeNode
            For Each tnChildTreeNode In TnTreeNodeToBeSearched.Nodes
                If tnChildTreeNode.Text.ToUpper.Contains(strTextToSearch) Then LstLocalNodesThatMatch.Add(tnChildTreeNode)
                RecursiveSearch(tnChildTreeNode, strTextToSearch, LstLocalNodesThatMatch)
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Win32 edit-control message that sets the hint text shown while a text box is empty.
    ''' </summary>
    Private Const EM_SETCUEBANNER As Integer = &H1501
    ''' <summary>
    ''' The string parameter is marshalled as a wide-character string, which is the form
    ''' EM_SETCUEBANNER expects in lParam.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (
                                                                      ByVal hWnd As IntPtr,
                                                                      ByVal msg As Integer,
                                                                      ByVal wParam As Integer,
                                                                      <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) _
                                                                      As Integer

    ''' <summary>
    ''' wParam 0 lets the hint disappear while the box has focus. Reading control.Handle creates the
    ''' handle if it does not exist yet, so this can run during Load.
    ''' </summary>
    Private Sub SetCueText(ByVal control As Control, ByVal text As String)
        Try
            SendMessage(control.Handle, EM_SETCUEBANNER, 0, text)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the nine visible columns in the order InsertRowInComputerListView fills the subitems.
    ''' Each width is a share of the list view's width at this moment, raised to the minimum
    ''' computed at construction when it is smaller; for example, a 1200-pixel list gives the
    ''' Computer column 120 pixels unless its minimum is wider. Widths are not recomputed when the
    ''' list is resized later.
    ''' </summary>
    Public Sub SetComputerInformationListViewColumns()
        Try
            Dim intColumnWidth As Integer

            lvComputerInformation.View = View.Details
            '****************************************************************************************************************************************************************************************************
            lvComputerInformation.Columns.Add("#", intLVComputerInfoColumn00MinSize, HorizontalAlignment.Right)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.1)
            If intColumnWidth < intLVComputerInfoColumn01MinSize Then
                intColumnWidth = intLVComputerInfoColumn01MinSize
            End If
            lvComputerInformation.Columns.Add("Computer", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.14)
            If intColumnWidth < intLVComputerInfoColumn02MinSize Then
                intColumnWidth = intLVComputerInfoColumn02MinSize
            End If
            lvComputerInformation.Columns.Add("Operating System", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.15)
            If intColumnWidth < intLVComputerInfoColumn03MinSize Then
                intColumnWidth = intLVComputerInfoColumn03MinSize
            End If
            lvComputerInformation.Columns.Add("Primary Group", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.1)
            If intColumnWidth < intLVComputerInfoColumn04MinSize Then
                intColumnWidth = intLVComputerInfoColumn04MinSize
            End If
            lvComputerInformation.Columns.Add("Distinguished Name", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.03)
            If intColumnWidth < intLVComputerInfoColumn05MinSize Then
                intColumnWidth = intLVComputerInfoColumn05MinSize
            End If
            lvComputerInformation.Columns.Add("Last Logon", intColumnWidth, HorizontalAlignment.Right)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.03)
            If intColumnWidth < intLVComputerInfoColumn06MinSize Then
                intColumnWidth = intLVComputerInfoColumn06MinSize
            End If
            lvComputerInformation.Columns.Add("End Of Support", intColumnWidth, HorizontalAlignment.Right)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.11)
            If intColumnWidth < intLVComputerInfoColumn07MinSize Then
                intColumnWidth = intLVComputerInfoColumn07MinSize
            End If
            lvComputerInformation.Columns.Add("Changed", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerInformation.Width * 0.11)
            If intColumnWidth < intLVComputerInfoColumn08MinSize Then
                intColumnWidth = intLVComputerInfoColumn08MinSize
            End If
            lvComputerInformation.Columns.Add("Created", intColumnWidth, HorizontalAlignment.Left)
            '*********************************************************************************************************************************
            'This line is to add a Hidden 0 width column for the ObjectGUID. This column will be used to generate a list of SPN by Computer.
            intColumnWidth = 0
            lvComputerInformation.Columns.Add("ObjectGUID", intColumnWidth, HorizontalAlignment.Left)
            ' The ObjectGUID column is added and removed straight away, leaving nine columns at
            ' load. ResetFormListViews adds it back, and FinalizeFormListViewsPresentation removes
            ' it, around every later refill.
            lvComputerInformation.Columns.RemoveAt(9)
            '****************************************************************************************************************************************************************************************************
            lvComputerInformation.Sorting = SortOrder.None

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Six columns, in the order PutSPNInListView fills them. Widths are fixed shares of the list's
    ''' width at load, with no minimum except for the # column, which reuses the computer list's #
    ''' minimum.
    ''' </summary>
    Public Sub SetComputerSPNInfoListViewColumns()
        Try
            Dim intColumnWidth As Integer

            lvComputerSPNInfo.View = View.Details
            '****************************************************************************************************************************************************************************************************
            lvComputerSPNInfo.Columns.Add("#", intLVComputerInfoColumn00MinSize, HorizontalAlignment.Right)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerSPNInfo.Width * 0.2)
            lvComputerSPNInfo.Columns.Add("Service Class", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerSPNInfo.Width * 0.15)
            lvComputerSPNInfo.Columns.Add("Host", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerSPNInfo.Width * 0.05)
            lvComputerSPNInfo.Columns.Add("Port", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerSPNInfo.Width * 0.2)
            lvComputerSPNInfo.Columns.Add("Service Name", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            intColumnWidth = CLng(lvComputerSPNInfo.Width * 0.4)
            lvComputerSPNInfo.Columns.Add("Description/Application", intColumnWidth, HorizontalAlignment.Left)
            '****************************************************************************************************************************************************************************************************
            lvComputerSPNInfo.Sorting = SortOrder.None

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub tsmiSelectAll_Click(sender As Object, e As EventArgs) Handles tsmiSelectAll.Click
        Try
            ' The context menu serves both list views; SourceControl is whichever one it was
            ' opened on, so Select All acts on that list.
            SelectAllLVItems(cmdCmputerTestResults.SourceControl)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs) Handles tsmiCopy.Click
        Try
            ' Copies from the list view the context menu was opened on.
            CopyLVItemsToClipboard(cmdCmputerTestResults.SourceControl, 1)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the ObjectGUID from subitem index 9 of the first selected row and shows that
    ''' computer's SPNs. When the selection is cleared nothing happens, so the SPN list keeps the
    ''' last computer's rows.
    ''' </summary>
    Private Sub lvComputerInformation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvComputerInformation.SelectedIndexChanged
        Try
            If lvComputerInformation.Items.Count > 0 Then
                If lvComputerInformation.SelectedItems.Count > 0 Then
                    Dim strSelectedComputerObjectGUID As String = lvComputerInformation.SelectedItems(0).SubItems.Item(9).Text

                    PutSPNInListView(strSelectedComputerObjectGUID)

                End If
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
End Class
