Imports Microsoft.Data.Sqlite

''' <summary>
''' The Groups, Computers, Organizational Units and Exchange Devices test results screens, opened as
''' the main window opens them, on the inventory of the stand-in DC.
''' </summary>
Public Class ScreensTests

    ''' <summary>
    ''' Distinguished-name suffix of the inventoried domain; it builds the full DN of Domain Admins
    ''' and is the ending that OU contents and the empty OU are matched by.
    ''' </summary>
    Private Const strDomainDN As String = "DC=corp,DC=example,DC=test"
    ''' <summary>
    ''' Error log text captured by OpenScreen just before a screen loads; AssertNoNewErrors compares
    ''' against it, so errors left in the shared database by earlier tests do not fail this one.
    ''' </summary>
    Private strErrorsBefore As String
    ''' <summary>
    ''' One opener per screen for the tests that loop over every screen; as lambdas, each screen
    ''' opens only when the loop reaches it, after the previous one has been disposed.
    ''' </summary>
    Private ReadOnly fnOpenEveryScreen As Func(Of Form)() = {Function() OpenScreen(Of FrmGroupsTestResults)(), Function() OpenScreen(Of FrmComputersTestResults)(),
                                                             Function() OpenScreen(Of FrmOrganizationalUnitsTestResults)(), Function() OpenScreen(Of FrmExchangeDevicesTestResults)()}

    ''' <summary>Opens the screen with its main window button; notes the error log as it was.</summary>
    Private Function OpenScreen(Of T As Form)() As T
        ' The database is reopened before the snapshot, so the snapshot reads the log the screen
        ' will write to, and anything logged while the screen loads counts as new.
        StartWithInventory()
        strErrorsBefore = ErrorLogText()
        ' Maps each screen type to the main-window button that opens it; a type missing here makes
        ' the lookup below throw KeyNotFoundException.
        Dim dicButtons As New Dictionary(Of Type, Func(Of FrmMain, Button)) From {
            {GetType(FrmGroupsTestResults), Function(f) f.BtnGroupsTestResults},
            {GetType(FrmComputersTestResults), Function(f) f.BtnComputersTestResults},
            {GetType(FrmOrganizationalUnitsTestResults), Function(f) f.BtnOrganizationalUnitsTestResults},
            {GetType(FrmExchangeDevicesTestResults), Function(f) f.BtnExchangeDevicesTestResults}}
        ' Qualified with the module name because, inside this class, the unqualified name would
        ' resolve to this private method instead.
        Return TestSupport.OpenScreen(Of T)(dicButtons(GetType(T)))
    End Function

    Private Sub AssertNoNewErrors()
        ' Exact comparison: a single error logged after the snapshot fails the test, and the
        ' failure shows both log texts.
        Assert.Equal(strErrorsBefore, ErrorLogText())
    End Sub

    ''' <summary>The rows shown: the nodes whose parents are all expanded, top to bottom.</summary>
    Private Function OpenRows(ByVal tnNodes As TreeNodeCollection) As List(Of TreeNode)
        ' Depth-first, parents before children, descending only into expanded nodes, so the order
        ' matches the rows drawn and children of a collapsed node are left out.
        Dim lstRows As New List(Of TreeNode)
        For Each tnNode As TreeNode In tnNodes
            lstRows.Add(tnNode)
            If tnNode.IsExpanded Then lstRows.AddRange(OpenRows(tnNode.Nodes))
        Next
        Return lstRows
    End Function

    ''' <summary>
    ''' Searches every attached node, collapsed branches included; Single throws when none or more
    ''' than one matches, so each lookup also asserts the match is unique.
    ''' </summary>
    Private Function Node(ByVal tvTree As TreeView, ByVal fnMatch As Func(Of TreeNode, Boolean)) As TreeNode
        Return TreeNodes(tvTree.Nodes).Single(fnMatch)
    End Function

    ''' <summary>The count a node shows at the end of its text, e.g. 3 for "iPhone [3]".</summary>
    Private Function NodeCount(ByVal tnNode As TreeNode) As Long
        ' Takes the digits inside the final brackets, e.g. 0 for "GG-Empty [0]"; a text with no
        ' trailing count leaves the group empty and CLng throws, so only counted nodes may be
        ' passed.
        Return CLng(System.Text.RegularExpressions.Regex.Match(tnNode.Text, "\[(\d+)\]$").Groups(1).Value)
    End Function

    Private Function Column(ByVal lvList As ListView, ByVal intColumn As Integer) As List(Of String)
        Return lvList.Items.Cast(Of ListViewItem).Select(Function(lviRow) lviRow.SubItems(intColumn).Text).ToList()
    End Function

    ''' <summary>
    ''' Collects the first column of each row as text, in the order the query returns the rows.
    ''' </summary>
    Private Function QueryColumn(ByVal strSQL As String) As List(Of String)
        Dim lstValues As New List(Of String)
        Using sqlReader = New SqliteCommand(strSQL, sqlDBConnection).ExecuteReader()
            Do While sqlReader.Read()
                lstValues.Add(sqlReader.GetString(0))
            Loop
        End Using
        Return lstValues
    End Function

    ''' <summary>The stored values of one attribute for the inventoried objects of one class.</summary>
    Private Function StoredValues(ByVal strClass As String, ByVal strAttribute As String) As List(Of String)
        ' The class and the attribute name are upper-cased on both sides, so the caller's casing
        ' does not matter; the list has one entry per stored value row, and callers split
        ' multi-valued attributes on ";" themselves.
        Return QueryColumn("SELECT AV.Value FROM ADObject O INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) " &
                           "INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) " &
                           "INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
                           "WHERE UPPER(SC.SchemaClassName) = UPPER('" & strClass & "') AND UPPER(AN.Name) = UPPER('" & strAttribute & "');")
    End Function

    Private Function StoredCount(ByVal strClass As String) As Long
        ' Counts objects of the class whether or not they have attributes; this is the number each
        ' screen's total node is expected to show.
        Return QueryScalar("SELECT COUNT(*) FROM ADObject O INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) " &
                           "WHERE UPPER(SC.SchemaClassName) = UPPER('" & strClass & "');")
    End Function

    ''' <summary>The names (RDN values) of the members stored for one group, found by its CN.</summary>
    Private Function StoredMembers(ByVal strGroup As String) As List(Of String)
        ' Matches the group by its exact stored Name, "CN=" plus the argument, without the case
        ' folding of the other queries; all member values are joined with ";" and split again, so
        ' one joined value or separate rows give the same list.
        Dim strDNs As String = String.Join(";", QueryColumn("SELECT AV.Value FROM ADObject O INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) " &
            "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
            "WHERE O.Name = 'CN=" & strGroup & "' AND UPPER(AN.Name) = 'MEMBER';"))
        ' Removing empty entries turns a group without members into an empty list; each DN keeps
        ' the text between its three-character prefix and its first comma, e.g. "CN=Group
        ' A,CN=Users,DC=..." gives "Group A".
        Return strDNs.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(strDN) strDN.Substring(3, strDN.IndexOf(",") - 3)).ToList()
    End Function

    <Fact>
    Public Sub GroupsScreenShowsTheGroupsAndAPrivilegedGroupsMembers()
        Using frmGroups = OpenScreen(Of FrmGroupsTestResults)()
            Dim tvTree As TreeView = frmGroups.TvTestResults
            ' The node named 02.00.01.00.00 shows the total of groups, and at open the list
            ' already holds one row per group.
            Assert.Equal(StoredCount("group"), NodeCount(Node(tvTree, Function(n) n.Name = "02.00.01.00.00")))
            Assert.Equal(CInt(StoredCount("group")), frmGroups.lvGroupInformation.Items.Count)

            ' Users by Group: the node of Domain Admins lists the group, its row lists the members.
            Dim strDomainAdmins As String = "CN=Domain Admins,CN=Users," & strDomainDN
            ' The expected members come from the database; requiring a known member among them
            ' keeps the later comparison from passing on an empty list.
            Dim lstMembers As List(Of String) = StoredMembers("Domain Admins")
            Assert.Contains("Dave Brown", lstMembers)
            ' Users by Group nodes are found by the full DN in Tag, because their text carries a
            ' count.
            Dim tnDomainAdmins As TreeNode = Node(tvTree, Function(n) n.Name.StartsWith("02.06.01.") AndAlso n.Tag = strDomainAdmins)
            Assert.Equal(lstMembers.Count, NodeCount(tnDomainAdmins))
            ' Assigning SelectedNode runs the screen's selection handling as a click would,
            ' filling the group list with that one group, its name in column 1.
            tvTree.SelectedNode = tnDomainAdmins
            Assert.Equal({"Domain Admins"}, Column(frmGroups.lvGroupInformation, 1))
            frmGroups.lvGroupInformation.Items(0).Selected = True
            ' Selecting the group's row fills the member list; both sides are sorted so only the
            ' set of names is compared.
            Assert.Equal(lstMembers.OrderBy(Function(s) s), Column(frmGroups.lvGroupMemberInfo, 1).OrderBy(Function(s) s))

            ' An empty group shows only with the zero-results filter on, and lists no member.
            Assert.Empty(StoredMembers("GG-Empty"))
            ' Zero-count nodes start detached from the tree, so TreeNodes cannot find them until
            ' the filter button attaches them.
            Assert.DoesNotContain(TreeNodes(tvTree.Nodes), Function(n) n.Text = "GG-Empty [0]")
            frmGroups.BtnShowHideTVNodesTestZero.PerformClick()
            tvTree.SelectedNode = Node(tvTree, Function(n) n.Name.StartsWith("02.06.01.") AndAlso n.Text = "GG-Empty [0]")
            ' The first row is the empty group itself; selecting it must leave the member list
            ' without rows.
            frmGroups.lvGroupInformation.Items(0).Selected = True
            Assert.Empty(frmGroups.lvGroupMemberInfo.Items)
            AssertNoNewErrors()
        End Using
    End Sub

    <Fact>
    Public Sub ComputersScreenShowsComputersByOperatingSystemAndAComputersSPNs()
        Using frmComputers = OpenScreen(Of FrmComputersTestResults)()
            Dim tvTree As TreeView = frmComputers.TvTestResults
            Assert.Equal(StoredCount("computer"), NodeCount(Node(tvTree, Function(n) n.Name = "03.00.01.00.00")))

            ' OS Version nodes carry the build number in Tag.
            Dim tnServer2016 As TreeNode = Node(tvTree, Function(n) n.Name.StartsWith("03.01.00.") AndAlso n.Tag = "14393")
            ' Expected count: stored operatingSystemVersion values that contain "(14393)" in
            ' parentheses.
            Assert.Equal(StoredValues("computer", "operatingSystemVersion").LongCount(Function(s) s.Contains("(14393)")), NodeCount(tnServer2016))
            tvTree.SelectedNode = tnServer2016
            Assert.Equal({"SRV-SQL01"}, Column(frmComputers.lvComputerInformation, 1))

            frmComputers.lvComputerInformation.Items(0).Selected = True
            ' Single asserts that exactly one stored servicePrincipalName value belongs to that
            ' host; the value holds all its SPNs joined with ";".
            Dim lstSPNs As List(Of String) = StoredValues("computer", "servicePrincipalName").Single(Function(s) s.Contains("/srv-sql01.")).Split({";"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
            ' The SPN list shows the service class in column 1 and the host in column 2, rejoined
            ' with "/" to match the stored form; sorting by upper case ignores order, but the
            ' strings themselves must still match in case.
            Assert.Equal(lstSPNs.OrderBy(Function(s) s.ToUpper),
                         frmComputers.lvComputerSPNInfo.Items.Cast(Of ListViewItem).Select(Function(lviRow) lviRow.SubItems(1).Text & "/" & lviRow.SubItems(2).Text).OrderBy(Function(s) s.ToUpper))
            AssertNoNewErrors()
        End Using
    End Sub

    <Fact>
    Public Sub OrganizationalUnitsScreenShowsTheOUsAndTheirObjects()
        Using frmOUs = OpenScreen(Of FrmOrganizationalUnitsTestResults)()
            Dim tvTree As TreeView = frmOUs.TvTestResults
            Assert.Equal(StoredCount("organizationalUnit"), NodeCount(Node(tvTree, Function(n) n.Name = "05.01.00.01.00")))

            ' Members By OU nodes carry the OU name in Tag; the objects are those directly below it.
            Dim lstDNs As List(Of String) = QueryColumn("SELECT AV.Value FROM ADObjectAttribute A INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) " &
                "INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) WHERE UPPER(AN.Name) = 'DISTINGUISHEDNAME';")
            ' Direct children only: the DN must end in the Sales path and its first comma must be
            ' the one before OU=Sales, so "CN=X,OU=Sales,OU=Staff,..." is kept and
            ' "CN=Y,OU=Sub,OU=Sales,..." is dropped; kept DNs are cut to their RDN value.
            Dim lstInSales As List(Of String) = lstDNs.Where(Function(s) s.EndsWith(",OU=Sales,OU=Staff," & strDomainDN) AndAlso s.IndexOf(",") = s.IndexOf(",OU=Sales,")).Select(Function(s) s.Substring(3, s.IndexOf(",") - 3)).ToList()
            Assert.Contains("Carol White", lstInSales)
            ' The Tag holds the bare OU name, so a second OU named Sales elsewhere would make
            ' Single throw.
            Dim tnSales As TreeNode = Node(tvTree, Function(n) n.Name.StartsWith("05.02.00.") AndAlso n.Tag = "Sales")
            Assert.Equal(lstInSales.Count, NodeCount(tnSales))
            tvTree.SelectedNode = tnSales
            ' In this list the object name sits in column 2.
            Assert.Equal(lstInSales.OrderBy(Function(s) s), Column(frmOUs.lvOrganizationalUnitInformation, 2).OrderBy(Function(s) s))

            ' The empty OU shows only with the zero-results filter on.
            Assert.DoesNotContain(lstDNs, Function(s) s.EndsWith(",OU=Empty," & strDomainDN))
            Assert.DoesNotContain(TreeNodes(tvTree.Nodes), Function(n) n.Text = "Empty [0]")
            frmOUs.BtnShowHideTVNodesTestZero.PerformClick()
            tvTree.SelectedNode = Node(tvTree, Function(n) n.Name.StartsWith("05.02.00.") AndAlso n.Text = "Empty [0]")
            ' Selecting the empty OU leaves its object list without rows.
            Assert.Empty(frmOUs.lvOrganizationalUnitInformation.Items)
            AssertNoNewErrors()
        End Using
    End Sub

    <Fact>
    Public Sub ExchangeDevicesScreenShowsDevicesByTypeAndAccessState()
        Using frmDevices = OpenScreen(Of FrmExchangeDevicesTestResults)()
            Dim tvTree As TreeView = frmDevices.TvTestResults
            Assert.Equal("Exchange Devices Test Results", frmDevices.Text)
            Assert.Equal(StoredCount("msExchActiveSyncDevice"), NodeCount(Node(tvTree, Function(n) n.Name = "04.00.01.00.00")))

            Dim lstTypes As List(Of String) = StoredValues("msExchActiveSyncDevice", "msExchDeviceType")
            ' Each distinct stored device type needs its own node under 04.04.00 tagged with the
            ' type and counting its devices; devices without the attribute do not appear in
            ' lstTypes.
            For Each strType As String In lstTypes.Distinct()
                Assert.Equal(lstTypes.LongCount(Function(s) s = strType), NodeCount(Node(tvTree, Function(n) n.Name.StartsWith("04.04.00.") AndAlso n.Tag = strType)))
            Next

            ' Access State nodes carry "code - description" in Tag.
            Dim tnBlocked As TreeNode = Node(tvTree, Function(n) n.Name.StartsWith("04.05.00.") AndAlso n.Tag = "2 - Blocked")
            ' The access state is stored as its code alone, so blocked devices are those whose
            ' stored value is "2".
            Dim lngBlocked As Long = StoredValues("msExchActiveSyncDevice", "msExchDeviceAccessState").LongCount(Function(s) s = "2")
            Assert.Equal(lngBlocked, NodeCount(tnBlocked))
            tvTree.SelectedNode = tnBlocked
            Assert.Equal(lngBlocked, frmDevices.lvExchangeDeviceInformation.Items.Count)
            ' Column 7 of each listed device shows the same "code - description" text as the
            ' node's Tag.
            Assert.All(Column(frmDevices.lvExchangeDeviceInformation, 7), Sub(s) Assert.Equal("2 - Blocked", s))
            AssertNoNewErrors()
        End Using
    End Sub

    ''' <summary>
    ''' Each filter button hides again what it showed (the nodes sit below grouping nodes, not at the
    ''' root), greys its icon while hiding, and brings the risk nodes back. Grouping nodes left empty
    ''' at load are pruned by the first click, so they are not compared.
    ''' </summary>
    <Fact>
    Public Sub FilterButtonsHideAgainWhatTheyShowedOnEveryScreen()
        For Each fnOpen As Func(Of Form) In fnOpenEveryScreen
            Using frmScreen As Form = fnOpen()
                ' The screen is typed as Form, so its tree is found by control name through nested
                ' containers; Single asserts the name occurs once.
                Dim tvTree As TreeView = frmScreen.Controls.Find("TvTestResults", True).Single()
                ' Re-read at each call: sorted names of attached nodes that have children or a
                ' trailing count, so only which nodes are attached is compared, not where.
                Dim fnShown = Function() TreeNodes(tvTree.Nodes).Where(Function(n) n.Nodes.Count > 0 OrElse n.Text.EndsWith("]")).Select(Function(n) n.Name).OrderBy(Function(s) s).ToList()
                Dim lstAtLoad As List(Of String) = fnShown()
                ' Each button is clicked twice: the first click must change what is attached, the
                ' second must restore the load-time set exactly.
                For Each strButton As String In {"BtnShowHideTVNodesTestZero", "BtnShowHideTVNodesLevel1Risk"}
                    Dim btnFilter As FontAwesome.Sharp.IconButton = frmScreen.Controls.Find(strButton, True).Single()
                    btnFilter.PerformClick()
                    Assert.NotEqual(lstAtLoad, fnShown())
                    btnFilter.PerformClick()
                    Assert.Equal(lstAtLoad, fnShown())
                Next
                Dim btnLevel1 As FontAwesome.Sharp.IconButton = frmScreen.Controls.Find("BtnShowHideTVNodesLevel1Risk", True).Single()
                ' One click hides level-1 results: no node name may end in ".01", and the icon
                ' turns grey, RGB 128,128,128.
                btnLevel1.PerformClick()
                Assert.DoesNotContain(TreeNodes(tvTree.Nodes), Function(n) n.Name.EndsWith(".01"))
                Assert.Equal(Color.FromArgb(128, 128, 128), btnLevel1.IconColor)
                AssertNoNewErrors()
            End Using
        Next
    End Sub

    ''' <summary>The "#" column of every list fits a five-digit row number.</summary>
    <Fact>
    Public Sub RowNumberColumnsFitTheirNumbersOnEveryScreen()
        For Each fnOpen As Func(Of Form) In fnOpenEveryScreen
            Using frmScreen As Form = fnOpen()
                ' Find returns only controls of the current screen, so each screen checks just the
                ' lists it has and an absent name adds nothing.
                For Each lvList As ListView In {"lvGroupInformation", "lvGroupMemberInfo", "lvComputerInformation", "lvComputerSPNInfo",
                                                "lvOrganizationalUnitInformation", "lvExchangeDeviceInformation"}.SelectMany(Function(s) frmScreen.Controls.Find(s, True))
                    ' Column 0 must be at least as wide as "99999" measured in the list's own
                    ' font; the list name is the failure message.
                    Assert.True(lvList.Columns(0).Width >= TextRenderer.MeasureText("99999", lvList.Font).Width, lvList.Name)
                Next
            End Using
        Next
    End Sub

    <Fact>
    Public Sub DisabledObjectsButtonShowsAndHidesTheDisabledUsers()
        Using frmGroups = OpenScreen(Of FrmGroupsTestResults)()
            Dim tvTree As TreeView = frmGroups.TvTestResults
            ' Expected number of disabled users: user objects whose UAC_02_ACCOUNTDISABLE value is
            ' "1"; unlike the helpers, the class name is compared here with SQLite's default
            ' case-sensitive match.
            Dim lngDisabledUsers As Long = QueryScalar("SELECT COUNT(*) FROM ADObject O INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) " &
                "INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) " &
                "INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
                "WHERE SC.SchemaClassName = 'user' AND UPPER(AN.Name) = 'UAC_02_ACCOUNTDISABLE' AND AV.Value = '1';")
            Assert.DoesNotContain(TreeNodes(tvTree.Nodes), Function(n) n.Text.StartsWith("[D] "))
            frmGroups.BtnShowHideTVDisabledObjects.PerformClick()
            ' After the click, the "[D] " nodes under 02.07.01 must number exactly the disabled
            ' users.
            Assert.Equal(lngDisabledUsers, TreeNodes(tvTree.Nodes).LongCount(Function(n) n.Name.StartsWith("02.07.01.") AndAlso n.Text.StartsWith("[D] ")))
            Assert.Contains(TreeNodes(tvTree.Nodes), Function(n) n.Text.StartsWith("[D] Carol White "))
            frmGroups.BtnShowHideTVDisabledObjects.PerformClick()
            Assert.DoesNotContain(TreeNodes(tvTree.Nodes), Function(n) n.Text.StartsWith("[D] "))
            AssertNoNewErrors()
        End Using
    End Sub

    ''' <summary>
    ''' Group Type holds Distribution and Security, which hold the type nodes: with every risk level
    ''' hidden both levels go, and showing one level brings both back around its nodes.
    ''' </summary>
    <Fact>
    Public Sub ShowingOneRiskLevelBringsBackItsNestedGroupingNodes()
        Using frmGroups = OpenScreen(Of FrmGroupsTestResults)()
            Dim tvTree As TreeView = frmGroups.TvTestResults
            Dim lstRiskButtons = {frmGroups.BtnShowHideTVNodesLevel1Risk, frmGroups.BtnShowHideTVNodesLevel2Risk, frmGroups.BtnShowHideTVNodesLevel3Risk,
                                  frmGroups.BtnShowHideTVNodesLevel4Risk, frmGroups.BtnShowHideTVNodesLevel5Risk}
            For Each btnRisk In lstRiskButtons
                btnRisk.PerformClick()
            Next
            ' With every grade hidden, only the two nodes named here stay attached, in this order.
            Assert.Equal({"02.00.00.00.00", "02.00.01.00.00"}, TreeNodes(tvTree.Nodes).Select(Function(n) n.Name))

            ' Showing level 2 again must reattach node 02.02.01.03.02 together with the parent and
            ' grandparent that went away with it.
            frmGroups.BtnShowHideTVNodesLevel2Risk.PerformClick()
            Dim tnSecurityGlobal As TreeNode = Node(tvTree, Function(n) n.Name = "02.02.01.03.02")
            Assert.Equal("02.02.01.00.00", tnSecurityGlobal.Parent.Name)
            Assert.Equal("02.01.00.00.00", tnSecurityGlobal.Parent.Parent.Name)
            ' A node reports this TreeView only when it is attached all the way up to the root.
            Assert.Same(tvTree, tnSecurityGlobal.TreeView)
            AssertNoNewErrors()
        End Using
    End Sub

    ''' <summary>
    ''' Hiding nodes below an open grouping node (and below a closed one) leaves every row in its own
    ''' place, one under the other.
    ''' </summary>
    <Fact>
    Public Sub RowsStayInOrderAfterAFilterHidesNodes()
        Using frmComputers = OpenScreen(Of FrmComputersTestResults)()
            Dim tvTree As TreeView = frmComputers.TvTestResults
            ' The OS version grouping node is opened first, so the filter hides nodes below an
            ' open node.
            Node(tvTree, Function(n) n.Name = "03.01.00.00.00").Expand()
            frmComputers.BtnShowHideTVNodesLevel5Risk.PerformClick()
            ' Tops of the drawn rows in visible order; they must rise strictly, since a repeated
            ' top or a step back makes the distinct sorted list differ from it.
            Dim lstTops As List(Of Integer) = OpenRows(tvTree.Nodes).Select(Function(n) n.Bounds.Top).ToList()
            Assert.Equal(lstTops.Distinct().OrderBy(Function(i) i), lstTops)
            AssertNoNewErrors()
        End Using
    End Sub

    <Fact>
    Public Sub MemberOfOtherGroupsCountsTheGroupsItLists()
        Using frmGroups = OpenScreen(Of FrmGroupsTestResults)()
            Dim tnMemberOf As TreeNode = Node(frmGroups.TvTestResults, Function(n) n.Name = "02.05.01.03.01")
            frmGroups.TvTestResults.SelectedNode = tnMemberOf
            ' Only parents that are in the inventory count: the Trial limit leaves some groups out.
            Dim lstGroupDNs As List(Of String) = StoredValues("group", "distinguishedName")
            ' A group counts when at least one of its ";"-joined memberOf DNs is the DN of a
            ' stored group; groups with no stored memberOf are not in this list at all.
            Dim lngWithStoredParent As Long = StoredValues("group", "memberOf").LongCount(Function(s) s.Split(";"c).Any(Function(strDN) lstGroupDNs.Contains(strDN)))
            Assert.Equal(lngWithStoredParent, NodeCount(tnMemberOf))
            Assert.Equal(lngWithStoredParent, frmGroups.lvGroupInformation.Items.Count)
            AssertNoNewErrors()
        End Using
    End Sub

    <Fact>
    Public Sub ComputerWhoseOSVersionHasNoBuildNumberIsListedUnderUnknown()
        Using frmComputers = OpenScreen(Of FrmComputersTestResults)()
            Dim tvTree As TreeView = frmComputers.TvTestResults
            ' Precondition: at least one stored version has no parenthesised build.
            Assert.Contains(StoredValues("computer", "operatingSystemVersion"), Function(s) Not s.Contains("("))
            Dim lstOSNodes = TreeNodes(tvTree.Nodes).Where(Function(n) n.Name.StartsWith("03.01.00.") AndAlso Not n.Name.EndsWith(".00.00"))
            ' The OS version result nodes exclude the grouping node ending in ".00.00"; their
            ' counts must add up to all stored computers.
            Assert.Equal(StoredCount("computer"), lstOSNodes.Sum(Function(n) NodeCount(n)))
            tvTree.SelectedNode = Node(tvTree, Function(n) n.Name.StartsWith("03.01.00.") AndAlso n.Tag = "999999999")
            Assert.Contains("SRV-LNX01", Column(frmComputers.lvComputerInformation, 1))
            AssertNoNewErrors()
        End Using
    End Sub

End Class
