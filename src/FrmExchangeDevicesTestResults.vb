' Builds a report of Exchange mobile-device records. On load it fetches the device records and
' groups each record's ObjectGUID five ways: by user, device ID, type, first word of the OS string
' and access state. It then builds a results tree whose node names encode class, attribute,
' attribute risk, test number and test risk. Selecting a node refills the device ListView, either
' from a group's GUID list or from a day-range filter on the master list. Every node created is
' also recorded in lstPCTVTestResultNodes, which the show/hide buttons use with GetShowStatus to
' detach and re-attach nodes. A search box cycles through nodes whose text matches.
Imports System.Runtime.InteropServices

Public Class FrmExchangeDevicesTestResults


    ''' <summary>
    ''' Window message that SetCueText sends to the search text box to give it grey placeholder
    ''' text. The lParam is marshalled as a wide string because the message takes a Unicode string
    ''' pointer.
    ''' </summary>
    Private Const EM_SETCUEBANNER As Int32 = &H1501
    ''' <summary>
    ''' SendMessage is declared with a String lParam so the cue text can be passed directly. The
    ''' Int32 it returns is not read by SetCueText.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Int32,
        ByVal wParam As Int32, <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) _
    As Int32
    End Function

    ''' <summary>
    ''' Column index of the most recent header click in the device ListView. It is set at the start
    ''' of each ColumnClick.
    ''' </summary>
    Dim lvExchangeDeviceSortColumn As Integer = 0
    ''' <summary>
    ''' Column index of the previous completed sort. ColumnClick compares it with the new column:
    ''' the same column flips the direction, and a different column restarts at ascending.
    ''' </summary>
    Dim lvExchangeDeviceLastSortColumn As Integer = 0

    ''' <summary>
    ''' Master list of device records, loaded once in Load. AfterSelect re-sorts it in place for
    ''' several selections, so its order changes over the form's life. The group lists therefore
    ''' hold ObjectGUID strings rather than positions in this list.
    ''' </summary>
    Dim lstClExchangeDeviceAttributes As New List(Of PublicVariables.ClassExchangeDeviceAttributes)
    ''' <summary>
    ''' Besides holding single records, this field is the loop variable of the For Each loops in
    ''' Load, AfterSelect and GetTestResults. After one of those loops it refers to the last record
    ''' visited.
    ''' </summary>
    Dim ClExchangeDeviceAttributes As PublicVariables.ClassExchangeDeviceAttributes

    ''' <summary>
    ''' One entry per distinct DeviceUserName, each with its own list of ObjectGUIDs. AfterSelect
    ''' finds an entry by comparing its key with the selected node's Tag.
    ''' </summary>
    Dim lstClDeviceByUserName As New List(Of PublicVariables.ClassDeviceByUserName)
    Dim clDeviceByUserName As PublicVariables.ClassDeviceByUserName

    ''' <summary>
    ''' Same grouping as the user list, keyed by MSExchDeviceID.
    ''' </summary>
    Dim lstClDeviceByDeviceID As New List(Of PublicVariables.ClassDeviceByDeviceID)
    Dim clDeviceByDeviceID As PublicVariables.ClassDeviceByDeviceID

    ''' <summary>
    ''' Same grouping keyed by MSExchDeviceType.
    ''' </summary>
    Dim lstClDeviceByDeviceType As New List(Of PublicVariables.ClassDeviceByDeviceType)
    Dim clDeviceByDeviceType As PublicVariables.ClassDeviceByDeviceType

    ''' <summary>
    ''' Same grouping keyed by the first space-separated word of MSExchDeviceOS, not the full
    ''' string.
    ''' </summary>
    Dim lstClDeviceByDeviceOS As New List(Of PublicVariables.ClassDeviceByDeviceOS)
    Dim clDeviceByDeviceOS As PublicVariables.ClassDeviceByDeviceOS

    ''' <summary>
    ''' Grouping by access-state code. Load seeds it with codes 1, 2 and 3 before any device is
    ''' read, so those three groups exist even when no device has that state.
    ''' </summary>
    Dim lstClDeviceByDeviceAccessState As New List(Of PublicVariables.ClassDeviceByDeviceAccessState)
    Dim clDeviceByDeviceAccessState As PublicVariables.ClassDeviceByDeviceAccessState

    ''' <summary>
    ''' Scratch reference. Each new group is given a freshly created list through this field.
    ''' Pointing the field at a new list later does not affect lists already handed to groups.
    ''' </summary>
    Dim lstDeviceObjectGUID As New List(Of String)

    ''' <summary>
    ''' Minimum column widths are computed once, when the form instance is created. Each is the
    ''' width GetListViewColumnWidth returns for a sample header text in Consolas 9.75.
    ''' SetExchangeDeviceInformationListViewColumns uses them as floors for the percentage-based
    ''' widths.
    ''' </summary>
    Dim intLVExchDeviceInfoColumn00MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(6)))
    Dim intLVExchDeviceInfoColumn01MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "User "))
    Dim intLVExchDeviceInfoColumn02MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Operating System "))
    Dim intLVExchDeviceInfoColumn03MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Type "))
    Dim intLVExchDeviceInfoColumn04MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Model "))
    Dim intLVExchDeviceInfoColumn05MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Friendly Name "))
    Dim intLVExchDeviceInfoColumn06MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Operator "))
    Dim intLVExchDeviceInfoColumn07MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "Access State "))
    Dim intLVExchDeviceInfoColumn08MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, "IMEI "))
    ''' <summary>
    ''' The three date columns (09 to 11) take their minimum from twenty spaces rather than a header
    ''' word, so they stay wide enough for a date-time value.
    ''' </summary>
    Dim intLVExchDeviceInfoColumn09MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    Dim intLVExchDeviceInfoColumn10MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))
    Dim intLVExchDeviceInfoColumn11MinSize As Integer = Convert.ToInt64(GetListViewColumnWidth("Consolas", 9.75, Space(20)))

    ''' <summary>
    ''' Image list shared by the results tree. Index 0 is for header and informational nodes, and
    ''' indexes 1 to 5 follow risk levels 01 to 05. InsertNodeInTreeViewTestResults relies on
    ''' exactly this order.
    ''' </summary>
    Dim imglstLVImageList As New ImageList

    ''' <summary>
    ''' Registry of every tree node InsertNodeInTreeViewTestResults creates, whether attached to the
    ''' tree or not. For a detached node this is the only place its TreeNode and intended parent are
    ''' kept, so the show/hide routines can put it back.
    ''' </summary>
    Dim lstPCTVTestResultNodes As New List(Of PublicVariables.PCTVTestResultNodes)
    ''' <summary>
    ''' Matches of the last search, in tree order. ExecuteTvFind steps through them on repeated
    ''' searches.
    ''' </summary>
    Dim LstNodesThatMatch As New List(Of TreeNode)
    ''' <summary>
    ''' Upper-cased text of the search now running. It is compared with strPreviousTextToSearch to
    ''' decide between starting a new search and moving to the next match.
    ''' </summary>
    Dim strCurrentTextToSearch As String = ""
    Dim strPreviousTextToSearch As String = ""
    ''' <summary>
    ''' Position in LstNodesThatMatch of the node now selected. It wraps to 0 after the last match.
    ''' </summary>
    Dim intFoundTreeNodeIndex As Integer = 0

    ''' <summary>
    ''' Form load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmExchangeDevicesTestResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The whole load runs in one Try. An exception anywhere logs the error and skips the
        ' remaining steps, but the EnableAllButtons call after the Try still runs.
        Try

            Application.EnableVisualStyles()

            PnlTestResults.DoubleBuffered(True)
            Panel2.DoubleBuffered(True)
            SplitContainerTestResults.Panel1.DoubleBuffered(True)
            SplitContainerTestResults.Panel2.DoubleBuffered(True)
            lvExchangeDeviceInformation.DoubleBuffered(True)

            ' Gives the search box its placeholder text before the form is shown.
            SetCueText(TxtBoxTextToFind, "Search Results...")
            LoadFormControlsToolTips()

            ' Glyphs are drawn at 64 pixels and the ImageList scales each one to 22 by 22 at
            ' 32-bit depth. This keeps the small icons smooth.
            Dim intImageSize As Integer = 64
            Dim intImageListSize As Integer = 22
            imglstLVImageList.ImageSize = New Size(intImageListSize, intImageListSize)
            imglstLVImageList.ColorDepth = ColorDepth.Depth32Bit

            'Index 0 to 1
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE0E3), "Segoe MDL2 Assets", intImageSize, Color.White))
            'Index 1 to 2
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE904), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(0, 255, 0)))
            'Index 2 to 3
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE905), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(175, 213, 16)))
            'Index 3 to 4
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE906), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(255, 235, 44)))
            'Index 4 to 5
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE907), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(252, 115, 0)))
            'Index 5 to 6
            imglstLVImageList.Images.Add(GenerateBitMapFromFontGlyph(ChrW(&HE908), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(255, 0, 0)))
            ' The list is assigned only after all six images are added, because tree nodes refer
            ' to images by index 0 to 5.
            tvTestResults.ImageList = imglstLVImageList

            ' Columns must exist before any row is inserted: InsertRowInExchangeDeviceListView
            ' writes twelve cells per row, one per column created there.
            SetExchangeDeviceInformationListViewColumns()

            ' The inventory ID is resolved from the main form's forest and date selections before
            ' the device query runs. The step is skipped when no forests are listed.
            If FrmMain.CbInventoryForests.Items.Count > 0 Then
                lngIDInventory = SelectRecords.GetSelectedInventoryID(FrmMain.CbInventoryForests.SelectedItem.ToString().Trim(), FrmMain.CBInventoryDatesByForest.SelectedItem.ToString().Trim())
                Dim intForestID As Integer = lngIDInventory
            End If

            ' Sorting by user name first puts the initial ListView and the GUID order inside every
            ' group in user-name order. For example, records loaded as B(g1), A(g2), B(g3) become
            ' A(g2), B(g1), B(g3).
            lstClExchangeDeviceAttributes = SelectRecords.GetExchangeDevicesInformation()
            lstClExchangeDeviceAttributes.Sort(Function(x, y) x.DeviceUserName.CompareTo(y.DeviceUserName))

            ' The access-state list is rebuilt and seeded with three entries, codes "1" to "3",
            ' each with a description and an empty GUID list. Seeded states get tree nodes even
            ' with no devices; with a count of 0 those nodes start detached.
            lstClDeviceByDeviceAccessState = New List(Of PublicVariables.ClassDeviceByDeviceAccessState)

            clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
            clDeviceByDeviceAccessState.MSExchDeviceAccessState = "1"
            clDeviceByDeviceAccessState.DeviceAccessStateDescription = "1 - Allowed"
            lstDeviceObjectGUID = New List(Of String)
            clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
            lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)

            clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
            clDeviceByDeviceAccessState.MSExchDeviceAccessState = "2"
            clDeviceByDeviceAccessState.DeviceAccessStateDescription = "2 - Blocked"
            lstDeviceObjectGUID = New List(Of String)
            clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
            lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)

            clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
            clDeviceByDeviceAccessState.MSExchDeviceAccessState = "3"
            clDeviceByDeviceAccessState.DeviceAccessStateDescription = "3 - Quarantined"
            lstDeviceObjectGUID = New List(Of String)
            clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
            lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)

            ' Grouping loop. For each record, each of the five group lists is searched with
            ' FindIndex. A match appends the record's GUID to that group; otherwise a new group is
            ' created holding only this GUID. Each record therefore adds exactly one GUID to one
            ' group in each list. Example: sorted records A(g2), B(g1), B(g3) give user groups
            ' A:[g2] and B:[g1, g3]. Each lookup is a linear search.
            Dim intClDeviceAttributesFind As Integer = -1
            For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                intClDeviceAttributesFind = lstClDeviceByUserName.FindIndex(Function(F) F.DeviceUserName = ClExchangeDeviceAttributes.DeviceUserName)
                If intClDeviceAttributesFind >= 0 Then
                    lstClDeviceByUserName(intClDeviceAttributesFind).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                Else
                    clDeviceByUserName = New PublicVariables.ClassDeviceByUserName
                    clDeviceByUserName.DeviceUserName = ClExchangeDeviceAttributes.DeviceUserName

                    lstDeviceObjectGUID = New List(Of String)
                    lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    clDeviceByUserName.lstDeviceObjectGUID = lstDeviceObjectGUID

                    lstClDeviceByUserName.Add(clDeviceByUserName)
                End If

                intClDeviceAttributesFind = lstClDeviceByDeviceID.FindIndex(Function(F) F.MSExchDeviceID = ClExchangeDeviceAttributes.MSExchDeviceID)
                If intClDeviceAttributesFind >= 0 Then
                    lstClDeviceByDeviceID(intClDeviceAttributesFind).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                Else
                    clDeviceByDeviceID = New PublicVariables.ClassDeviceByDeviceID
                    clDeviceByDeviceID.MSExchDeviceID = ClExchangeDeviceAttributes.MSExchDeviceID
                    lstDeviceObjectGUID = New List(Of String)
                    lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    clDeviceByDeviceID.lstDeviceObjectGUID = lstDeviceObjectGUID

                    lstClDeviceByDeviceID.Add(clDeviceByDeviceID)
                End If

                intClDeviceAttributesFind = lstClDeviceByDeviceType.FindIndex(Function(F) F.MSExchDeviceType = ClExchangeDeviceAttributes.MSExchDeviceType)
                If intClDeviceAttributesFind >= 0 Then
                    lstClDeviceByDeviceType(intClDeviceAttributesFind).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                Else
                    clDeviceByDeviceType = New PublicVariables.ClassDeviceByDeviceType
                    clDeviceByDeviceType.MSExchDeviceType = ClExchangeDeviceAttributes.MSExchDeviceType
                    lstDeviceObjectGUID = New List(Of String)
                    lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    clDeviceByDeviceType.lstDeviceObjectGUID = lstDeviceObjectGUID

                    lstClDeviceByDeviceType.Add(clDeviceByDeviceType)
                End If

                ' The OS group uses only the text before the first space, so "Abc 1.2 x" and "Abc
                ' 3.4" both join group "Abc". An empty OS string gives group "". The ListView
                ' still shows the full string.
                Dim strDeviceOS As String() = ClExchangeDeviceAttributes.MSExchDeviceOS.Split(" "c)
                Dim strOperatinSystem As String = strDeviceOS(0).Trim()

                intClDeviceAttributesFind = lstClDeviceByDeviceOS.FindIndex(Function(F) F.MSExchDeviceOS = strOperatinSystem)
                If intClDeviceAttributesFind >= 0 Then
                    lstClDeviceByDeviceOS(intClDeviceAttributesFind).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                Else
                    clDeviceByDeviceOS = New PublicVariables.ClassDeviceByDeviceOS
                    clDeviceByDeviceOS.MSExchDeviceOS = strOperatinSystem

                    lstDeviceObjectGUID = New List(Of String)
                    lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    clDeviceByDeviceOS.lstDeviceObjectGUID = lstDeviceObjectGUID

                    lstClDeviceByDeviceOS.Add(clDeviceByDeviceOS)
                End If

                ' Access state is matched on its code string. A code other than "1", "2" or "3"
                ' starts a new group holding just that code, which the sort below places after the
                ' seeded ones if it sorts later.
                intClDeviceAttributesFind = lstClDeviceByDeviceAccessState.FindIndex(Function(F) F.MSExchDeviceAccessState = ClExchangeDeviceAttributes.MSExchDeviceAccessState)
                If intClDeviceAttributesFind >= 0 Then
                    lstClDeviceByDeviceAccessState(intClDeviceAttributesFind).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                Else
                    clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
                    clDeviceByDeviceAccessState.MSExchDeviceAccessState = ClExchangeDeviceAttributes.MSExchDeviceAccessState

                    lstDeviceObjectGUID = New List(Of String)
                    lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID

                    lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)
                End If
            Next

            ' The full device list is shown before the tree is built, so the form opens listing
            ' every device. This matches what selecting the "Devices" node shows.
            ShowExchangeDevicesInListView()

            ' The group lists are sorted by key before the tree is built. GetTestResults numbers
            ' child nodes in list order, so this sorted order becomes the order of the node names
            ' (for example 00001 for the first user).
            lstClDeviceByUserName.Sort(Function(x, y) x.DeviceUserName.CompareTo(y.DeviceUserName))
            lstClDeviceByDeviceID.Sort(Function(x, y) x.MSExchDeviceID.CompareTo(y.MSExchDeviceID))
            lstClDeviceByDeviceType.Sort(Function(x, y) x.MSExchDeviceType.CompareTo(y.MSExchDeviceType))
            lstClDeviceByDeviceOS.Sort(Function(x, y) x.MSExchDeviceOS.CompareTo(y.MSExchDeviceOS))
            lstClDeviceByDeviceAccessState.Sort(Function(x, y) x.MSExchDeviceAccessState.CompareTo(y.MSExchDeviceAccessState))

            ' Builds the whole tree from the grouped lists. It must come after the sorts above for
            ' the node numbering to follow key order.
            ShowExchangeDevicesTestResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

        ' Placed outside the Try, so the main form's buttons are re-enabled even when loading
        ' failed.
        FrmMain.EnableAllButtons()
    End Sub

    ''' <summary>
    ''' Attaches hover text to the seven show/hide toggle buttons.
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
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reset Form Listviews
    ''' </summary>
    Public Sub ResetFormListViews()
        ' Called by AfterSelect before new rows are added. Setting Sorting to None leaves the new
        ' rows in the order they were inserted until a header is clicked again.
        Try

            lvExchangeDeviceInformation.Items.Clear()

            lvExchangeDeviceInformation.Sorting = SortOrder.None

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tv Test Results AfterSelect
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tvTestResults_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TvTestResults.AfterSelect
        Try

            ' Node names are dotted test IDs such as "04.01.00.00003.01". The substrings taken
            ' below are the routing keys.
            Dim tnSelectedNode As TreeNode = tvTestResults.SelectedNode()
            Dim strSelectedNodeName As String = tnSelectedNode.Name

            ' Header nodes end in ".00.00" (test number and test risk both 00) and have no rows of
            ' their own, so selecting one returns and keeps the ListView as it was.
            ' "04.00.01.00.00" is exempt because it lists every device. For example,
            ' "04.06.00.00.00" returns here, and so does the root "04.00.00.00.00".
            If strSelectedNodeName.EndsWith(".00.00") And Not strSelectedNodeName.Substring(0, 11) = "04.00.01.00" Then
                Exit Sub
            End If

            ' The ListView is cleared only after the header check, so clicking a header does not
            ' empty it.
            ResetFormListViews()

            Select Case strSelectedNodeName.Substring(0, 11)

                ' The "Devices" node restores user-name order, because other selections may have
                ' re-sorted the shared list, and then lists every record numbered from 1.
                Case "04.00.01.00"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.DeviceUserName.CompareTo(y.DeviceUserName))
                    ShowExchangeDevicesInListView()

                Case "04.06.00.01"

                    ' First-sync range up to 1 day. The list is sorted by MSExchFirstSyncTime,
                    ' oldest first. The row counter is incremented before each insert, so row
                    ' numbers start at 1 and stay consecutive even though most records are
                    ' skipped.
                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.MSExchFirstSyncTime.CompareTo(y.MSExchFirstSyncTime))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 1 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Each range excludes its lower bound and includes its upper bound: 1, 7, 30, 90,
                ' 180. This matches the ElseIf chain in GetTestResults, so the count shown on a
                ' node equals the rows listed. A record at exactly 7 days appears here, not in the
                ' next range.
                Case "04.06.00.02"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.MSExchFirstSyncTime.CompareTo(y.MSExchFirstSyncTime))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync > 1 And ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 7 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 7 and up to 30 days. A record at 30 days appears here; one at 31 days
                ' falls to the next node.
                Case "04.06.00.03"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.MSExchFirstSyncTime.CompareTo(y.MSExchFirstSyncTime))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync > 7 And ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 30 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 30 and up to 90 days, for example a record 45 days after first sync.
                Case "04.06.00.04"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.MSExchFirstSyncTime.CompareTo(y.MSExchFirstSyncTime))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync > 30 And ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 90 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 90 and up to 180 days.
                Case "04.06.00.05"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.MSExchFirstSyncTime.CompareTo(y.MSExchFirstSyncTime))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync > 90 And ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 180 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Last range with no upper bound: every record past 180 days.
                Case "04.06.00.06"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.MSExchFirstSyncTime.CompareTo(y.MSExchFirstSyncTime))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync > 180 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' The Created ranges repeat the six first-sync bounds on
                ' NumberOfDaysAfterBeingCreated, with rows in whenCreated order.
                Case "04.07.00.01"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 1 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 1 and up to 7 days since creation.
                Case "04.07.00.02"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated > 1 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 7 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 7 and up to 30 days since creation.
                Case "04.07.00.03"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated > 7 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 30 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 30 and up to 90 days since creation.
                Case "04.07.00.04"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated > 30 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 90 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 90 and up to 180 days since creation.
                Case "04.07.00.05"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated > 90 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 180 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' More than 180 days since creation, with no upper bound.
                Case "04.07.00.06"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenCreated.CompareTo(y.whenCreated))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated > 180 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' The Changed ranges apply the same six bounds to NumberOfDaysAfterBeingChanged,
                ' with rows in whenChanged order.
                Case "04.08.00.01"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 1 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 1 and up to 7 days since the last change.
                Case "04.08.00.02"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged > 1 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 7 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 7 and up to 30 days since the last change.
                Case "04.08.00.03"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged > 7 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 30 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 30 and up to 90 days since the last change.
                Case "04.08.00.04"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged > 30 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 90 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' Range over 90 and up to 180 days since the last change.
                Case "04.08.00.05"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged > 90 And ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 180 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

                ' More than 180 days since the last change.
                Case "04.08.00.06"

                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.whenChanged.CompareTo(y.whenChanged))
                    Dim intRowIterator As Integer = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged > 180 Then
                            intRowIterator += 1
                            InsertRowInExchangeDeviceListView(ClExchangeDeviceAttributes, intRowIterator)
                        End If
                    Next

            End Select

            ' The second Select keys on the first eight characters, which name the attribute
            ' group. It runs after the first Select every time. Prefixes handled above
            ' ("04.00.01", "04.06.00" to "04.08.00") match none of its cases, so only one of the
            ' two Selects adds rows.
            Select Case strSelectedNodeName.Substring(0, 8)

                Case "04.01.00"

                    ' Here the counter starts at 1 and is incremented after each insert, which
                    ' numbers the rows the same way as the day-range cases.
                    Dim intRowIterator As Integer = 1
                    Dim intClDeviceAttributesFind As Integer = -1
                    ' Finds the group whose key equals the node's Tag. GetTestResults set that Tag
                    ' to the user name. If no group matches, the ListView is left empty.
                    intClDeviceAttributesFind = lstClDeviceByUserName.FindIndex(Function(F) F.DeviceUserName = tnSelectedNode.Tag)
                    If intClDeviceAttributesFind < 0 Then
                        Exit Sub
                    End If

                    clDeviceByUserName = lstClDeviceByUserName.Item(intClDeviceAttributesFind)

                    ' Each stored GUID is looked up again in the master list by a linear
                    ' FindIndex, because that list's order depends on earlier selections. Rows
                    ' appear in the order the GUIDs were collected at load. A GUID that cannot be
                    ' found is skipped without using a row number.
                    For Each strDeviceObjectGUID In clDeviceByUserName.lstDeviceObjectGUID
                        intClDeviceAttributesFind = -1
                        intClDeviceAttributesFind = lstClExchangeDeviceAttributes.FindIndex(Function(F) F.ObjectGUID = strDeviceObjectGUID)
                        If intClDeviceAttributesFind >= 0 Then
                            InsertRowInExchangeDeviceListView(lstClExchangeDeviceAttributes.Item(intClDeviceAttributesFind), intRowIterator)
                            intRowIterator = intRowIterator + 1
                        End If
                    Next

                Case "04.02.00"

                    Dim intRowIterator As Integer = 1
                    Dim intClDeviceAttributesFind As Integer = -1
                    ' Device ID nodes carry the MSExchDeviceID as their Tag. Lookup and row
                    ' filling work as in the user case.
                    intClDeviceAttributesFind = lstClDeviceByDeviceID.FindIndex(Function(F) F.MSExchDeviceID = tnSelectedNode.Tag)
                    If intClDeviceAttributesFind < 0 Then
                        Exit Sub
                    End If

                    clDeviceByDeviceID = lstClDeviceByDeviceID.Item(intClDeviceAttributesFind)

                    For Each strDeviceObjectGUID In clDeviceByDeviceID.lstDeviceObjectGUID
                        intClDeviceAttributesFind = -1
                        intClDeviceAttributesFind = lstClExchangeDeviceAttributes.FindIndex(Function(F) F.ObjectGUID = strDeviceObjectGUID)
                        If intClDeviceAttributesFind >= 0 Then
                            InsertRowInExchangeDeviceListView(lstClExchangeDeviceAttributes.Item(intClDeviceAttributesFind), intRowIterator)
                            intRowIterator = intRowIterator + 1
                        End If
                    Next

                Case "04.03.00"

                    Dim intRowIterator As Integer = 1
                    Dim intClDeviceAttributesFind As Integer = -1
                    ' The Tag is only the first OS word, so every record whose OS string starts
                    ' with that word is listed, whatever version follows.
                    intClDeviceAttributesFind = lstClDeviceByDeviceOS.FindIndex(Function(F) F.MSExchDeviceOS = tnSelectedNode.Tag)
                    If intClDeviceAttributesFind < 0 Then
                        Exit Sub
                    End If

                    clDeviceByDeviceOS = lstClDeviceByDeviceOS.Item(intClDeviceAttributesFind)

                    For Each strDeviceObjectGUID In clDeviceByDeviceOS.lstDeviceObjectGUID
                        intClDeviceAttributesFind = -1
                        intClDeviceAttributesFind = lstClExchangeDeviceAttributes.FindIndex(Function(F) F.ObjectGUID = strDeviceObjectGUID)
                        If intClDeviceAttributesFind >= 0 Then
                            InsertRowInExchangeDeviceListView(lstClExchangeDeviceAttributes.Item(intClDeviceAttributesFind), intRowIterator)
                            intRowIterator = intRowIterator + 1
                        End If
                    Next

                Case "04.04.00"

                    Dim intRowIterator As Integer = 1
                    Dim intClDeviceAttributesFind As Integer = -1
                    ' Type nodes carry MSExchDeviceType as their Tag. The rows come from that
                    ' group's GUIDs.
                    intClDeviceAttributesFind = lstClDeviceByDeviceType.FindIndex(Function(F) F.MSExchDeviceType = tnSelectedNode.Tag)
                    If intClDeviceAttributesFind < 0 Then
                        Exit Sub
                    End If

                    clDeviceByDeviceType = lstClDeviceByDeviceType.Item(intClDeviceAttributesFind)

                    For Each strDeviceObjectGUID In clDeviceByDeviceType.lstDeviceObjectGUID
                        intClDeviceAttributesFind = -1
                        intClDeviceAttributesFind = lstClExchangeDeviceAttributes.FindIndex(Function(F) F.ObjectGUID = strDeviceObjectGUID)
                        If intClDeviceAttributesFind >= 0 Then
                            InsertRowInExchangeDeviceListView(lstClExchangeDeviceAttributes.Item(intClDeviceAttributesFind), intRowIterator)
                            intRowIterator = intRowIterator + 1
                        End If
                    Next

                Case "04.05.00"

                    Dim intRowIterator As Integer = 1
                    Dim intClDeviceAttributesFind As Integer = -1
                    ' Access-state groups are matched on their description, not the code, because
                    ' the tree node's Tag holds DeviceAccessStateDescription.
                    intClDeviceAttributesFind = lstClDeviceByDeviceAccessState.FindIndex(Function(F) F.DeviceAccessStateDescription = tnSelectedNode.Tag)
                    If intClDeviceAttributesFind < 0 Then
                        Exit Sub
                    End If

                    clDeviceByDeviceAccessState = lstClDeviceByDeviceAccessState.Item(intClDeviceAttributesFind)

                    For Each strDeviceObjectGUID In clDeviceByDeviceAccessState.lstDeviceObjectGUID
                        intClDeviceAttributesFind = -1
                        intClDeviceAttributesFind = lstClExchangeDeviceAttributes.FindIndex(Function(F) F.ObjectGUID = strDeviceObjectGUID)
                        If intClDeviceAttributesFind >= 0 Then
                            InsertRowInExchangeDeviceListView(lstClExchangeDeviceAttributes.Item(intClDeviceAttributesFind), intRowIterator)
                            intRowIterator = intRowIterator + 1
                        End If
                    Next

            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide Disabled Objects Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVDisabledObjects_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVDisabledObjects.Click
        Try

            ' Flips the shared status string between "Show" and "Hide". The icon turns grey when
            ' hidden and white when shown, then the change is applied to the tree.
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                strBtnShowHideTVDisabledObjectsStatus = "Hide"
                BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVDisabledObjectsStatus = "Show"
                BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(255, 255, 255)
            End If

            ShowHideTVDisabledObjects()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide test Results Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVNodesTestZero_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesTestZero.Click
        Try

            ' Same toggle for zero-result tests. The status string is also read by GetShowStatus
            ' when other buttons re-show nodes.
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                strBtnShowHideTVNodesTestZeroStatus = "Hide"
                BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesTestZeroStatus = "Show"
                BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(255, 255, 255)
            End If

            ShowHideTVNodesTestZeroResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide Risk level 1 nodes Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVNodesLevel1Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel1Risk.Click
        Try

            ' Risk level 1 toggle. The shown color matches image index 1 in the tree's image list.
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel1RiskStatus = "Hide"
                BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel1RiskStatus = "Show"
                BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(0, 255, 0)
            End If

            ShowHideTVNodesLevel1RiskResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide Risk level 2 nodes Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVNodesLevel2Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel2Risk.Click
        Try

            ' Risk level 2 toggle. The shown color matches image index 2.
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel2RiskStatus = "Hide"
                BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel2RiskStatus = "Show"
                BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(175, 213, 16)
            End If

            ShowHideTVNodesLevel2RiskResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide Risk level 3 nodes Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVNodesLevel3Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel3Risk.Click
        Try

            ' Risk level 3 toggle. The shown color matches image index 3.
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel3RiskStatus = "Hide"
                BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel3RiskStatus = "Show"
                BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(255, 235, 44)
            End If

            ShowHideTVNodesLevel3RiskResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide Risk level 4 nodes Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVNodesLevel4Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel4Risk.Click
        Try

            ' Risk level 4 toggle. The shown color matches image index 4.
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel4RiskStatus = "Hide"
                BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel4RiskStatus = "Show"
                BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(252, 115, 0)
            End If

            ShowHideTVNodesLevel4RiskResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show / Hide Risk level 5 nodes Button Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnShowHideTVNodesLevel5Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel5Risk.Click
        Try

            ' Risk level 5 toggle. The shown color matches image index 5.
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel5RiskStatus = "Hide"
                BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(128, 128, 128)
            Else
                strBtnShowHideTVNodesLevel5RiskStatus = "Show"
                BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(255, 0, 0)
            End If

            ShowHideTVNodesLevel5RiskResults()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show Disabled Objects / Zero Results
    ''' </summary>
    ''' <param name="strObjectStatus"></param>
    ''' <param name="strTestRiskLevel"></param>
    ''' <param name="intTestResult"></param>
    ''' <param name="strButtonPressed"></param>
    ''' <returns></returns>
    Public Function GetShowStatus(ByVal strObjectStatus As String, ByVal strTestRiskLevel As String,
        ByVal intTestResult As Integer, ByVal strButtonPressed As String) As Boolean
        ' Starts at False and passes two gates. First the node's risk-level button must be "Show".
        ' Then the zero-result and disabled-object filters that could still hide it are checked.
        ' Risk "00" never sets True, so header and informational records get False and the show
        ' loops never re-attach them; ShowHideEmptyParentNodes handles those.
        Dim blnDisplay As Boolean = False

        Try

            'First check risk level
            Select Case strTestRiskLevel
                Case Is = "00"
                    'Informational Nodes
                Case Is = "01"
                    If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                        blnDisplay = True
                    End If
                Case Is = "02"
                    If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                        blnDisplay = True
                    End If
                Case Is = "03"
                    If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                        blnDisplay = True
                    End If
                Case Is = "04"
                    If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                        blnDisplay = True
                    End If
                Case Is = "05"
                    If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                        blnDisplay = True
                    End If
            End Select

            ' The second gate runs only when the risk level allows display. Its checks depend on
            ' which button asked.
            If blnDisplay = True Then

                'Second check result/type/status
                Select Case strButtonPressed
                    ' When the disabled-objects button asks, the caller deals with disabled status
                    ' itself, so only the zero-result filter is checked. Example: result 0 with
                    ' zero-results set to "Hide" returns False, and the disabled node stays
                    ' detached.
                    Case Is = "TestDisabled"
                        If intTestResult = 0 Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                blnDisplay = True
                            Else
                                blnDisplay = False
                            End If
                        Else
                            blnDisplay = True
                        End If

                    ' When the zero-results button asks, only the disabled-objects filter is
                    ' checked. A node with status "D" reappears only if disabled objects are
                    ' shown.
                    Case Is = "TestZero"
                        If strObjectStatus = "D" Then
                            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blnDisplay = True
                            Else
                                blnDisplay = False
                            End If
                        Else
                            blnDisplay = True
                        End If
                    ' Risk buttons must respect both filters. A zero-result disabled node needs
                    ' both shown. Otherwise whichever single condition applies decides. Example:
                    ' risk "03", result 0, status "", zero-results "Hide" returns False.
                    Case Else
                        If intTestResult = 0 And strObjectStatus = "D" Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" And strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blnDisplay = True
                            Else
                                blnDisplay = False
                            End If
                        ElseIf intTestResult = 0 Or strObjectStatus = "D" Then
                            If intTestResult = 0 Then
                                If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                    blnDisplay = True
                                Else
                                    blnDisplay = False
                                End If
                            End If
                            If strObjectStatus = "D" Then
                                If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                    blnDisplay = True
                                Else
                                    blnDisplay = False
                                End If
                            End If
                        Else
                            blnDisplay = True
                        End If

                End Select

            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return blnDisplay
    End Function

    ''' <summary>
    ''' Function to hide Disabled Objects
    ''' </summary>
    Public Sub ShowHideTVDisabledObjects()
        Try


            ' Show branch: only records that are currently detached, have status "D" and pass
            ' GetShowStatus are re-attached to the parent saved when they were created. Nodes.Add
            ' appends at the end, so the tree is re-sorted by name afterwards.
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "TestDisabled") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.ObjectStatus = "D" Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                ' Hide branch: every disabled node is detached, whatever the other filters say.
                ' IsVisible is kept in step so the Show branch knows which nodes to restore.
                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.ObjectStatus = "D" Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ' Headers may have gained or lost their last child, so they are re-checked after every
            ' change.
            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Function to show / hide Zero results
    ''' </summary>
    Public Sub ShowHideTVNodesTestZeroResults()
        Try

            ' Same show/hide pattern, with TestResult 0 as the criterion. Test nodes with a zero
            ' count are left detached at creation, so this is what makes empty day ranges or
            ' unused access states appear.
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "TestZero") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.TestResult = 0 Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.TestResult = 0 Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show / hide Risk level 1 nodes
    ''' </summary>
    Public Sub ShowHideTVNodesLevel1RiskResults()
        Try

            ' Same show/hide pattern for test risk "01". Nodes hidden by the zero or disabled
            ' filters stay hidden because of GetShowStatus.
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "RiskLevel1") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.TestRiskLevel = "01" Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.TestRiskLevel = "01" Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show / hide Risk level 2 nodes
    ''' </summary>
    Public Sub ShowHideTVNodesLevel2RiskResults()
        Try

            ' Same show/hide pattern for test risk "02".
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "RiskLevel2") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.TestRiskLevel = "02" Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.TestRiskLevel = "02" Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show / hide Risk level 3 nodes
    ''' </summary>
    Public Sub ShowHideTVNodesLevel3RiskResults()
        Try

            ' Same show/hide pattern for test risk "03".
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "RiskLevel3") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.TestRiskLevel = "03" Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.TestRiskLevel = "03" Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show / hide Risk level 4 nodes
    ''' </summary>
    Public Sub ShowHideTVNodesLevel4RiskResults()
        Try

            ' Same show/hide pattern for test risk "04".
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "RiskLevel4") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.TestRiskLevel = "04" Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.TestRiskLevel = "04" Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show / hide Risk level 5 nodes
    ''' </summary>
    Public Sub ShowHideTVNodesLevel5RiskResults()
        Try

            ' Same show/hide pattern for test risk "05".
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                    If GetShowStatus(PCTVTestResultNodes.ObjectStatus, PCTVTestResultNodes.TestRiskLevel,
                        PCTVTestResultNodes.TestResult, "RiskLevel5") = True Then
                        If PCTVTestResultNodes.IsVisible = False And PCTVTestResultNodes.TestRiskLevel = "05" Then
                            PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                            PCTVTestResultNodes.IsVisible = True
                        End If
                    End If
                Next

                TvTestResults.TreeViewNodeSorter = New SortNodesByName
                TvTestResults.Sort()

            Else

                For Each PCTVTestResultNodes In lstPCTVTestResultNodes
                    If PCTVTestResultNodes.TestRiskLevel = "05" Then
                        PCTVTestResultNodes.tvNode.Remove()
                        PCTVTestResultNodes.IsVisible = False
                    End If
                Next

            End If

            ShowHideEmptyParentNodes()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show / hide EmptyParentNodes
    ''' </summary>
    Public Sub ShowHideEmptyParentNodes()
        Try

            ' Only header records (test number 0, for example "00") are changed here.
            ' GetNodeCount(True) counts all descendants, so a header with any attached child
            ' counts as non-empty.
            For Each PCTVTestResultNodes In lstPCTVTestResultNodes

                ' A detached header that has regained children is re-attached under its saved
                ' parent.
                If PCTVTestResultNodes.IsVisible = False And Convert.ToInt64(PCTVTestResultNodes.TestNumber) = 0 And PCTVTestResultNodes.tvNode.GetNodeCount(True) > 0 Then
                    PCTVTestResultNodes.tvParentNode.Nodes.Add(PCTVTestResultNodes.tvNode)
                    PCTVTestResultNodes.IsVisible = True
                End If

                ' A visible header with no attached descendants is detached. The root is exempt
                ' because it has no parent, and so is the "Devices" node, which has no children
                ' but selects the full list.
                If PCTVTestResultNodes.IsVisible = True And Convert.ToInt64(PCTVTestResultNodes.TestNumber) = 0 And PCTVTestResultNodes.tvNode.GetNodeCount(True) = 0 And
                    IsNothing(PCTVTestResultNodes.tvParentNode) = False And
                    Not PCTVTestResultNodes.tvNode.Name = "04.00.01.00.00" Then
                    PCTVTestResultNodes.tvParentNode.Nodes.Remove(PCTVTestResultNodes.tvNode)
                    PCTVTestResultNodes.IsVisible = False
                End If

            Next
            ' Sorting lays every row out again: Mono's TreeView misplaces rows after removals.
            TvTestResults.TreeViewNodeSorter = New SortNodesByName

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to Insert a row in the Exchange Device Information ListView
    ''' </summary>
    ''' <param name="clExchangeDeviceAttributes"></param>
    ''' <param name="intRowIterator"></param>
    Public Sub InsertRowInExchangeDeviceListView(ByVal clExchangeDeviceAttributes As PublicVariables.ClassExchangeDeviceAttributes, ByVal intRowIterator As Integer)
        ' The item is built as the "#" text plus eleven sub-items, twelve cells in the same order
        ' as the twelve columns SetExchangeDeviceInformationListViewColumns leaves.
        Dim FilterLVItem As ListViewItem
        Try

            ' The row number is padded to five characters, so 7 becomes "    7". It stays
            ' right-aligned, and IsNumeric still accepts it, so ColumnClick sorts this column
            ' numerically.
            FilterLVItem = New ListViewItem(intRowIterator.ToString().PadLeft(5))
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.DeviceUserName)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceOS)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceType)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceModel)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceFriendlyName)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceMobileOperator)
            ' Access state is shown as the code and the record's description joined by " - ".
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & clExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchDeviceIMEI)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.MSExchFirstSyncTime)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.whenChanged)
            FilterLVItem.SubItems.Add(clExchangeDeviceAttributes.whenCreated)

            lvExchangeDeviceInformation.Items.Add(FilterLVItem)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to Show Exchange Devices in ListView
    ''' </summary>
    Public Sub ShowExchangeDevicesInListView()
        Dim intRowIterator As Integer
        Try

            ' An empty list adds nothing and leaves the ListView as it was.
            If lstClExchangeDeviceAttributes.Count = 0 Then
                Exit Sub
            End If

            ' Rows are numbered from 1 in the list's current order, which is user-name order at
            ' both call sites.
            intRowIterator = 1
            For Each clExchangeDeviceItem As PublicVariables.ClassExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                InsertRowInExchangeDeviceListView(clExchangeDeviceItem, intRowIterator)
                intRowIterator = intRowIterator + 1
            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show Exchange Device Information ListView ColumnClick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lvExchangeDeviceInformation_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvExchangeDeviceInformation.ColumnClick
        Try

            ' e.Column is the zero-based index of the clicked header and picks both the cell to
            ' compare and the comparer type.
            lvExchangeDeviceSortColumn = e.Column

            'pobjColumnText sort order was reversed in some of the user controls
            Dim pobjColumnText As String = lvExchangeDeviceInformation.Columns(lvExchangeDeviceSortColumn).Text

            ' Clicks on an empty ListView change neither the sort state nor the last-column
            ' record.
            If lvExchangeDeviceInformation.Items.Count > 0 Then

                ' Toggle trace: the first click on column 0 finds it equal to the initial last
                ' column 0, but Sorting is None, so it becomes Ascending. A second click gives
                ' Descending. Clicking column 3 next restarts at Ascending.
                If lvExchangeDeviceLastSortColumn = lvExchangeDeviceSortColumn Then
                    If lvExchangeDeviceInformation.Sorting = SortOrder.Ascending Then
                        lvExchangeDeviceInformation.Sorting = SortOrder.Descending
                    Else
                        lvExchangeDeviceInformation.Sorting = SortOrder.Ascending
                    End If
                Else
                    lvExchangeDeviceInformation.Sorting = SortOrder.Ascending
                End If

                'Additional conditional statement to identify the Order Type Number/String
                If IsNumeric(lvExchangeDeviceInformation.Items(0).SubItems(lvExchangeDeviceSortColumn).Text) Then
                    lvExchangeDeviceInformation.ListViewItemSorter = New ListViewItemComparer_Number(lvExchangeDeviceSortColumn, lvExchangeDeviceInformation.Sorting)
                Else
                    lvExchangeDeviceInformation.ListViewItemSorter = New ListViewItemComparer_String(lvExchangeDeviceSortColumn, lvExchangeDeviceInformation.Sorting)
                End If

                ' The sort runs with the chosen comparer. The column is then recorded so the next
                ' click on it flips the direction.
                lvExchangeDeviceInformation.Sort()
                lvExchangeDeviceLastSortColumn = lvExchangeDeviceSortColumn

            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to show Exchange Devices Test Results
    ''' </summary>
    Public Sub ShowExchangeDevicesTestResults()
        Try

            ' Clears the tree before building it again from the grouped lists. Called from Load
            ' after those lists are filled and sorted.
            tvTestResults.Nodes.Clear()

            ' The root receives the total device count, but InsertNodeInTreeViewTestResults leaves
            ' root text without a count.
            Dim intNodeTestResult As Integer = lstClExchangeDeviceAttributes.Count

            Dim tnParentNodeTestResult As TreeNode = InsertNodeInTreeViewTestResults(Nothing, "04.00.00.00.00", "Exchange Devices", "F",
                intNodeTestResult)

            ' With no devices, only the root is built and the rest of the tree is skipped.
            If intNodeTestResult > 0 Then
                ' "04.00.01.00.00" is the "Devices" node listing every record. Its test number 00
                ' makes it a header that is always attached.
                GetTestResults(tnParentNodeTestResult, "04.00.01.00.00", "Devices")
            Else
                Exit Sub
            End If

            'Users Devices
            Dim tnParentNodeUsersDevices As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.01.00.00.00", "User Devices", "", -1)
            GetTestResults(tnParentNodeUsersDevices, "04.01.00", "User Devices")

            'Devices ID
            Dim tnParentNodeDevicesID As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.02.00.00.00", "Device ID", "", -1)
            GetTestResults(tnParentNodeDevicesID, "04.02.00", "Device ID")

            'Operating System
            Dim tnParentNodeOS As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.03.00.00.00", "Operating System", "", -1)
            GetTestResults(tnParentNodeOS, "04.03.00", "Operating System")

            'Type
            Dim tnParentNodeType As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.04.00.00.00", "Type", "", -1)
            GetTestResults(tnParentNodeType, "04.04.00", "Type")

            'Access State
            Dim tnParentNodeAccessState As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.05.00.00.00", "Access State", "", -1)
            GetTestResults(tnParentNodeAccessState, "04.05.00", "Access State")

            'First Sync Time
            Dim tnParentNodeFirstSyncTime As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.06.00.00.00", "First Sync Time", "", -1)
            ' The first-sync, created and changed headers get six fixed day-range children each,
            ' rather than one child per group.
            GetTestResults(tnParentNodeFirstSyncTime, "04.06.00", "First Sync Time")

            'Created
            Dim tnParentNodeDeviceCreated As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.07.00.00.00", "Created", "", -1)
            GetTestResults(tnParentNodeDeviceCreated, "04.07.00", "Created")

            'Changed
            Dim tnParentNodeDeviceChanged As TreeNode = InsertNodeInTreeViewTestResults(tnParentNodeTestResult, "04.08.00.00.00", "Changed", "", -1)
            GetTestResults(tnParentNodeDeviceChanged, "04.08.00", "Changed")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to insert a node in the Test Results TreeView
    ''' </summary>
    ''' <param name="tvParentNode"></param>
    ''' <param name="strTestID"></param>
    ''' <param name="strNodeText"></param>
    ''' <param name="strObjectStatus"></param>
    ''' <param name="intTestResul"></param>
    ''' <param name="strInfoForNodeTag"></param>
    ''' <returns></returns>
    Public Function InsertNodeInTreeViewTestResults(ByVal tvParentNode As TreeNode, ByVal strTestID As String,
                                                    ByVal strNodeText As String, ByVal strObjectStatus As String, ByVal intTestResul As Integer,
                                                    Optional strInfoForNodeTag As String = "") As TreeNode

        ' The node is created before the Try, so the caller still gets a TreeNode if parsing
        ' fails. Such a node is not attached or recorded.
        Dim tnNode As New TreeNode
        Try


            ' The ID must have five dot-separated parts. "04.01.00.00003.01" gives class 04,
            ' attribute 01, attribute risk 00, test number 00003 and test risk 01. Fewer parts
            ' throw, and the Catch logs the error.
            Dim strTestIDArray As String() = strTestID.Split(CChar("."))
            Dim strClasseNumber As String = strTestIDArray(0)
            Dim strAttributeNumber As String = strTestIDArray(1)
            Dim strAttributeRiskLevel As String = strTestIDArray(2)
            Dim strTestNumber As String = strTestIDArray(3)
            Dim strTestRiskLevel As String = strTestIDArray(4)

            Dim blnIsVisible As Boolean

            'If there is no parent node then it must be a root node
            If IsNothing(tvParentNode) Then
                'Insert ClasseNumber root node
                tnNode.Name = strTestID
                tnNode.Text = strNodeText
                tnNode.Tag = strInfoForNodeTag
                ' Root nodes get image 0 and plain text. The count argument is ignored.
                tnNode.SelectedImageIndex = 0
                tnNode.ImageIndex = 0
                tvTestResults.Nodes.Add(tnNode)
                blnIsVisible = True
            Else
                'Test Number = "00", Description Parent Node Text without test result and ImageIndex = 0
                If Convert.ToInt64(strTestNumber) = 0 Then
                    ' Header (test number 0) nodes use image 0. A count of 0 or more is appended,
                    ' as in "Devices [12]", while -1 leaves the text plain, as in "User Devices".
                    tnNode.Name = strTestID
                    tnNode.Text = strNodeText
                    tnNode.Tag = strInfoForNodeTag
                    tnNode.SelectedImageIndex = 0
                    tnNode.ImageIndex = 0
                    If intTestResul >= 0 Then
                        tnNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tnNode.Text = strNodeText
                    End If
                Else
                    tnNode.Name = strTestID
                    tnNode.Tag = strInfoForNodeTag
                    tnNode.SelectedImageIndex = 0
                    tnNode.ImageIndex = 0
                    ' Test nodes always show their count. A status prefix is added when one is
                    ' given, so status "D", text "X" and count 3 give "[D] X [3]".
                    If strObjectStatus.Length > 0 Then
                        tnNode.Text = "[" & strObjectStatus & "] " & strNodeText & " [" & intTestResul.ToString & "]"
                    Else
                        tnNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                    End If

                    ' Test risk chooses the icon, 01 to 05 giving image 1 to 5. An unlisted code
                    ' keeps image 0.
                    Select Case strTestRiskLevel
                        Case Is = "00"
                            'Informational Nodes
                            tnNode.ImageIndex = 0
                            tnNode.SelectedImageIndex = 0
                        Case Is = "01"
                            tnNode.ImageIndex = 1
                            tnNode.SelectedImageIndex = 1
                        Case Is = "02"
                            tnNode.ImageIndex = 2
                            tnNode.SelectedImageIndex = 2
                        Case Is = "03"
                            tnNode.ImageIndex = 3
                            tnNode.SelectedImageIndex = 3
                        Case Is = "04"
                            tnNode.ImageIndex = 4
                            tnNode.SelectedImageIndex = 4
                        Case Is = "05"
                            tnNode.ImageIndex = 5
                            tnNode.SelectedImageIndex = 5
                    End Select

                End If

                ' Headers are attached right away and the parent is expanded, so the first level
                ' under the root opens as it is built.
                If Convert.ToInt64(strTestNumber) = 0 Then
                    tvParentNode.Nodes.Add(tnNode)
                    blnIsVisible = True
                    If Not tvParentNode.IsExpanded = True Then
                        tvParentNode.Expand()
                    End If
                Else
                    ' Test nodes are attached only when their status is "" or "E" and their count
                    ' is above 0. Other nodes are built in full but left detached with IsVisible
                    ' False. For example, a day range with no devices starts hidden until zero
                    ' results are shown.
                    If strObjectStatus = "" Or strObjectStatus = "E" Then
                        If intTestResul > 0 Then
                            tvParentNode.Nodes.Add(tnNode)
                            blnIsVisible = True
                        Else
                            blnIsVisible = False
                        End If
                    Else
                        blnIsVisible = False
                    End If
                End If

            End If

            ' Every node is recorded, attached or not, with its parent and parsed ID parts. The
            ' show/hide routines work only from these records.
            Dim PCTVTestResultNodes As New PublicVariables.PCTVTestResultNodes
            PCTVTestResultNodes.tvParentNode = tvParentNode
            PCTVTestResultNodes.tvNode = tnNode
            PCTVTestResultNodes.ObjectStatus = strObjectStatus
            PCTVTestResultNodes.ClasseNumber = strClasseNumber
            PCTVTestResultNodes.AttributeNumber = strAttributeNumber
            PCTVTestResultNodes.AttributeRiskLevel = strAttributeRiskLevel
            PCTVTestResultNodes.TestNumber = strTestNumber
            PCTVTestResultNodes.TestRiskLevel = strTestRiskLevel
            PCTVTestResultNodes.TestResult = intTestResul
            PCTVTestResultNodes.IsVisible = blnIsVisible

            lstPCTVTestResultNodes.Add(PCTVTestResultNodes)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return tnNode
    End Function


    ''' <summary>
    ''' Function to insert Notes in TreeView Tests Results
    ''' </summary>
    ''' <param name="tvParentNode"></param>
    ''' <param name="strTestID"></param>
    ''' <param name="strTestDescription"></param>
    Public Sub GetTestResults(ByVal tvParentNode As TreeNode, ByVal strTestID As String, ByVal strTestDescription As String)

        Try

            ' The first eight characters of the ID (class, attribute and attribute risk) choose
            ' how the children are built.
            Dim strTestCategory As String = strTestID.Substring(0, 8)

            Select Case strTestCategory

                Case "04.00.01"

                    ' "Devices" node: status "F" and the total record count.
                    Dim intNodeTestResult As Integer = lstClExchangeDeviceAttributes.Count
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID, strTestDescription, "F", intNodeTestResult)

                Case "04.01.00"

                    ' Child numbers count only groups with at least one GUID and are zero-padded
                    ' to five digits. The twelfth user group becomes "04.01.00.00012.01", with
                    ' test risk 01, so it shows image 1.
                    Dim intClDeviceAttributesIterator = 0
                    Dim intNodeTestResult As Integer = 0
                    For Each clDeviceByUserName In lstClDeviceByUserName
                        intNodeTestResult = clDeviceByUserName.lstDeviceObjectGUID.Count
                        If intNodeTestResult > 0 Then
                            intClDeviceAttributesIterator = intClDeviceAttributesIterator + 1
                            ' The padding works up to 99999 groups. At six digits the zero count
                            ' would be negative, the String constructor throws, and the Catch ends
                            ' the loop.
                            Dim strIterator As String = New String("0"c, 5 - intClDeviceAttributesIterator.ToString().Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strIterator &
                                intClDeviceAttributesIterator.ToString() & ".01", clDeviceByUserName.DeviceUserName, "", intNodeTestResult, clDeviceByUserName.DeviceUserName)
                        End If
                    Next

                Case "04.02.00"

                    Dim intClDeviceAttributesIterator = 0
                    Dim intNodeTestResult As Integer = 0
                    ' intObjectsCounter stays 1, so ".0" followed by 1 gives a test risk of "01"
                    ' for every device-ID node. The OS and type nodes get the same.
                    Dim intObjectsCounter As Integer = 1
                    For Each clDeviceByDeviceID In lstClDeviceByDeviceID
                        intNodeTestResult = clDeviceByDeviceID.lstDeviceObjectGUID.Count
                        If intNodeTestResult > 0 Then
                            intClDeviceAttributesIterator = intClDeviceAttributesIterator + 1
                            Dim strIterator As String = New String("0"c, 5 - intClDeviceAttributesIterator.ToString().Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strIterator &
                                intClDeviceAttributesIterator.ToString() & ".0" & intObjectsCounter.ToString(), clDeviceByDeviceID.MSExchDeviceID, "",
                                    intNodeTestResult, clDeviceByDeviceID.MSExchDeviceID)
                        End If
                    Next

                Case "04.03.00"

                    Dim intClDeviceAttributesIterator = 0
                    Dim intNodeTestResult As Integer = 0
                    Dim intObjectsCounter As Integer = 1
                    ' OS groups are keyed by the first word of the OS string. Node text and Tag
                    ' are both that word.
                    For Each clDeviceByDeviceOS In lstClDeviceByDeviceOS
                        intNodeTestResult = clDeviceByDeviceOS.lstDeviceObjectGUID.Count
                        If intNodeTestResult > 0 Then
                            intClDeviceAttributesIterator = intClDeviceAttributesIterator + 1
                            Dim strIterator As String = New String("0"c, 5 - intClDeviceAttributesIterator.ToString().Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strIterator &
                                intClDeviceAttributesIterator.ToString() & ".0" & intObjectsCounter.ToString(), clDeviceByDeviceOS.MSExchDeviceOS, "",
                                    intNodeTestResult, clDeviceByDeviceOS.MSExchDeviceOS)
                        End If
                    Next

                Case "04.04.00"

                    Dim intClDeviceAttributesIterator = 0
                    Dim intNodeTestResult As Integer = 0
                    Dim intObjectsCounter As Integer = 1
                    ' Type groups get the same five-digit numbering, with the type as both text
                    ' and Tag.
                    For Each clDeviceByDeviceType In lstClDeviceByDeviceType
                        intNodeTestResult = clDeviceByDeviceType.lstDeviceObjectGUID.Count
                        If intNodeTestResult > 0 Then
                            intClDeviceAttributesIterator = intClDeviceAttributesIterator + 1
                            Dim strIterator As String = New String("0"c, 5 - intClDeviceAttributesIterator.ToString().Length)
                            InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strIterator &
                                intClDeviceAttributesIterator.ToString() & ".0" & intObjectsCounter.ToString(), clDeviceByDeviceType.MSExchDeviceType, "",
                                    intNodeTestResult, clDeviceByDeviceType.MSExchDeviceType)
                        End If
                    Next

                Case "04.05.00"

                    lstClDeviceByDeviceAccessState.FindIndex(Function(F) F.MSExchDeviceAccessState = ClExchangeDeviceAttributes.MSExchDeviceAccessState)
                    ' Unlike the other groups, there is no count check here. Every access state,
                    ' including seeded ones with no devices, gets a node; nodes with a count of 0
                    ' are left detached by InsertNodeInTreeViewTestResults.
                    Dim intClDeviceAttributesIterator = 0
                    Dim intNodeTestResult As Integer = 0
                    Dim intObjectsCounter As Integer = 1
                    For Each clDeviceByDeviceAccessState In lstClDeviceByDeviceAccessState
                        intNodeTestResult = clDeviceByDeviceAccessState.lstDeviceObjectGUID.Count
                        intClDeviceAttributesIterator = intClDeviceAttributesIterator + 1
                        Dim strIterator As String = New String("0"c, 5 - intClDeviceAttributesIterator.ToString().Length)
                        InsertNodeInTreeViewTestResults(tvParentNode, strTestID & "." & strIterator &
                            intClDeviceAttributesIterator.ToString() & ".0" & intObjectsCounter.ToString(), clDeviceByDeviceAccessState.DeviceAccessStateDescription, "",
                                intNodeTestResult, clDeviceByDeviceAccessState.DeviceAccessStateDescription)
                    Next

                Case "04.06.00"

                    ' One counter per day range. The ElseIf chain puts each record in exactly one
                    ' range, using the same bounds as AfterSelect. A record 45 days after first
                    ' sync is counted in the fourth range.
                    Dim intClDeviceAttributesIterator01 = 0
                    Dim intClDeviceAttributesIterator02 = 0
                    Dim intClDeviceAttributesIterator03 = 0
                    Dim intClDeviceAttributesIterator04 = 0
                    Dim intClDeviceAttributesIterator05 = 0
                    Dim intClDeviceAttributesIterator06 = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 1 Then
                            intClDeviceAttributesIterator01 = intClDeviceAttributesIterator01 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 7 Then
                            intClDeviceAttributesIterator02 = intClDeviceAttributesIterator02 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 30 Then
                            intClDeviceAttributesIterator03 = intClDeviceAttributesIterator03 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 90 Then
                            intClDeviceAttributesIterator04 = intClDeviceAttributesIterator04 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterFirstSync <= 180 Then
                            intClDeviceAttributesIterator05 = intClDeviceAttributesIterator05 + 1
                        Else
                            intClDeviceAttributesIterator06 = intClDeviceAttributesIterator06 + 1
                        End If
                    Next

                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intClDeviceAttributesIterator01)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intClDeviceAttributesIterator02)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intClDeviceAttributesIterator03)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intClDeviceAttributesIterator04)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intClDeviceAttributesIterator05)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intClDeviceAttributesIterator06)

                Case "04.07.00"

                    ' Same six ranges counted on NumberOfDaysAfterBeingCreated.
                    Dim intClDeviceAttributesIterator01 = 0
                    Dim intClDeviceAttributesIterator02 = 0
                    Dim intClDeviceAttributesIterator03 = 0
                    Dim intClDeviceAttributesIterator04 = 0
                    Dim intClDeviceAttributesIterator05 = 0
                    Dim intClDeviceAttributesIterator06 = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 1 Then
                            intClDeviceAttributesIterator01 = intClDeviceAttributesIterator01 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 7 Then
                            intClDeviceAttributesIterator02 = intClDeviceAttributesIterator02 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 30 Then
                            intClDeviceAttributesIterator03 = intClDeviceAttributesIterator03 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 90 Then
                            intClDeviceAttributesIterator04 = intClDeviceAttributesIterator04 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingCreated <= 180 Then
                            intClDeviceAttributesIterator05 = intClDeviceAttributesIterator05 + 1
                        Else
                            intClDeviceAttributesIterator06 = intClDeviceAttributesIterator06 + 1
                        End If
                    Next

                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intClDeviceAttributesIterator01)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intClDeviceAttributesIterator02)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intClDeviceAttributesIterator03)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intClDeviceAttributesIterator04)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intClDeviceAttributesIterator05)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intClDeviceAttributesIterator06)

                Case "04.08.00"

                    ' Same six ranges counted on NumberOfDaysAfterBeingChanged.
                    Dim intClDeviceAttributesIterator01 = 0
                    Dim intClDeviceAttributesIterator02 = 0
                    Dim intClDeviceAttributesIterator03 = 0
                    Dim intClDeviceAttributesIterator04 = 0
                    Dim intClDeviceAttributesIterator05 = 0
                    Dim intClDeviceAttributesIterator06 = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        If ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 1 Then
                            intClDeviceAttributesIterator01 = intClDeviceAttributesIterator01 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 7 Then
                            intClDeviceAttributesIterator02 = intClDeviceAttributesIterator02 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 30 Then
                            intClDeviceAttributesIterator03 = intClDeviceAttributesIterator03 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 90 Then
                            intClDeviceAttributesIterator04 = intClDeviceAttributesIterator04 + 1
                        ElseIf ClExchangeDeviceAttributes.NumberOfDaysAfterBeingChanged <= 180 Then
                            intClDeviceAttributesIterator05 = intClDeviceAttributesIterator05 + 1
                        Else
                            intClDeviceAttributesIterator06 = intClDeviceAttributesIterator06 + 1
                        End If
                    Next

                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".01.01", "<= 1 Day", "", intClDeviceAttributesIterator01)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".02.01", "> 1 Day and <= 7 Days", "", intClDeviceAttributesIterator02)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".03.01", "> 7 Days And <= 30 Days", "", intClDeviceAttributesIterator03)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".04.01", "> 30 Days and <= 90 Days", "", intClDeviceAttributesIterator04)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".05.01", "> 90 Days and <= 180 Days", "", intClDeviceAttributesIterator05)
                    InsertNodeInTreeViewTestResults(tvParentNode, strTestID & ".06.01", "> 180 Days", "", intClDeviceAttributesIterator06)

            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Function to Search the Tree View and the RecursiveSearch
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TxtBoxTextToFind_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxTextToFind.TextChanged
        ' Each edit changes the search text, so ExecuteTvFind starts a fresh search and selects
        ' the first match.
        Try
            ExecuteTvFind()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtBoxTextToFind_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBoxTextToFind.KeyDown
        Try
            ' Enter with unchanged text moves to the next match instead of searching again.
            If e.KeyCode = Keys.Enter Then
                ExecuteTvFind()
                e.Handled = True
                e.SuppressKeyPress = True   ' Disable the `beep` sound
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub ExecuteTvFind()
        Try

            ' Both the search text and node texts are upper-cased, making matching
            ' case-insensitive. Typing "abc" after "ABC" counts as the same search.
            strCurrentTextToSearch = TxtBoxTextToFind.Text.ToUpper
            ' A new search runs when the text changed or the previous search found nothing.
            ' Otherwise the stored matches are reused.
            If Not strCurrentTextToSearch = strPreviousTextToSearch Or LstNodesThatMatch.Count = 0 Then
                LstNodesThatMatch.Clear()
                intFoundTreeNodeIndex = 0
                ' An empty search string matches every attached node, because String.Contains
                ' returns True for "".
                LstNodesThatMatch = SearchTheTreeView(tvTestResults, TxtBoxTextToFind.Text.ToUpper)

                If LstNodesThatMatch.Count > 0 Then
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 255, 255)
                    ' Selecting the node raises AfterSelect, so the ListView follows the found
                    ' node.
                    tvTestResults.SelectedNode = LstNodesThatMatch.Item(intFoundTreeNodeIndex)
                Else
                    ' A pink background signals that no node matched.
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 192, 192)
                End If

                strPreviousTextToSearch = strCurrentTextToSearch
            Else
                ' Cycling trace with three matches: the index goes 0 to 1 to 2, then back to 0.
                If intFoundTreeNodeIndex < LstNodesThatMatch.Count - 1 Then
                    intFoundTreeNodeIndex += 1
                Else
                    intFoundTreeNodeIndex = 0
                End If
                tvTestResults.SelectedNode = LstNodesThatMatch.Item(intFoundTreeNodeIndex)
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to Search The TV
    ''' </summary>
    ''' <param name="TvToBeSearched"></param>
    ''' <param name="strTextToSearch"></param>
    ''' <returns></returns>
    Private Function SearchTheTreeView(ByVal TvToBeSearched As TreeView, ByVal strTextToSearch As String) As List(Of TreeNode)
        Dim DirectCast1 As TreeNode
        Dim LstNodesThatMatch As New List(Of TreeNode)
        Try


            ' Only nodes attached to the tree are searched. Nodes detached by the show/hide
            ' filters are not found.
            For Each DirectCast1 In TvToBeSearched.Nodes

                ' Each node is checked before its children, so matches are listed in top-to-bottom
                ' tree order.
                If DirectCast1.Text.ToUpper.Contains(strTextToSearch) Then
                    LstNodesThatMatch.Add(DirectCast1)
                End If

                RecursiveSearch(DirectCast1, strTextToSearch, LstNodesThatMatch)

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return LstNodesThatMatch
    End Function
    ''' <summary>
    ''' Function to Recursive Search The TV
    ''' </summary>
    ''' <param name="TnTreeNodeToBeSearched"></param>
    ''' <param name="strTextToSearch"></param>
    ''' <param name="LstLocalNodesThatMatch"></param>
    Private Sub RecursiveSearch(ByVal TnTreeNodeToBeSearched As TreeNode, ByVal strTextToSearch As String, ByVal LstLocalNodesThatMatch As List(Of TreeNode))

        Dim DirectCastSub As TreeNode
        Try

            ' Walks all descendants depth first and appends matches to the caller's list in place.
            For Each DirectCastSub In TnTreeNodeToBeSearched.Nodes

                If DirectCastSub.Text.ToUpper.Contains(strTextToSearch) Then
                    LstLocalNodesThatMatch.Add(DirectCastSub)
                End If

                RecursiveSearch(DirectCastSub, strTextToSearch, LstLocalNodesThatMatch)

            Next

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Function to SetCueText
    ''' </summary>
    ''' <param name="control"></param>
    ''' <param name="text"></param>
    Private Sub SetCueText(ByVal control As Control, ByVal text As String)
        Try

            ' Reading control.Handle creates the window handle if needed. wParam 0 makes the cue
            ' text disappear once the box has focus.
            SendMessage(control.Handle, EM_SETCUEBANNER, 0, text)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set Exchange Device Information ListView Columns
    ''' </summary>
    Public Sub SetExchangeDeviceInformationListViewColumns()

        Dim intColumnWidth As Integer
        Try

            ' Widths are derived from the ListView's width when this runs, at load, so later
            ' resizing does not change them.
            lvExchangeDeviceInformation.View = View.Details
            ' The "#" column uses only its minimum, a width that fits six characters.
            intColumnWidth = intLVExchDeviceInfoColumn00MinSize
            lvExchangeDeviceInformation.Columns.Add("#", intColumnWidth, HorizontalAlignment.Right)

            ' Each data column takes a share of the ListView width, raised to its minimum. A
            ' 800-pixel ListView gives "User Account" 80 pixels unless the measured minimum is
            ' larger.
            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.100)
            If intColumnWidth < intLVExchDeviceInfoColumn01MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn01MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("User Account", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.140)
            If intColumnWidth < intLVExchDeviceInfoColumn02MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn02MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Operating System", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.150)
            If intColumnWidth < intLVExchDeviceInfoColumn03MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn03MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Type", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.100)
            If intColumnWidth < intLVExchDeviceInfoColumn04MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn04MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Model", intColumnWidth, HorizontalAlignment.Left)

            ' At 3 percent of the width, these four columns will usually fall back to their
            ' measured header minimum.
            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.030)
            If intColumnWidth < intLVExchDeviceInfoColumn05MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn05MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Friendly Name", intColumnWidth, HorizontalAlignment.Right)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.030)
            If intColumnWidth < intLVExchDeviceInfoColumn06MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn06MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Operator", intColumnWidth, HorizontalAlignment.Right)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.030)
            If intColumnWidth < intLVExchDeviceInfoColumn07MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn07MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Access State", intColumnWidth, HorizontalAlignment.Right)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.030)
            If intColumnWidth < intLVExchDeviceInfoColumn08MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn08MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("IMEI", intColumnWidth, HorizontalAlignment.Right)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.110)
            If intColumnWidth < intLVExchDeviceInfoColumn09MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn09MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("First Sync Time", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.110)
            If intColumnWidth < intLVExchDeviceInfoColumn10MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn10MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Changed", intColumnWidth, HorizontalAlignment.Left)

            intColumnWidth = Convert.ToInt64(lvExchangeDeviceInformation.Width * 0.110)
            If intColumnWidth < intLVExchDeviceInfoColumn11MinSize Then
                intColumnWidth = intLVExchDeviceInfoColumn11MinSize
            End If
            lvExchangeDeviceInformation.Columns.Add("Created", intColumnWidth, HorizontalAlignment.Left)

            ' A zero-width "ObjectGUID" column is added as index 12 and then removed by position.
            ' This leaves twelve columns (0 to 11) matching the cells each row holds. Adding a
            ' column before it would make RemoveAt(12) drop a different column.
            intColumnWidth = 0
            lvExchangeDeviceInformation.Columns.Add("ObjectGUID", intColumnWidth, HorizontalAlignment.Left)

            'Last column not necessary
            lvExchangeDeviceInformation.Columns.RemoveAt(12)

            ' Starting with Sorting None keeps rows in insertion order until a header is clicked.
            lvExchangeDeviceInformation.Sorting = SortOrder.None

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Select All LvItems
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tsmiSelectAll_Click(sender As Object, e As EventArgs) Handles tsmiSelectAll.Click
        Try

            ' Acts on the control that opened the shared context menu, so the same menu item
            ' serves whichever control it was opened on.
            SelectAllLVItems(cmdGroupTestResults.SourceControl)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copy LVItems to ClipBoard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs) Handles tsmiCopy.Click
        Try

            ' Passes the context menu's source control to the copy helper, so copying uses
            ' whichever control the menu was opened on.
            CopyLVItemsToClipboard(cmdGroupTestResults.SourceControl, 1)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Class
