' Builds the computer section of the audit workbook. It loads computer, OS-version and
' SPN-application records through SelectRecords and tallies computers per OS version, per
' upper-cased service class and per primary group. It then writes a summary sheet and five detail
' sheets: inventory, OS lifecycle, SPNs, account-status flags and unknown OS. Each test's summary
' row is written first with provisional values, and its risk level and count are overwritten once
' the detail loop has run. The order of the tests matters because they share the module-level list
' and loop variable, and the list is re-sorted between them. Finally each qualifying result goes
' to the executive summary through InsertComputersTestResultInExecutiveSummary.
Imports SpreadsheetLight

Module ComputersExecutiveSummary
    ''' <summary>
    ''' These fields are module-level, so they keep their values between calls. The aggregate lists
    ''' are cleared and the record lists are reassigned from SelectRecords at the start of each run,
    ''' so a second call rebuilds them instead of adding to old data.
    ''' </summary>
    Private lstADObjectInfo As List(Of ClassADObjectInfo)
    Private lstComputerAttributes As List(Of ClassComputerAttributes)
    ''' <summary>
    ''' Serves as the For Each control variable in every computer loop below and is captured by the
    ''' FindIndex lambdas. FindIndex runs those lambdas at once, so each one sees the current
    ''' computer. After a run the field still refers to the last computer iterated.
    ''' </summary>
    Private clComputerAttributes As ClassComputerAttributes
    ''' <summary>
    ''' Replaced by SelectRecords.GetOSVersion at the start of each run. Its
    ''' NumberOfComputersInDomain counters are incremented in place during the tally loop, so they
    ''' show only this run's computers if the returned objects start at zero.
    ''' </summary>
    Private lstClOSVersion As New List(Of ClassOSVersion)
    ''' <summary>
    ''' Holds one entry per upper-cased SPN service class, each listing the distinct ObjectGUIDs of
    ''' computers that have that class. It is sorted by class before the SPN sheet is written, so
    ''' groups appear in alphabetical order.
    ''' </summary>
    Private lstclComputersBySPN As New List(Of ClassComputersBySPN)
    Private clServicePrincipalName As ClassServicePrincipalName
    Private lstClSPNApplication As New List(Of ClassSPNApplication)
    ''' <summary>
    ''' Holds one entry per PrimaryGroupID, collecting the ObjectGUID of every computer whose
    ''' primary group has that ID. The first computer seen for an ID supplies the stored group name.
    ''' </summary>
    Private lstclComputersByPrimaryGroup As New List(Of ClassComputersByPrimaryGroup)
    Private clComputersByPrimaryGroup As ClassComputersByPrimaryGroup

    ''' <summary>
    ''' Writes the whole computer section into xlsxSDFile and leaves the sheet named by
    ''' strExecutiveSummary selected. It expects that sheet to exist already, because it selects it
    ''' and appends rows after int_SE_CurrentRow. Any exception stops the remaining steps and is
    ''' logged, and the workbook keeps whatever was written before the failure.
    ''' </summary>
    Public Sub CreateComputersExecutiveSummary(ByVal xlsxSDFile As SLDocument)
        Try

            Dim intComputerInitialRow As Integer = 0
            Dim intComputerFinalRow As Integer = 0
            Dim intComputerInitialColumn As Integer = 1
            Dim intTestResultInitialColumn As Integer = intComputerInitialColumn
            Dim intTestResultInitialRow As Integer = 4
            Dim intComputerLineNumber As Integer
            Dim intIndex As Integer
            Dim intComputerIndex As Integer
            Dim intWSLinkNumber As Integer = 0
            Dim intREportTestNumber As Integer = 0
            Dim intComputersNotInADNumber As Integer = 0
            Dim intComputersNotInSCCMNumber As Integer = 0
            Dim intNumberOfComputers = 0
            ' The two aggregate lists are built by appending, so clearing them first keeps a
            ' repeated call from counting the same computers twice.
            lstclComputersBySPN.Clear()
            lstclComputersByPrimaryGroup.Clear()
            lstClSPNApplication = SelectRecords.GetSPNApplication
            lstClOSVersion = SelectRecords.GetOSVersion
            lstADObjectInfo = New List(Of ClassADObjectInfo)
            lstADObjectInfo = SelectRecords.GetADObjectInfo
            lstComputerAttributes = New List(Of ClassComputerAttributes)
            lstComputerAttributes = SelectRecords.GetComputerAttributes
            ' Sorting by Name puts the inventory sheet in alphabetical order. String.CompareTo
            ' uses culture-aware comparison, and a computer whose Name is Nothing would make the
            ' lambda throw, which the outer Catch would log.
            lstComputerAttributes.Sort(Function(x, y) x.Name.CompareTo(y.Name))
            ' This count decides whether any sheets are produced at all (see the test below) and
            ' is the number shown on the inventory summary row.
            intNumberOfComputers = lstComputerAttributes.Count
            ' A single pass over all computers fills three tallies at once: per-OS-version
            ' counters, service-class groups and primary-group groups. No activity filter is
            ' applied here, so inactive computers are counted too.
            For Each clComputerAttributes In lstComputerAttributes
                ' The server/client split works on a case-insensitive substring. An
                ' OperatingSystem of "Windows Server 2019 Standard" contains SERVER and is matched
                ' against entries whose OSType is SERVER; "Windows 10 Pro" is matched against
                ' CLIENT entries. In both cases the build number must also be equal.
                If clComputerAttributes.OperatingSystem.ToUpper.Contains("SERVER") Then
                    intIndex = lstClOSVersion.FindIndex(Function(F) F.OSBuildNumber = clComputerAttributes.OSBuildNumber And F.OSType.ToUpper = "SERVER")
                Else
                    intIndex = lstClOSVersion.FindIndex(Function(F) F.OSBuildNumber = clComputerAttributes.OSBuildNumber And F.OSType.ToUpper = "CLIENT")
                End If
                ' When no version entry matches, the computer is counted against the entry whose
                ' OSBuildNumber is "999999999". If that entry is absent too, the computer is not
                ' counted in any version entry.
                If intIndex >= 0 Then
                    lstClOSVersion.Item(intIndex).NumberOfComputersInDomain += 1
                Else
                    intIndex = lstClOSVersion.FindIndex(Function(F) F.OSBuildNumber = "999999999")
                    If intIndex >= 0 Then
                        lstClOSVersion.Item(intIndex).NumberOfComputersInDomain += 1
                    End If
                End If
                ' Service classes are grouped after upper-casing, so "host" and "HOST" land in the
                ' same entry. A computer with two SPNs of the same class, such as HOST/a and
                ' HOST/b, is recorded once under HOST because of the GUID check below.
                For Each clServicePrincipalName In clComputerAttributes.lstServicePrincipalName
                    intIndex = lstclComputersBySPN.FindIndex(Function(F) F.ServiceClass = clServicePrincipalName.ServiceClass.ToUpper)
                    If intIndex >= 0 Then
                        ' Prevents listing the same computer twice under one service class; -1
                        ' means the GUID is not yet in that class's list.
                        intComputerIndex = lstclComputersBySPN.Item(intIndex).lstComputerObjectGUID.FindIndex(Function(F) F = clComputerAttributes.ObjectGUID)
                        If intComputerIndex < 0 Then
                            lstclComputersBySPN.Item(intIndex).lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                        End If
                    Else
                        ' The first computer with a new service class creates the entry with a
                        ' one-item GUID list. Later computers are appended through the branch
                        ' above.
                        Dim clComputersBySPN As New ClassComputersBySPN
                        Dim lstComputerObjectGUID As New List(Of String)
                        clComputersBySPN.ServiceClass = clServicePrincipalName.ServiceClass.ToUpper
                        lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                        clComputersBySPN.lstComputerObjectGUID = lstComputerObjectGUID
                        lstclComputersBySPN.Add(clComputersBySPN)
                    End If
                Next clServicePrincipalName
                ' Check If the PrimaryGroupID exists in the List
                intIndex = lstclComputersByPrimaryGroup.FindIndex(Function(F) F.PrimaryGroupID = clComputerAttributes.PrimaryGroupID)
                ' Primary-group entries need no duplicate GUID check because each computer is
                ' visited once in this loop. A new entry is created only for the first computer
                ' with a given PrimaryGroupID.
                If intIndex < 0 Then
                    ' Add a new object in the list
                    clComputersByPrimaryGroup = New ClassComputersByPrimaryGroup
                    clComputersByPrimaryGroup.PrimaryGroupID = clComputerAttributes.PrimaryGroupID
                    clComputersByPrimaryGroup.PrimaryGroupName = clComputerAttributes.PrimaryGroupName
                    ' Adds straight to lstComputerObjectGUID, so a newly constructed
                    ' ClassComputersByPrimaryGroup must already hold an empty list.
                    clComputersByPrimaryGroup.lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                    lstclComputersByPrimaryGroup.Add(clComputersByPrimaryGroup)
                Else
                    ' add a new Computer ObjectGUID in the list of the Primary Group ID object
                    lstclComputersByPrimaryGroup.Item(intIndex).lstComputerObjectGUID.Add(clComputerAttributes.ObjectGUID)
                End If
            Next clComputerAttributes
            ' Orders the OS versions by release date and the service classes alphabetically. The
            ' SPN sheet relies on the latter because it groups consecutive rows by class.
            lstClOSVersion.Sort(Function(x, y) x.OSReleaseDate.CompareTo(y.OSReleaseDate))
            lstclComputersBySPN.Sort(Function(x, y) x.ServiceClass.CompareTo(y.ServiceClass))
            ' With zero computers no summary or detail sheet is created and nothing is added to
            ' the executive summary. Only the final select and auto-fit of the executive summary
            ' sheet run.
            If intNumberOfComputers > 0 Then
                Dim clComputerTests As New ClassComputerTests
                Dim intInitialRow As Integer = 0
                Dim intFinalRow As Integer = 0
                ' strLastOSName and strNewOSName hold the grouping key of the previous and current
                ' detail row. A change of key starts a new collapsible group; the SPN sheet reuses
                ' them for the service class.
                Dim strLastOSName As String = ""
                Dim strNewOSName As String = ""
                ' Counts computers that pass a test's filters. It is reset before the SPN,
                ' account-status and unknown-OS tests; for the OS lifecycle test this initial zero
                ' is the starting value.
                Dim intNumberOfComputersWithrecentLogon As Integer = 0
                Dim strLastLogonDate As String = ""
                ' The cell writes that follow use no sheet name, so they rely on AddWorksheet
                ' leaving the new sheet selected. The sheet is then moved to position 5 among the
                ' worksheets.
                xlsxSDFile.AddWorksheet(strComputerES)
                InsertReportHeader_(xlsxSDFile, strComputerES, strExecutiveSummary, 1, 4, 2, 0)
                xlsxSDFile.MoveWorksheet(strComputerES, 5)
                ' The summary table's header sits on row 4 in columns 1 to 4; each test then takes
                ' the next row, starting at row 5.
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intTestResultInitialColumn, "Report")
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intTestResultInitialColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intTestResultInitialColumn + 2, "Number of Computers")
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intTestResultInitialColumn + 3, "Description")
                xlsxSDFile.SetCellStyle(intTestResultInitialRow, intTestResultInitialColumn, intTestResultInitialRow, intTestResultInitialColumn + 3, stHeaderTableCellStyle)
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' Each test result object comes from ClassComputerTests, and its title, count,
                ' risk, description and sheet link are filled in here before being written to the
                ' summary row.
                Dim clComputerTestResults = clComputerTests.ComputersInAD
                ' Every test advances both counters. The test number builds the detail sheet name,
                ' so the tests get sheets C(1) to C(5) in the order they run, and the summary row
                ' gets the link to that sheet.
                intTestResultInitialRow += 1
                intREportTestNumber += 1
                clComputerTestResults.Report_Title = "Computers (registered in AD)"
                clComputerTestResults.NumberOfComputers = intNumberOfComputers
                clComputerTestResults.Risk_Level = 1
                clComputerTestResults.Risk_Description = "Information of the computers registered in the Active Directory"
                clComputerTestResults.WS_Link = "C(" & intREportTestNumber.ToString & ")"
                xlsxSDFile.SetCellValue(intTestResultInitialRow, 1, clComputerTestResults.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clComputerTestResults.WS_Link, intTestResultInitialRow, intComputerInitialColumn)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestResults.Risk_Level)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestResults.NumberOfComputers)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 3, clComputerTestResults.Risk_Description)
                ' Alternates row styles by sheet row parity. Row 5, the first test row, is odd and
                ' gets stOddRowCellStyle; row 6 gets the even style, and so on.
                If intTestResultInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stOddRowCellStyle)
                End If
                ' Colours only the Risk Level cell of the summary row, according to the risk
                ' value.
                SetRiskColorInCell(xlsxSDFile, intTestResultInitialRow, intComputerInitialColumn + 1, intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestResults.Risk_Level)
                ' Insert the computer information
                xlsxSDFile.AddWorksheet(clComputerTestResults.WS_Link)
                ' In every detail-sheet call, the fifth argument equals the last column of that
                ' sheet's table (8 here). The last argument passes the summary row that holds this
                ' test.
                InsertReportHeader_(xlsxSDFile, clComputerTestResults.Report_Title, strComputerES, 1, 8, 3, intTestResultInitialRow)
                ' Detail tables put their header on row 4 and data from row 5. intComputerFinalRow
                ' always points at the next free row.
                intComputerFinalRow = 4
                xlsxSDFile.SetCellValue(intComputerFinalRow, 1, "#")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Computer")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 3, "Operating System")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "Primary Group")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "Last Logon")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 6, "End Of OS Support")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 7, "Changed")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 8, "Created")
                xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stHeaderTableCellStyle)
                intComputerFinalRow += 1
                intComputerLineNumber = 0
                ' The inventory lists every computer in name order, with no activity or OS filter,
                ' and numbers rows from 1 in column 1.
                For Each clComputerAttributes In lstComputerAttributes
                    intComputerLineNumber += 1
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputerAttributes.Name)
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, clComputerAttributes.OperatingSystem)
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.PrimaryGroupName)
                    ' Column 5 shows whatever GetLastLogOn returns, including "0". The later tests
                    ' treat that value as "no usable logon".
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp))
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OSEndOfSupport)
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, clComputerAttributes.WhenChanged)
                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenCreated)
                    If intComputerFinalRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stOddRowCellStyle)
                    End If
                    intComputerFinalRow += 1
                Next clComputerAttributes
                xlsxSDFile.AutoFitColumn(1, 8)
                ' Freezes the four header rows and puts an auto-filter from the header row down to
                ' the last written row, which is intComputerFinalRow - 1 because that counter
                ' points past the data.
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intComputerFinalRow - 1, 8)
                ' Insert the Computers's Operating System that have reached End of Support
                ' Create the report header
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' The OS lifecycle test lists active computers with a known end-of-support date,
                ' grouped by OS name, service pack and build. Its risk becomes the highest
                ' RiskLevel of any listed computer.
                Dim clComputerTestsOSLifecycle = clComputerTests.ComputersOSLifecycle
                intTestResultInitialRow += 1
                intREportTestNumber += 1
                clComputerTestsOSLifecycle.Report_Title = "Computer Operating System Lifecycle (active in the last 90 days)"
                ' The counter is still zero here. The real count, risk level and description are
                ' only known after the detail loop, so they are set again and written to this row
                ' further down.
                clComputerTestsOSLifecycle.NumberOfComputers = intNumberOfComputersWithrecentLogon
                clComputerTestsOSLifecycle.Risk_Level = 1
                clComputerTestsOSLifecycle.Risk_Description = "Information about the end of support for the operating systems of the computers (servers and clients) registered in the Active Directory"
                clComputerTestsOSLifecycle.WS_Link = "C(" & intREportTestNumber.ToString & ")"
                xlsxSDFile.SetCellValue(intTestResultInitialRow, 1, clComputerTestsOSLifecycle.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clComputerTestsOSLifecycle.WS_Link, intTestResultInitialRow, intComputerInitialColumn)
                ' Unlike the inventory row, risk, count and description are not written to this
                ' summary row yet; they are written once the detail loop has finished.
                If intTestResultInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stOddRowCellStyle)
                End If
                ' Insert the computer information
                xlsxSDFile.AddWorksheet(clComputerTestsOSLifecycle.WS_Link)
                InsertReportHeader_(xlsxSDFile, clComputerTestsOSLifecycle.Report_Title, strComputerES, 1, 11, 3, intTestResultInitialRow)
                intComputerFinalRow = 4
                xlsxSDFile.SetCellValue(intComputerFinalRow, 1, "#")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Operating System")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 3, "Service Pack")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "Build #")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "End Of OS Support")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 6, "Risk Level")
                ' Risk Level spans two columns because each data row puts the numeric level in
                ' column 6 and its description in column 7.
                xlsxSDFile.MergeWorksheetCells(intComputerFinalRow, 6, intComputerFinalRow, 7)
                xlsxSDFile.SetCellValue(intComputerFinalRow, 8, "Computer")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 9, "Last Logon")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 10, "Changed")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 11, "Created")
                xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 11, stHeaderTableCellStyle)
                ' The lambda takes (y, x) but compares x to y, so the list is sorted in descending
                ' order of the concatenated key. A computer whose key starts with "5" comes before
                ' one starting with "2". Because RiskLevel and OSEndOfSupport lead the key,
                ' computers with the same OS, service pack and build sit next to each other when
                ' those two leading parts are equal.
                lstComputerAttributes.Sort(Function(y, x) (x.RiskLevel & x.OSEndOfSupport & x.OperatingSystem & x.OperatingSystemServicePack & x.OSBuildNumber & x.Name).CompareTo(y.RiskLevel & y.OSEndOfSupport & y.OperatingSystem & y.OperatingSystemServicePack & y.OSBuildNumber & y.Name))
                intComputerFinalRow += 1
                intComputerLineNumber = 0
                strLastOSName = ""
                strNewOSName = ""
                intInitialRow = 0
                intFinalRow = 0
                ' A computer is listed only if it has a non-blank OSEndOfSupport, a last logon
                ' other than "0", and a logon no more than 90 whole days ago.
                For Each clComputerAttributes In lstComputerAttributes
                    ' Only process the computers whose Operating System End Of Suport date is not null
                    If clComputerAttributes.OSEndOfSupport.Trim.Length > 0 Then
                        ' Get last login of the computer
                        strLastLogonDate = GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp)
                        ' Select the computers active in the last 90 days
                        If strLastLogonDate <> "0" Then
                            strNewOSName = clComputerAttributes.OperatingSystem & clComputerAttributes.OperatingSystemServicePack & clComputerAttributes.OSBuildNumber
                            ' Convert.ToDateTime parses the text with the current culture; text it
                            ' cannot parse throws, and the outer Catch then abandons the remaining
                            ' tests. TimeSpan.Days truncates, so a logon 90 days and 23 hours ago
                            ' gives 90 and is kept, while 91 days is excluded. A future date gives
                            ' a negative span and also passes.
                            Dim spanDay As TimeSpan = Now() - Convert.ToDateTime(strLastLogonDate)
                            If spanDay.Days <= 90 Then
                                intNumberOfComputersWithrecentLogon += 1
                                ' The same key as the previous listed computer means this row
                                ' joins the current group: it gets the next line number and
                                ' extends intFinalRow to this row.
                                If strNewOSName = strLastOSName Then
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, clComputerAttributes.OperatingSystemServicePack)
                                    ' A build number of "999999999" is shown as an empty cell
                                    ' rather than the value itself.
                                    If clComputerAttributes.OSBuildNumber.ToString.Trim = "999999999" Then
                                        xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "")
                                    Else
                                        xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.OSBuildNumber)
                                    End If
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.OSEndOfSupport)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.RiskLevel)
                                    ' Raises the test's risk to the highest RiskLevel among listed
                                    ' computers. Filtered-out computers do not affect it.
                                    If clComputerTestsOSLifecycle.Risk_Level < clComputerAttributes.RiskLevel Then
                                        clComputerTestsOSLifecycle.Risk_Level = clComputerAttributes.RiskLevel
                                    End If
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, clComputerAttributes.RiskLevelDescription)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 10, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 11, clComputerAttributes.WhenCreated)
                                    ' Computer rows in this sheet all use the even style instead
                                    ' of alternating; the totals-styled key rows separate the
                                    ' groups.
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 11, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 6, intComputerFinalRow, 7, clComputerAttributes.RiskLevel)
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                Else
                                    ' A new key closes the previous group by outlining its
                                    ' computer rows and collapsing them. The guard skips this for
                                    ' the first group, when no rows are open yet.
                                    If intInitialRow > 0 And intFinalRow > 0 Then
                                        xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                                        xlsxSDFile.CollapseRows(intFinalRow + 1)
                                    End If
                                    ' Writes the key row for the new group: OS, service pack,
                                    ' build and end-of-support only, with no line number, in
                                    ' totals style. It is not part of the grouped range, so it
                                    ' stays visible when the group is collapsed.
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, clComputerAttributes.OperatingSystemServicePack)
                                    If clComputerAttributes.OSBuildNumber.ToString.Trim = "999999999" Then
                                        xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "")
                                    Else
                                        xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.OSBuildNumber)
                                    End If
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.OSEndOfSupport)
                                    ' single report line for a Operating System and Build
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 11, stTotalsRowCellStyle)
                                    ' Worked example: the first computer of OS A gets key row 5
                                    ' and computer row 6, so the group range becomes 6..6. A
                                    ' second OS A computer takes row 7, making the range 6..7. An
                                    ' OS B computer then groups rows 6 to 7, collapses at row 8,
                                    ' and writes key row 8 and computer row 9.
                                    intComputerFinalRow += 1
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, clComputerAttributes.OperatingSystemServicePack)
                                    If clComputerAttributes.OSBuildNumber.ToString.Trim = "999999999" Then
                                        xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "")
                                    Else
                                        xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.OSBuildNumber)
                                    End If
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.OSEndOfSupport)
                                    ' single line for a computer
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.RiskLevel)
                                    If clComputerTestsOSLifecycle.Risk_Level < clComputerAttributes.RiskLevel Then
                                        clComputerTestsOSLifecycle.Risk_Level = clComputerAttributes.RiskLevel
                                    End If
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, clComputerAttributes.RiskLevelDescription)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 10, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 11, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 11, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 6, intComputerFinalRow, 7, clComputerAttributes.RiskLevel)
                                    ' The new group starts and ends at this first computer row,
                                    ' and remembering the key lets the next computer decide
                                    ' whether it belongs here.
                                    intInitialRow = intComputerFinalRow
                                    intFinalRow = intComputerFinalRow
                                    strLastOSName = strNewOSName
                                    intComputerFinalRow += 1
                                End If

                            End If
                        End If
                    End If
                Next clComputerAttributes
                ' The last group is never closed inside the loop, so it is closed here. When no
                ' computer qualified, both markers stay 0 and no grouping happens.
                If intInitialRow > 0 And intFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                    xlsxSDFile.CollapseRows(intFinalRow + 1)
                End If
                xlsxSDFile.AutoFitColumn(1, 11)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intComputerFinalRow - 1, 11)
                ' Return to the report sumary
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' The count of computers that passed the filters replaces the provisional zero.
                clComputerTestsOSLifecycle.NumberOfComputers = intNumberOfComputersWithrecentLogon
                ' Picks the summary text by the final risk level; levels 1 and 2 share the same
                ' text. Any other value keeps the description set earlier.
                Select Case clComputerTestsOSLifecycle.Risk_Level
                    Case 1
                        clComputerTestsOSLifecycle.Risk_Description = "Information about the end of support for the operating systems of the computers (servers and clients) registered in the Active Directory"
                    Case 2
                        clComputerTestsOSLifecycle.Risk_Description = "Information about the end of support for the operating systems of the computers (servers and clients) registered in the Active Directory"
                    Case 3
                        clComputerTestsOSLifecycle.Risk_Description = "It should be planned to update computers (servers and clients) whose operating system is near end of support"
                    Case 4
                        clComputerTestsOSLifecycle.Risk_Description = "Computers (servers and clients) whose operating system is near end of support should be updated"
                    Case 5
                        clComputerTestsOSLifecycle.Risk_Description = "Computers (servers and clients) whose operating system is no longer supported are a security risk because they are not subject to security and functional updates"
                End Select
                ' Now that they are final, risk, count and description are written to this test's
                ' summary row, and the risk cell is coloured.
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsOSLifecycle.Risk_Level)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestsOSLifecycle.NumberOfComputers)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 3, clComputerTestsOSLifecycle.Risk_Description)
                SetRiskColorInCell(xlsxSDFile, intTestResultInitialRow, intComputerInitialColumn + 1, intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsOSLifecycle.Risk_Level)
                ' Insert the computers service principal names
                ' Create the report header
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' The SPN test lists active computers under each service class, using the same
                ' 90-day and end-of-support filters as the lifecycle test. Its risk stays at 1.
                Dim clComputerTestsSPNs = clComputerTests.ComputersSPNs
                intTestResultInitialRow += 1
                intREportTestNumber += 1
                ' Resets the counter so the SPN count does not include the lifecycle test's
                ' computers.
                intNumberOfComputersWithrecentLogon = 0
                clComputerTestsSPNs.Report_Title = "Computer Service Principal Names (active in the last 90 days)"
                clComputerTestsSPNs.NumberOfComputers = intNumberOfComputersWithrecentLogon
                clComputerTestsSPNs.Risk_Level = 1
                clComputerTestsSPNs.Risk_Description = "Information of Service Principal Names of the computers registered in the Active Directory"
                clComputerTestsSPNs.WS_Link = "C(" & intREportTestNumber.ToString & ")"
                xlsxSDFile.SetCellValue(intTestResultInitialRow, 1, clComputerTestsSPNs.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clComputerTestsSPNs.WS_Link, intTestResultInitialRow, intComputerInitialColumn)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsSPNs.Risk_Level)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestsSPNs.NumberOfComputers)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 3, clComputerTestsSPNs.Risk_Description)
                If intTestResultInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intTestResultInitialRow, intComputerInitialColumn + 1, intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsSPNs.Risk_Level)
                ' Insert the computers service principal names
                xlsxSDFile.AddWorksheet(clComputerTestsSPNs.WS_Link)
                InsertReportHeader_(xlsxSDFile, clComputerTestsSPNs.Report_Title, strComputerES, 1, 8, 3, intTestResultInitialRow)
                intComputerFinalRow = 4
                xlsxSDFile.SetCellValue(intComputerFinalRow, 1, "#")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Service Principal Name")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 3, "Computer Name")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "Operating System")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "SPN Description/Application")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 6, "Last Logon")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 7, "Changed")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 8, "Created")
                xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stHeaderTableCellStyle)
                intComputerFinalRow += 1
                intComputerLineNumber = 0
                intIndex = -1
                strLastOSName = ""
                strNewOSName = ""
                intInitialRow = 0
                intFinalRow = 0
                ' Walks service classes in alphabetical order and, within each, computers in the
                ' order they were first seen during the tally.
                For Each clComputersBySPN In lstclComputersBySPN
                    For Each strComputerObjectGUID In clComputersBySPN.lstComputerObjectGUID
                        ' Looks each GUID up by linear search in lstComputerAttributes, which is
                        ' now in the lifecycle sort order. A GUID with no matching computer gives
                        ' -1 and is skipped.
                        intComputerIndex = lstComputerAttributes.FindIndex(Function(F) F.ObjectGUID = strComputerObjectGUID)
                        ' Only process the computers whose Operating System End Of Suport date is not null
                        If intComputerIndex >= 0 Then
                            clComputerAttributes = lstComputerAttributes(intComputerIndex)
                            ' Computers without an end-of-support date are left out of this sheet
                            ' as well, even though the SPN data does not depend on it.
                            If clComputerAttributes.OSEndOfSupport.Trim.Length > 0 Then
                                ' Get last login of the computer
                                strLastLogonDate = GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp)
                                ' Select the computers active in the last 90 days
                                If strLastLogonDate <> "0" Then
                                    ' The grouping key here is the service class, so each class
                                    ' becomes one collapsible group under its own key row.
                                    strNewOSName = clComputersBySPN.ServiceClass
                                    Dim spanDay As TimeSpan = Now() - Convert.ToDateTime(strLastLogonDate)
                                    If spanDay.Days <= 90 Then
                                        ' Counts each class and computer pair, so a computer with
                                        ' HOST and HTTP service classes that passes the filters
                                        ' adds 2 to this test's count.
                                        intNumberOfComputersWithrecentLogon += 1
                                        If strNewOSName = strLastOSName Then
                                            intComputerLineNumber += 1
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputersBySPN.ServiceClass)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 3, clComputerAttributes.Name)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.OperatingSystem)
                                            ' Matches the application table case-insensitively by
                                            ' upper-casing both sides; an unknown class leaves
                                            ' column 5 empty.
                                            intIndex = lstClSPNApplication.FindIndex(Function(F) F.SPNName.ToUpper = clComputersBySPN.ServiceClass.ToUpper)
                                            If intIndex >= 0 Then
                                                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, lstClSPNApplication.Item(intIndex).Application)
                                            Else
                                                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "")
                                            End If
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 6, strLastLogonDate)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 7, clComputerAttributes.WhenChanged)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenCreated)
                                            xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stEvenRowCellStyle)
                                            intFinalRow = intComputerFinalRow
                                            intComputerFinalRow += 1
                                        Else
                                            If intInitialRow > 0 And intFinalRow > 0 Then
                                                xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                                                xlsxSDFile.CollapseRows(intFinalRow + 1)
                                            End If
                                            ' The key row carries only the service class in totals
                                            ' style and stays outside the grouped range, like the
                                            ' lifecycle key rows.
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputersBySPN.ServiceClass)
                                            xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stTotalsRowCellStyle)
                                            intComputerFinalRow += 1
                                            intComputerLineNumber += 1
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputersBySPN.ServiceClass)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 3, clComputerAttributes.Name)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.OperatingSystem)
                                            intIndex = lstClSPNApplication.FindIndex(Function(F) F.SPNName.ToUpper = clComputersBySPN.ServiceClass.ToUpper)
                                            If intIndex >= 0 Then
                                                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, lstClSPNApplication.Item(intIndex).Application)
                                            Else
                                                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "")
                                            End If
                                            ' single line for a computer
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 6, strLastLogonDate)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 7, clComputerAttributes.WhenChanged)
                                            xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenCreated)
                                            xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 8, stEvenRowCellStyle)
                                            intInitialRow = intComputerFinalRow
                                            intFinalRow = intComputerFinalRow
                                            strLastOSName = strNewOSName
                                            intComputerFinalRow += 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next strComputerObjectGUID
                Next clComputersBySPN
                ' Closes the group of the last service class that had any listed computer.
                If intInitialRow > 0 And intFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                    xlsxSDFile.CollapseRows(intFinalRow + 1)
                End If
                xlsxSDFile.AutoFitColumn(1, 8)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intComputerFinalRow - 1, 8)
                ' Return to the report sumary
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' Only the count is updated on the summary row; the SPN risk level and description
                ' keep the values written before the loop.
                clComputerTestsSPNs.NumberOfComputers = intNumberOfComputersWithrecentLogon
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestsSPNs.NumberOfComputers)
                ' Insert the computers by Account Status
                ' Create the report header
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' The account-status test checks three userAccountControl-style flags in three
                ' separate passes over the same list. Each pass adds its own key row and group
                ' below the previous one, and line numbers continue across them.
                Dim clComputerTestsAccountStatus = clComputerTests.ComputersAccountStatus
                intTestResultInitialRow += 1
                intREportTestNumber += 1
                intNumberOfComputersWithrecentLogon = 0
                clComputerTestsAccountStatus.Report_Title = "Computer Account Status (active in the last 90 days)"
                clComputerTestsAccountStatus.NumberOfComputers = intNumberOfComputersWithrecentLogon
                clComputerTestsAccountStatus.Risk_Level = 1
                clComputerTestsAccountStatus.Risk_Description = "Information the Account Status of the computers registered in the Active Directory"
                clComputerTestsAccountStatus.WS_Link = "C(" & intREportTestNumber.ToString & ")"
                xlsxSDFile.SetCellValue(intTestResultInitialRow, 1, clComputerTestsAccountStatus.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clComputerTestsAccountStatus.WS_Link, intTestResultInitialRow, intComputerInitialColumn)
                If intTestResultInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stOddRowCellStyle)
                End If
                ' Insert the computer information
                xlsxSDFile.AddWorksheet(clComputerTestsAccountStatus.WS_Link)
                InsertReportHeader_(xlsxSDFile, clComputerTestsAccountStatus.Report_Title, strComputerES, 1, 9, 3, intTestResultInitialRow)
                intComputerFinalRow = 4
                xlsxSDFile.SetCellValue(intComputerFinalRow, 1, "#")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Account Status")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 3, "Risk Level")
                ' Risk Level spans columns 3 and 4, which hold the fixed risk number and its
                ' explanation for each row.
                xlsxSDFile.MergeWorksheetCells(intComputerFinalRow, 3, intComputerFinalRow, 4)
                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "Computer Name")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 6, "Operating System")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 7, "Last Logon")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 8, "Changed")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 9, "Created")
                xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stHeaderTableCellStyle)
                intComputerFinalRow += 1
                intComputerLineNumber = 0
                ' Password Not Required UAC.06
                intInitialRow = 0
                intFinalRow = 0
                ' blTotalLineInserted plays the role the key strings play in the other sheets. The
                ' first qualifying computer of each flag writes the key row, and later ones only
                ' add computer rows to that group.
                Dim blTotalLineInserted As Boolean = False
                For Each clComputerAttributes In lstComputerAttributes
                    ' Select the computers with Password Not Required
                    If clComputerAttributes.UAC_06_PassWD_NotReqd = "1" Then
                        ' Get last login of the computer
                        strLastLogonDate = GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp)
                        ' The same activity filter as the other tests applies: no "0" logon, and
                        ' at most 90 whole days since the last logon.
                        If strLastLogonDate <> "0" Then
                            Dim spanDay As TimeSpan = Now() - Convert.ToDateTime(strLastLogonDate)
                            If spanDay.Days <= 90 Then
                                intNumberOfComputersWithrecentLogon += 1
                                If blTotalLineInserted Then
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Password Not Required")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, 4)
                                    ' Every computer in this pass has risk 4, so the test's risk
                                    ' rises to at least 4 as soon as one active computer has the
                                    ' flag.
                                    If clComputerTestsAccountStatus.Risk_Level < 4 Then clComputerTestsAccountStatus.Risk_Level = 4
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "The AD computer account should require a password so that it cannot be easily exploited by an attacker")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 3, intComputerFinalRow, 4, 4)
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                Else
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Password Not Required")
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stTotalsRowCellStyle)
                                    blTotalLineInserted = True
                                    intComputerFinalRow += 1
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Password Not Required")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, 4)
                                    If clComputerTestsAccountStatus.Risk_Level < 4 Then clComputerTestsAccountStatus.Risk_Level = 4
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "The AD computer account should require a password so that it cannot be easily exploited by an attacker")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 3, intComputerFinalRow, 4, 4)
                                    intInitialRow = intComputerFinalRow
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                End If
                            End If
                        End If
                    End If
                Next clComputerAttributes
                ' Closes the Password Not Required group before the next pass resets the row
                ' markers.
                If intInitialRow > 0 And intFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                    xlsxSDFile.CollapseRows(intFinalRow + 1)
                End If
                ' Password Does Not Expire UAC.16
                intInitialRow = 0
                intFinalRow = 0
                blTotalLineInserted = False
                For Each clComputerAttributes In lstComputerAttributes
                    ' Select the computers with Password Does Not Expire
                    If clComputerAttributes.UAC_17_Dont_Expire_Password = "1" Then
                        ' Get last login of the computer
                        strLastLogonDate = GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp)
                        If strLastLogonDate <> "0" Then
                            Dim spanDay As TimeSpan = Now() - Convert.ToDateTime(strLastLogonDate)
                            If spanDay.Days <= 90 Then
                                intNumberOfComputersWithrecentLogon += 1
                                If blTotalLineInserted Then
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Password Does Not Expire")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, 4)
                                    If clComputerTestsAccountStatus.Risk_Level < 4 Then clComputerTestsAccountStatus.Risk_Level = 4
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "The AD computer account password should be renewed periodically so that it cannot be easily exploited by an attacker")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 3, intComputerFinalRow, 4, 4)
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                Else
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Password Does Not Expire")
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stTotalsRowCellStyle)
                                    blTotalLineInserted = True
                                    intComputerFinalRow += 1
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Password Does Not Expire")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, 4)
                                    If clComputerTestsAccountStatus.Risk_Level < 4 Then clComputerTestsAccountStatus.Risk_Level = 4
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "The AD computer account password should be renewed periodically so that it cannot be easily exploited by an attacker")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 3, intComputerFinalRow, 4, 4)
                                    intInitialRow = intComputerFinalRow
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                End If
                            End If
                        End If
                    End If
                Next clComputerAttributes
                If intInitialRow > 0 And intFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                    xlsxSDFile.CollapseRows(intFinalRow + 1)
                End If
                ' Trusted for Delegation UAC.20
                intInitialRow = 0
                intFinalRow = 0
                blTotalLineInserted = False
                ' Delegation rows carry risk 5, the highest level used here, so one active
                ' delegated computer sets the test's risk to 5.
                For Each clComputerAttributes In lstComputerAttributes
                    ' Select the computers with Trusted for Delegation
                    If clComputerAttributes.UAC_20_Trusted_For_Delegation = "1" Then
                        strLastLogonDate = GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp)
                        If strLastLogonDate <> "0" Then
                            Dim spanDay As TimeSpan = Now() - Convert.ToDateTime(strLastLogonDate)
                            If spanDay.Days <= 90 Then
                                intNumberOfComputersWithrecentLogon += 1
                                If blTotalLineInserted Then
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Trusted For Delegation")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, 5)
                                    If clComputerTestsAccountStatus.Risk_Level < 5 Then clComputerTestsAccountStatus.Risk_Level = 5
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "A misuse of the computer Trusted For Delegation accounts right could allow unauthorized users to impersonate other computers on the network")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 3, intComputerFinalRow, 4, 5)
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                Else
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Trusted For Delegation")
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stTotalsRowCellStyle)
                                    blTotalLineInserted = True
                                    intComputerFinalRow += 1
                                    intComputerLineNumber += 1
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Trusted For Delegation")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 3, 5)
                                    If clComputerTestsAccountStatus.Risk_Level < 5 Then clComputerTestsAccountStatus.Risk_Level = 5
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "A misuse of the computer Trusted For Delegation accounts right could allow unauthorized users to impersonate other computers on the network")
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.Name)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 6, clComputerAttributes.OperatingSystem)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 7, strLastLogonDate)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 8, clComputerAttributes.WhenChanged)
                                    xlsxSDFile.SetCellValue(intComputerFinalRow, 9, clComputerAttributes.WhenCreated)
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 9, stEvenRowCellStyle)
                                    SetRiskColorInCell(xlsxSDFile, intComputerFinalRow, 3, intComputerFinalRow, 4, 5)
                                    intInitialRow = intComputerFinalRow
                                    intFinalRow = intComputerFinalRow
                                    intComputerFinalRow += 1
                                End If
                            End If
                        End If
                    End If
                Next clComputerAttributes
                ' Closes the delegation group; with no qualifying computer in this pass, the
                ' markers stay 0 and nothing is grouped.
                If intInitialRow > 0 And intFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intInitialRow, intFinalRow)
                    xlsxSDFile.CollapseRows(intFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 9)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intComputerFinalRow - 1, 9)
                ' Return to the report sumary
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' The risk exceeds 3 only if at least one active computer had one of the three
                ' flags; then the generic information text is replaced.
                If clComputerTestsAccountStatus.Risk_Level > 3 Then
                    clComputerTestsAccountStatus.Risk_Description = "The misuse of the computer accounts and right could allow unauthorized users to impersonate other computers on the network"
                End If
                ' The count is the number of flagged rows across all three sections, not the
                ' number of distinct computers.
                clComputerTestsAccountStatus.NumberOfComputers = intNumberOfComputersWithrecentLogon
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsAccountStatus.Risk_Level)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestsAccountStatus.NumberOfComputers)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 3, clComputerTestsAccountStatus.Risk_Description)
                SetRiskColorInCell(xlsxSDFile, intTestResultInitialRow, intComputerInitialColumn + 1, intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsAccountStatus.Risk_Level)
                ' Insert the computers with Unknown Operating Systems
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' The unknown-OS test lists active computers with a blank OperatingSystem. Its
                ' risk is fixed at 3 whatever it finds.
                Dim clComputerTestsUnknownOS = clComputerTests.ComputersWithUnknownOS
                intTestResultInitialRow += 1
                intREportTestNumber += 1
                intNumberOfComputersWithrecentLogon = 0
                clComputerTestsUnknownOS.Report_Title = "Computers With Unknown Operating System (active in the last 90 days)"
                clComputerTestsUnknownOS.NumberOfComputers = intNumberOfComputersWithrecentLogon
                clComputerTestsUnknownOS.Risk_Level = 3
                clComputerTestsUnknownOS.Risk_Description = "Information of the computers registered in the Active Directory with Unknown Operating Systems"
                clComputerTestsUnknownOS.WS_Link = "C(" & intREportTestNumber.ToString & ")"
                xlsxSDFile.SetCellValue(intTestResultInitialRow, 1, clComputerTestsUnknownOS.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clComputerTestsUnknownOS.WS_Link, intTestResultInitialRow, intComputerInitialColumn)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsUnknownOS.Risk_Level)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestsUnknownOS.NumberOfComputers)
                xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 3, clComputerTestsUnknownOS.Risk_Description)
                If intTestResultInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intTestResultInitialRow, 1, intTestResultInitialRow, intComputerInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intTestResultInitialRow, intComputerInitialColumn + 1, intTestResultInitialRow, intComputerInitialColumn + 1, clComputerTestsUnknownOS.Risk_Level)
                ' Insert the computer information
                xlsxSDFile.AddWorksheet(clComputerTestsUnknownOS.WS_Link)
                InsertReportHeader_(xlsxSDFile, clComputerTestsUnknownOS.Report_Title, strComputerES, 1, 5, 3, intTestResultInitialRow)
                intComputerFinalRow = 4
                xlsxSDFile.SetCellValue(intComputerFinalRow, 1, "#")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 2, "Computer")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 3, "Last Logon")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 4, "Changed")
                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, "Created")
                xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 5, stHeaderTableCellStyle)
                ' Restores name order, since the lifecycle sort left the list ordered by the
                ' descending risk key.
                lstComputerAttributes.Sort(Function(x, y) x.Name.CompareTo(y.Name))
                intComputerLineNumber = 0
                intComputerFinalRow += 1
                For Each clComputerAttributes In lstComputerAttributes
                    ' Select the computers whose Operating System is not specified
                    If clComputerAttributes.OperatingSystem.Trim.Length = 0 Then
                        ' Get last login of the computer
                        strLastLogonDate = GetLastLogOn(clComputerAttributes.LastLogon, clComputerAttributes.LastLogonTimeStamp)
                        ' Select the computers active in the last 90 days
                        If strLastLogonDate <> "0" Then
                            Dim spanDay As TimeSpan = Now() - Convert.ToDateTime(strLastLogonDate)
                            If spanDay.Days <= 90 Then
                                intNumberOfComputersWithrecentLogon += 1
                                intComputerLineNumber += 1
                                xlsxSDFile.SetCellValue(intComputerFinalRow, 1, intComputerLineNumber)
                                xlsxSDFile.SetCellValue(intComputerFinalRow, 2, clComputerAttributes.Name)
                                xlsxSDFile.SetCellValue(intComputerFinalRow, 3, strLastLogonDate)
                                xlsxSDFile.SetCellValue(intComputerFinalRow, 4, clComputerAttributes.WhenChanged)
                                xlsxSDFile.SetCellValue(intComputerFinalRow, 5, clComputerAttributes.WhenCreated)
                                ' This sheet has no groups, so rows alternate styles by sheet row
                                ' parity, as in the inventory.
                                If intComputerFinalRow Mod 2 = 0 Then
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 5, stEvenRowCellStyle)
                                Else
                                    xlsxSDFile.SetCellStyle(intComputerFinalRow, 1, intComputerFinalRow, 5, stOddRowCellStyle)
                                End If
                                intComputerFinalRow += 1
                            End If
                        End If
                    End If
                Next clComputerAttributes
                xlsxSDFile.AutoFitColumn(1, 5)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intComputerFinalRow - 1, 5)
                ' Return to the report sumary
                xlsxSDFile.SelectWorksheet(strComputerES)
                ' When nothing qualified, the zero written to the summary row earlier is left as
                ' it is.
                If intNumberOfComputersWithrecentLogon > 0 Then
                    clComputerTestsUnknownOS.NumberOfComputers = intNumberOfComputersWithrecentLogon
                    xlsxSDFile.SetCellValue(intTestResultInitialRow, intComputerInitialColumn + 2, clComputerTestsUnknownOS.NumberOfComputers)
                End If
                ' The summary sheet is selected again here, so this auto-fit and freeze apply to
                ' it, not to the last detail sheet.
                xlsxSDFile.AutoFitColumn(1, 4)
                xlsxSDFile.FreezePanes(4, 0)
                ' Initialize global variables with the processign rows and columns
                int_SE_InitialRow = int_SE_CurrentRow
                int_SE_CurrentRow = int_SE_InitialRow
                int_SE_InitialColumn = int_SE_CurrentColumn
                int_SE_CurrentColumn = int_SE_InitialColumn
                ' Insert the testing in the SummaryExecutive worksheet
                xlsxSDFile.SelectWorksheet(strExecutiveSummary)
                ' Writes this section's header row below the last used row. The first cell links
                ' to cell A4 of the computer summary sheet; the sheet name is quoted so a name
                ' with spaces still forms a valid reference.
                int_SE_CurrentRow += 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strComputerES)
                xlsxSDFile.InsertHyperlink(int_SE_CurrentRow, int_SE_CurrentColumn, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strComputerES & "'!A4")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, "Description")
                xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stHeaderRowCellStyle)
                ' Passes all five tests; the callee decides which ones appear, so tests with a
                ' zero count or a risk below the threshold are left out.
                InsertComputersTestResultInExecutiveSummary(xlsxSDFile, clComputerTestResults.Report_Title, clComputerTestResults.NumberOfComputers, clComputerTestResults.Risk_Level, clComputerTestResults.Risk_Description, clComputerTestResults.WS_Link)
                InsertComputersTestResultInExecutiveSummary(xlsxSDFile, clComputerTestsOSLifecycle.Report_Title, clComputerTestsOSLifecycle.NumberOfComputers, clComputerTestsOSLifecycle.Risk_Level, clComputerTestsOSLifecycle.Risk_Description, clComputerTestsOSLifecycle.WS_Link)
                InsertComputersTestResultInExecutiveSummary(xlsxSDFile, clComputerTestsSPNs.Report_Title, clComputerTestsSPNs.NumberOfComputers, clComputerTestsSPNs.Risk_Level, clComputerTestsSPNs.Risk_Description, clComputerTestsSPNs.WS_Link)
                InsertComputersTestResultInExecutiveSummary(xlsxSDFile, clComputerTestsAccountStatus.Report_Title, clComputerTestsAccountStatus.NumberOfComputers, clComputerTestsAccountStatus.Risk_Level, clComputerTestsAccountStatus.Risk_Description, clComputerTestsAccountStatus.WS_Link)
                InsertComputersTestResultInExecutiveSummary(xlsxSDFile, clComputerTestsUnknownOS.Report_Title, clComputerTestsUnknownOS.NumberOfComputers, clComputerTestsUnknownOS.Risk_Level, clComputerTestsUnknownOS.Risk_Description, clComputerTestsUnknownOS.WS_Link)
            End If
            ' Runs even when there were no computers, so the executive summary is always the
            ' selected sheet when the method returns.
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)
            xlsxSDFile.AutoFitColumn(1, 6)
        Catch ex As Exception
            ' Logs the failure under this method's name; the workbook keeps every cell and sheet
            ' written before the exception.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one test result to the executive summary on the row after int_SE_CurrentRow, and the
    ''' method moves that shared row on for the next caller. A result is written only when it has at
    ''' least one computer and its risk reaches intMinimumRiskLevelToPresentInReport.
    ''' </summary>
    Public Sub InsertComputersTestResultInExecutiveSummary(ByVal xlsxSDFile As SLDocument, strReportTitle As String, intNumberOfComputers As Integer, intTestResultRisk As Integer, strtestRiskDescription As String, strReportLink As String)
        Try
            ' Both parts must hold. With a minimum of 3, a test with risk 1 is skipped whatever
            ' its count, and a test with risk 5 but a count of 0 is skipped as well.
            If intNumberOfComputers > 0 And intTestResultRisk >= intMinimumRiskLevelToPresentInReport Then
                ' Incrementing before writing keeps the section header, and any row written
                ' earlier, from being overwritten.
                int_SE_CurrentRow += 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strReportTitle)
                InsertLinkToReportSumary(xlsxSDFile, strReportLink, int_SE_CurrentRow, int_SE_CurrentColumn)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, strtestRiskDescription)
                ' Alternates styles by sheet row parity, so the banding follows the executive
                ' summary's own row numbers rather than this section's order.
                If int_SE_CurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                ' Colours only the risk cell, using the same scale as the computer summary sheet.
                SetRiskColorInCell(xlsxSDFile, int_SE_CurrentRow, int_SE_CurrentColumn + 1, int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
End Module
