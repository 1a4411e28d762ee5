Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Checks the Users screen and the user details window against the users read back from the shared
''' inventory database: the helpers turn stored attributes into sorted SAM account names, and each
''' test compares them with a node's count and with the list that node fills.
''' </summary>
Public Class UsersTests

#Region "Helpers"

    ''' <summary>The error log as the test found it: other tests share the inventory's database.</summary>
    Private strErrorsBefore As String = ""

    ''' <summary>The errors the program logged since the test opened the inventory.</summary>
    Private Function NewErrors() As String
        ' Log rows appended after the snapshot form the tail of the text, so cutting off the
        ' snapshot's length leaves only them, or "" when nothing new was logged.
        Return ErrorLogText().Substring(strErrorsBefore.Length)
    End Function

    ''' <summary>
    ''' Opens the Users screen on the last inventory as FrmMain's button does: the inventory lists
    ''' filled, the show/hide statuses at their declared defaults.
    ''' </summary>
    Private Function OpenUsersScreen() As FrmUsersTestResults
        StartWithInventory()
        ' Snapshot taken after the database is reopened and before the screen loads, so errors
        ' from loading it count as new.
        strErrorsBefore = ErrorLogText()
        Return OpenScreen(Of FrmUsersTestResults)(Function(f) f.BtnUsersTestResults)
    End Function

    ''' <summary>The inventory's users (class user), each as its attributes by upper-case name.</summary>
    Private Function StoredUsers() As List(Of Dictionary(Of String, String))
        ' Rows are grouped by IDAdObject into one dictionary per user; names arrive upper-cased
        ' from SQL, so lookups use upper-case keys, and a repeated attribute name keeps the last
        ' value read.
        Dim dicUsers As New Dictionary(Of Long, Dictionary(Of String, String))
        Using sqlReader = New SqliteCommand("SELECT O.IDAdObject, UPPER(AN.Name), AV.Value FROM ADObject O " &
                                            "INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) " &
                                            "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
                                            "WHERE UPPER(SC.SchemaClassName) = 'USER';", sqlDBConnection).ExecuteReader()
            Do While sqlReader.Read()
                If Not dicUsers.ContainsKey(sqlReader.GetInt64(0)) Then dicUsers(sqlReader.GetInt64(0)) = New Dictionary(Of String, String)
                dicUsers(sqlReader.GetInt64(0))(sqlReader.GetString(1)) = sqlReader.GetString(2)
            Loop
        End Using
        Return dicUsers.Values.ToList()
    End Function

    Private Function Value(ByVal dicUser As Dictionary(Of String, String), ByVal strAttribute As String) As String
        ' A missing attribute reads as "", which equals neither "0" nor "1" in the checks below.
        Return If(dicUser.ContainsKey(strAttribute), dicUser(strAttribute), "")
    End Function

    ''' <summary>The sAMAccountNames of the stored users that pass the test, sorted.</summary>
    Private Function Sams(ByVal fnTest As Func(Of Dictionary(Of String, String), Boolean)) As List(Of String)
        ' Sorted with the default comparer, as ListedSams sorts, so the two lists can be compared
        ' item by item.
        Return StoredUsers().Where(fnTest).Select(Function(dicUser) Value(dicUser, "SAMACCOUNTNAME")).OrderBy(Function(s) s).ToList()
    End Function

    Private Function Enabled(ByVal dicUser As Dictionary(Of String, String)) As Boolean
        ' A user without the attribute is neither enabled here nor disabled below.
        Return Value(dicUser, "UAC_02_ACCOUNTDISABLE") = "0"
    End Function

    Private Function Disabled(ByVal dicUser As Dictionary(Of String, String)) As Boolean
        Return Value(dicUser, "UAC_02_ACCOUNTDISABLE") = "1"
    End Function

    ''' <summary>The shown node whose Name starts with the text (the tree holds attached nodes only).</summary>
    Private Function Node(ByVal frmUsers As FrmUsersTestResults, ByVal strNamePrefix As String) As TreeNode
        ' FirstOrDefault gives Nothing when no attached node starts with the prefix, which is how
        ' the tests see a hidden node; otherwise the first match in parent-before-child order.
        Return TreeNodes(frmUsers.TvTestResults.Nodes).FirstOrDefault(Function(tnNode) tnNode.Name.StartsWith(strNamePrefix))
    End Function

    ''' <summary>The count a node shows as "... [n]"; -1 for a heading.</summary>
    Private Function NodeCount(ByVal tnNode As TreeNode) As Integer
        Dim mtCount As Match = Regex.Match(tnNode.Text, "\[(\d+)\]$")
        ' E.g. "... [4]" gives 4, while a heading with no trailing count gives -1, so callers can
        ' filter on NodeCount >= 0.
        Return If(mtCount.Success, CInt(mtCount.Groups(1).Value), -1)
    End Function

    ''' <summary>Selects the node as a click does and returns the SAM account names its list shows.</summary>
    Private Function ListedSams(ByVal frmUsers As FrmUsersTestResults, ByVal tnNode As TreeNode) As List(Of String)
        frmUsers.TvTestResults.SelectedNode = tnNode
        ' DoEvents lets the messages queued by the selection run before the list is read.
        Application.DoEvents()
        ' The SAM column is found by its header text, so it follows column moves; First throws if
        ' the header is missing.
        Dim intSamColumn As Integer = frmUsers.LvResultDetails.Columns.Cast(Of ColumnHeader).First(Function(chColumn) chColumn.Text = "SAM Account Name").Index
        Return frmUsers.LvResultDetails.Items.Cast(Of ListViewItem).Select(Function(lviRow) lviRow.SubItems(intSamColumn).Text).OrderBy(Function(s) s).ToList()
    End Function

    ''' <summary>The node is shown with the count of the expected users, and its list shows them.</summary>
    Private Sub AssertNodeLists(ByVal frmUsers As FrmUsersTestResults, ByVal strNamePrefix As String, ByVal lstExpectedSams As List(Of String))
        Dim tnNode As TreeNode = Node(frmUsers, strNamePrefix)
        ' The message carries the errors logged since the snapshot, to show why a node is missing.
        Assert.True(tnNode IsNot Nothing, strNamePrefix & " is not shown" & vbLf & NewErrors())
        Assert.Equal(lstExpectedSams.Count, NodeCount(tnNode))
        Assert.Equal(lstExpectedSams, ListedSams(frmUsers, tnNode))
    End Sub

    Private Sub Raise(ByVal ctlControl As Control, ByVal strMethod As String, ByVal objEventArgs As EventArgs)
        ' Calls the control's protected On-method by name through reflection, so the event runs as
        ' the key press or click would; DoEvents then runs what it queued.
        ctlControl.GetType().GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctlControl, {objEventArgs})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the action, which opens the user details window modally, and returns the SAM account
    ''' name that window shows; the window is closed once its AD readers have finished.
    ''' </summary>
    Private Function UserInformationOpenedBy(ByVal actOpen As Action) As String
        Dim strSam As String = Nothing
        Using tmrClose As New Timer With {.Interval = 100}
            ' Every 100 ms the tick closes each user details window whose TmrShowADInformation has
            ' stopped, keeping its SAM label; a window still reading from AD is left for a later
            ' tick.
            AddHandler tmrClose.Tick, Sub()
                                          For Each frmOpen As frmUserInformation In Application.OpenForms.OfType(Of frmUserInformation)().ToList()
                                              If Not frmOpen.TmrShowADInformation.Enabled Then
                                                  strSam = frmOpen.lblSAMAccountNameData.Text
                                                  frmOpen.Close()
                                              End If
                                          Next
                                      End Sub
            ' Started before actOpen because the modal window blocks actOpen until the tick closes
            ' it; if no window opens, strSam stays Nothing.
            tmrClose.Start()
            actOpen()
        End Using
        Return strSam
    End Function

    ''' <summary>
    ''' Carries the two signed 32-bit halves that the large-integer test hands to
    ''' ConvertADPropertyToLong.
    ''' </summary>
    Private Class LargeValue
        Public Property HighPart As Integer
        Public Property LowPart As Integer
    End Class

#End Region

    <Fact>
    Public Sub UsersScreenShowsTheSeededCasesWithTheirCountsAndUsers()
        Using frmUsers As FrmUsersTestResults = OpenUsersScreen()
            ' The total node 01.00.00.01.00 and the list at open both hold every stored user.
            Dim intUsers As Integer = StoredUsers().Count
            Assert.Equal(intUsers, NodeCount(Node(frmUsers, "01.00.00.01.00")))
            Assert.Equal(intUsers, frmUsers.LvResultDetails.Items.Count)

            ' Disabled objects start hidden; their button shows them.
            Assert.Null(Node(frmUsers, "01.01.01.02.01"))
            frmUsers.BtnShowHideTVDisabledObjects.PerformClick()
            Dim lstDisabled As List(Of String) = Sams(AddressOf Disabled)
            ' Three known accounts must be among the disabled, so the node checks below cannot
            ' pass on an empty list.
            Assert.Subset(New HashSet(Of String)(lstDisabled), New HashSet(Of String) From {"carol.white", "kate.moore", "mia.clark"})
            AssertNodeLists(frmUsers, "01.01.01.02.01", lstDisabled)
            AssertNodeLists(frmUsers, "01.01.01.01.01", Sams(AddressOf Enabled))

            ' Password never expires, enabled and disabled.
            Dim lstNeverExpires As List(Of String) = Sams(Function(u) Enabled(u) AndAlso Value(u, "UAC_17_DONT_EXPIRE_PASSWORD") = "1")
            Assert.Contains("dave.brown", lstNeverExpires)
            AssertNodeLists(frmUsers, "01.22.03.03.05", lstNeverExpires)
            AssertNodeLists(frmUsers, "01.22.03.04.05", Sams(Function(u) Disabled(u) AndAlso Value(u, "UAC_17_DONT_EXPIRE_PASSWORD") = "1"))

            ' Locked out: the node's grade follows the count, so it is found by its test number.
            Dim lstLocked As List(Of String) = Sams(Function(u) Enabled(u) AndAlso Value(u, "ACCOUNTLOCKED") = "True")
            Assert.Equal({"grace.hall"}, lstLocked)
            AssertNodeLists(frmUsers, "01.02.01.01.", lstLocked)

            ' Failed logons: accounts with a bad password count.
            Dim lstBadPwdCount As List(Of String) = Sams(Function(u) Enabled(u) AndAlso Val(Value(u, "BADPWDCOUNT")) > 0)
            Assert.Equal({"bob.jones", "erin.green", "grace.hall", "ivy.king"}, lstBadPwdCount)
            AssertNodeLists(frmUsers, "01.25.05.01.05", lstBadPwdCount)
            Assert.Equal("", NewErrors())
        End Using
    End Sub

    <Fact>
    Public Sub FailedLogOnsAreListedByYearMonthDayAndHour()
        Using frmUsers As FrmUsersTestResults = OpenUsersScreen()
            ' The stored badPasswordTime reads "yyyy-MM-dd HH:mm:ssZ"; each period node is named
            ' 01.25.05.03 + the period + "." + its grade.
            Dim lstFailed = StoredUsers().Where(Function(u) Value(u, "BADPASSWORDTIME").Length > 1).ToList()
            Assert.Subset(New HashSet(Of String)(lstFailed.Select(Function(u) Value(u, "SAMACCOUNTNAME"))), New HashSet(Of String) From {"bob.jones", "erin.green", "grace.hall", "ivy.king"})
            ' The four period keys cut from "yyyy-MM-dd HH:mm:ssZ": yyyy, yyyy-MM, yyyy-MM-dd and
            ' yyyy-MM-dd-HH, the hour taken from index 11, just past the space.
            For Each fnPeriod As Func(Of String, String) In {Function(t As String) t.Substring(0, 4), Function(t As String) t.Substring(0, 7),
                                                             Function(t As String) t.Substring(0, 10), Function(t As String) t.Substring(0, 10) & "-" & t.Substring(11, 2)}
                For Each grpPeriod In lstFailed.GroupBy(Function(u) fnPeriod(Value(u, "BADPASSWORDTIME")))
                    AssertNodeLists(frmUsers, "01.25.05.03" & grpPeriod.Key & ".", grpPeriod.Select(Function(u) Value(u, "SAMACCOUNTNAME")).OrderBy(Function(s) s).ToList())
                Next
            Next
            Assert.Equal("", NewErrors())
        End Using
    End Sub

    <Fact>
    Public Sub EveryTestNodeListsAsManyUsersAsItCounts()
        Using frmUsers As FrmUsersTestResults = OpenUsersScreen()
            ' Both filters shown, so every counted node, zero-count ones included, is attached and
            ' checked.
            frmUsers.BtnShowHideTVDisabledObjects.PerformClick()
            frmUsers.BtnShowHideTVNodesTestZero.PerformClick()
            Dim tnAllAccounts As TreeNode = Node(frmUsers, "01.00.00.01.00")
            For Each tnNode As TreeNode In TreeNodes(frmUsers.TvTestResults.Nodes).Where(Function(n) NodeCount(n) >= 0)
                ' The node before lists every account, so a node whose id the list does not read
                ' would keep those rows.
                frmUsers.TvTestResults.SelectedNode = tnAllAccounts
                Assert.True(NodeCount(tnNode) = ListedSams(frmUsers, tnNode).Count, tnNode.Name & " " & tnNode.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ShowHideButtonsDetachAndAttachTheirNodes()
        Using frmUsers As FrmUsersTestResults = OpenUsersScreen()
            ' Zero-count results start hidden.
            Assert.Null(Node(frmUsers, "01.21.02.01.04"))
            frmUsers.BtnShowHideTVNodesTestZero.PerformClick()
            Assert.NotNull(Node(frmUsers, "01.21.02.01.04"))
            frmUsers.BtnShowHideTVNodesTestZero.PerformClick()
            Assert.Null(Node(frmUsers, "01.21.02.01.04"))

            ' Each risk button hides the results of its grade (the icon index) and shows them again.
            Dim btnLevels As Button() = {frmUsers.BtnShowHideTVNodesLevel1Risk, frmUsers.BtnShowHideTVNodesLevel2Risk, frmUsers.BtnShowHideTVNodesLevel3Risk,
                                          frmUsers.BtnShowHideTVNodesLevel4Risk, frmUsers.BtnShowHideTVNodesLevel5Risk}
            For intLevel As Integer = 1 To 5
                ' Nodes whose icon index equals the grade; the list must be non-empty, or the hide
                ' and show checks below would pass vacuously.
                Dim lstShown As List(Of String) = TreeNodes(frmUsers.TvTestResults.Nodes).Where(Function(n) n.ImageIndex = intLevel).Select(Function(n) n.Name).ToList()
                Assert.NotEmpty(lstShown)
                btnLevels(intLevel - 1).PerformClick()
                ' After the first click none of them is attached; after the second all are back.
                Assert.All(lstShown, Sub(strName) Assert.Null(Node(frmUsers, strName)))
                btnLevels(intLevel - 1).PerformClick()
                Assert.All(lstShown, Sub(strName) Assert.NotNull(Node(frmUsers, strName)))
            Next
            Assert.Equal("", NewErrors())
        End Using
    End Sub

    <Fact>
    Public Sub TreeSearchStepsThroughTheMatchesWithEnter()
        Using frmUsers As FrmUsersTestResults = OpenUsersScreen()
            ' Matches found case-insensitively in parent-before-child order, the order the search
            ' is expected to step through; at least two are needed to see it step.
            Dim lstMatches As List(Of TreeNode) = TreeNodes(frmUsers.TvTestResults.Nodes).Where(Function(n) n.Text.ToUpper.Contains("LOCKED")).ToList()
            Assert.True(lstMatches.Count >= 2)

            frmUsers.TxtBoxTextToFind.Text = "locked"
            Application.DoEvents()
            ' Typing selects the first match, each Enter moves to the next, and the first match
            ' appended at the end checks that Enter after the last wraps around.
            For Each tnMatch As TreeNode In lstMatches.Concat({lstMatches(0)})
                Assert.Same(tnMatch, frmUsers.TvTestResults.SelectedNode)
                Raise(frmUsers.TxtBoxTextToFind, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Next
            ' The details list follows the found node: the locked account.
            frmUsers.TxtBoxTextToFind.Text = "[E] Locked"
            Application.DoEvents()
            Assert.Equal({"grace.hall"}, ListedSams(frmUsers, frmUsers.TvTestResults.SelectedNode))
        End Using
    End Sub

    <Fact>
    Public Sub DetailsListSortsSelectsAllCopiesAndOpensTheUser()
        Using frmUsers As FrmUsersTestResults = OpenUsersScreen()
            Dim lvDetails As ListView = frmUsers.LvResultDetails
            Dim intSam As Integer = lvDetails.Columns.Cast(Of ColumnHeader).First(Function(c) c.Text = "SAM Account Name").Index
            Dim fnSams = Function() lvDetails.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(intSam).Text).ToList()

            ' A column click sorts by it; a second click reverses the order.
            Raise(lvDetails, "OnColumnClick", New ColumnClickEventArgs(intSam))
            ' The first click sorts by the SAM column in current-culture order and the second
            ' reverses it; each check compares the list with a sorted copy of itself.
            Assert.Equal(fnSams().OrderBy(Function(s) s, StringComparer.CurrentCulture), fnSams())
            Raise(lvDetails, "OnColumnClick", New ColumnClickEventArgs(intSam))
            Assert.Equal(fnSams().OrderByDescending(Function(s) s, StringComparer.CurrentCulture), fnSams())

            ' Select All, then Copy: the headers (without the hidden GUID column) and every row.
            frmUsers.tsmiSelectAllLvResultDetails.PerformClick()
            Assert.Equal(lvDetails.Items.Count, lvDetails.SelectedItems.Count)
            Clipboard.Clear()
            frmUsers.tsmiCopyLvResultDetails.PerformClick()
            ' One line for the header plus one per row; values are quoted and separated by ";".
            Dim strLines As String() = Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(lvDetails.Items.Count + 1, strLines.Length)
            Assert.StartsWith("""#"";""SAM Account Name"";", strLines(0))
            Assert.Contains(strLines, Function(l) l.Contains("""grace.hall"""))

            ' Enter or a double-click on a row opens that user's details.
            Dim lviGrace As ListViewItem = lvDetails.Items.Cast(Of ListViewItem).First(Function(r) r.SubItems(intSam).Text = "grace.hall")
            ' Only the chosen row stays selected, so Enter opens that user.
            lvDetails.SelectedItems.Clear()
            lviGrace.Selected = True
            Assert.Equal("grace.hall", UserInformationOpenedBy(Sub() Raise(lvDetails, "OnKeyDown", New KeyEventArgs(Keys.Enter))))
            ' The row's Text, its first column, is the GUID that opening the user stored in
            ' strSelectedTestResultUserGUID.
            Assert.Equal(lviGrace.Text, strSelectedTestResultUserGUID)
            Assert.Equal("grace.hall", UserInformationOpenedBy(Sub() Raise(lvDetails, "OnDoubleClick", EventArgs.Empty)))
            Assert.Equal("", NewErrors())
        End Using
    End Sub

    <Fact>
    Public Sub UserDetailsShowTheInventoryAndLiveValuesAndTheGroups()
        ' The details window reads module globals: the reopened inventory, the DC logon, the
        ' inventory's domain name and the selected user's GUID taken from the stored object.
        StartWithInventory()
        strErrorsBefore = ErrorLogText()
        SetDCLogon(Environment.GetEnvironmentVariable("AD_DC_PASSWORD"))
        strSelectedInventoryDomain = QueryScalar("SELECT DomainName FROM Domain;")
        Dim dicBob As Dictionary(Of String, String) = StoredUsers().First(Function(u) Value(u, "SAMACCOUNTNAME") = "bob.jones")
        strSelectedTestResultUserGUID = QueryScalar("SELECT ObjectGUID FROM ADObject WHERE Name = 'CN=Bob Jones';")

        Using frmUser As New frmUserInformation()
            frmUser.Show()
            ' Pumps messages for up to 30 seconds while the window's AD readers run; the assertion
            ' after the loop fails if the timer is still on.
            Dim swWait As Stopwatch = Stopwatch.StartNew()
            Do While frmUser.TmrShowADInformation.Enabled AndAlso swWait.Elapsed.TotalSeconds < 30
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.False(frmUser.TmrShowADInformation.Enabled, "the AD readers did not end")
            Assert.Equal("Bob Jones", frmUser.lblNameData.Text)
            Assert.Equal("bob.jones", frmUser.lblSAMAccountNameData.Text)
            Assert.Equal("bob.jones@corp.example.test", frmUser.lblMailData.Text)

            ' Attribute, inventory value, AD value; the live values match the stored ones.
            Dim fnRow = Function(lvList As ListView, strAttribute As String) lvList.Items.Cast(Of ListViewItem).First(Function(r) r.Text = strAttribute)
            Dim fnValues = Function(lviRow As ListViewItem) {lviRow.SubItems(1).Text, lviRow.SubItems(2).Text}
            ' Columns 1 and 2 hold the inventory and AD values; the stored bad-password count is
            ' compared with the live value "2".
            Assert.Equal({Value(dicBob, "BADPWDCOUNT"), "2"}, fnValues(fnRow(frmUser.lvUserAttributes, "Bad Password Count")))
            Assert.Equal({"Yes", "Yes"}, fnValues(fnRow(frmUser.lvUserAttributes, "Account Enabled")))
            Assert.Equal({Value(dicBob, "BADPASSWORDTIME"), Value(dicBob, "BADPASSWORDTIME")}, fnValues(fnRow(frmUser.lvUserAttributes, "Bad Password Time")))
            Assert.Equal({"bob.jones", "bob.jones"}, fnValues(fnRow(frmUser.LVUserMailAttributes, "Mailbox Alias")))
            ' Every attribute row must have an AD value.
            Assert.All(frmUser.lvUserAttributes.Items.Cast(Of ListViewItem), Sub(r) Assert.True(r.SubItems(2).Text.Length > 0, r.Text))

            ' Groups: the stored memberOf and the primary group, each found in the inventory and in AD.
            Dim lstGroups As List(Of String) = Regex.Matches(Value(dicBob, "MEMBEROF"), "CN=([^,]+),").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
            ' AD leaves the primary group out of memberOf, so it is added by hand.
            lstGroups.Add("Domain Users")
            Assert.Equal(lstGroups.OrderBy(Function(s) s), frmUser.lvUserGroups.Items.Cast(Of ListViewItem).Select(Function(r) r.Text))
            ' Columns 1 and 2 read "Yes" for every group; column 3 reads "Yes" only for the
            ' primary group.
            Assert.All(frmUser.lvUserGroups.Items.Cast(Of ListViewItem), Sub(r) Assert.Equal({"Yes", "Yes", If(r.Text = "Domain Users", "Yes", "No")}, {r.SubItems(1).Text, r.SubItems(2).Text, r.SubItems(3).Text}))

            ' Copy puts the headers and the selected rows on the clipboard.
            fnRow(frmUser.lvUserAttributes, "Bad Password Count").Selected = True
            Clipboard.Clear()
            frmUser.tsmiCopyLVUserAttributes.PerformClick()
            ' Text values are quoted and the numeric count is not; each line ends with CR LF, the
            ' last one included.
            Assert.Equal("""Attribute"";""Inventory Value"";""AD Value""" & vbCrLf & """Bad Password Count"";2;2" & vbCrLf, Clipboard.GetText())
            frmUser.tsmiSelectAllLVUserGroups.PerformClick()
            frmUser.tsmiCopyLVUserGroups.PerformClick()
            ' Select All then Copy gives a header line and one line per group.
            Assert.Equal(lstGroups.Count + 1, Clipboard.GetText().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length)
            Assert.Equal("", NewErrors())
        End Using
    End Sub

    <Fact>
    Public Sub LargeIntegersReadTheirLowPartUnsigned()
        ' ADSI gives a large integer as a signed HighPart and a signed LowPart.
        Dim lngFileTime As Long = 134417291895953850
        ' HighPart takes the top 32 bits by arithmetic shift; LowPart reinterprets the low four
        ' bytes as a signed Int32, which the next line shows is negative for this value.
        Dim objTime As New LargeValue With {.HighPart = CInt(lngFileTime >> 32), .LowPart = BitConverter.ToInt32(BitConverter.GetBytes(lngFileTime), 0)}
        Assert.True(objTime.LowPart < 0)
        ' Getting the value back needs LowPart read as unsigned: HighPart × 2^32 plus LowPart
        ' taken in 0 to 2^32−1; sign-extending it would give 2^32 less.
        Assert.Equal(lngFileTime, ConvertADPropertyToLong(objTime))
        ' "Never" (accountExpires) and a negative interval (lockoutDuration of 1440 minutes).
        Assert.Equal(Long.MaxValue, ConvertADPropertyToLong(New LargeValue With {.HighPart = Integer.MaxValue, .LowPart = -1}))
        ' Here HighPart is -202 and LowPart -711573504, which is 3583393792 unsigned: -202 ×
        ' 4294967296 + 3583393792 = -864000000000.
        Assert.Equal(-864000000000L, ConvertADPropertyToLong(New LargeValue With {.HighPart = CInt(-864000000000L >> 32), .LowPart = BitConverter.ToInt32(BitConverter.GetBytes(-864000000000L), 0)}))
    End Sub

    <Fact>
    Public Sub UsersScreenOfAnEmptyInventoryGivesTheMainWindowBackItsButtons()
        ' A new database with a logged-in user and no inventory.
        StartWithNewDatabase()
        LogIn("Secret1!", "Secret1!")
        Dim lstCaptions As New List(Of String)

        ' The timer answers the message boxes raised while the screen opens and keeps their
        ' captions.
        Using tmrAnswer As New Timer With {.Interval = 100}
            AddHandler tmrAnswer.Tick, Sub() AnswerMessageBoxes(lstCaptions)
            tmrAnswer.Start()
            OpenScreen(Of FrmUsersTestResults)(Function(f) f.BtnUsersTestResults).Close()
        End Using

        ' Exactly one message box appears, and once the screen is closed the main window's
        ' inventory and Users buttons are enabled again.
        Assert.Single(lstCaptions)
        Assert.True(MainWindow().BtnStartInventory.Enabled AndAlso MainWindow().BtnUsersTestResults.Enabled)
    End Sub

End Class
