' Builds the groups section of a SpreadsheetLight workbook from directory objects and group
' attributes: a summary sheet with one row per report, and eight detail sheets named G(1) to G(8).
' CreateGroupsExecutiveSummary loads the objects and the group list, counts groups by several
' criteria in one pass, then handles each report in turn: it writes the report's row on the
' strGroupES sheet, adds and fills the report's sheet, and selects the summary sheet again,
' because SpreadsheetLight writes to whichever sheet is current. Most detail sheets use the same
' block layout: a styled header row per group, user or risk level, then its data rows, which are
' folded into a collapsed outline group. At the end, the eight report records go to
' InsertGroupsTestResultInExecutiveSummary. It appends only those passing a count and minimum-risk
' filter to the executive summary sheet, moving the shared int_SE_CurrentRow cursor down as it
' goes.
Imports SpreadsheetLight

Module GroupsExecutiveSummary

    ''' <summary>
    ''' Module-level so the loaded objects stay available to every report loop in the method; each
    ''' call to CreateGroupsExecutiveSummary reassigns it, so a new call replaces the previous
    ''' call's data.
    ''' </summary>
    Dim lstADObjectInfo As List(Of ClassADObjectInfo)
    ''' <summary>
    ''' Serves as the For Each variable over lstADObjectInfo in the user count and in the Groups by
    ''' User loop; being module-level, it still refers to the last object iterated once a loop ends.
    ''' </summary>
    Dim clADObjectInfo As ClassADObjectInfo
    ''' <summary>
    ''' Group list shared by all reports. It is sorted by name first and re-sorted by descending
    ''' RiskLevel before the last two reports, so any report that depends on name order must be
    ''' written before that re-sort.
    ''' </summary>
    Dim lstDomainGroupsAttributes As List(Of ClassGroupAttributes)
    ''' <summary>
    ''' Loop variable reused by every For Each over lstDomainGroupsAttributes; each loop reassigns
    ''' it, so no value carries over between loops.
    ''' </summary>
    Dim clGroupAttributes As ClassGroupAttributes
    ''' <summary>
    ''' Loop variable for the members of the current group on the blocked member sheets; it is read
    ''' only inside those inner loops.
    ''' </summary>
    Dim clClassGroupMember As ClassGroupMember

    ''' <summary>
    ''' Writes the whole groups section into an already open workbook. A sheet named by
    ''' strExecutiveSummary is expected to exist, because it is selected near the end. The shared
    ''' int_SE_CurrentRow cursor should point at the last row used there, because the section
    ''' heading goes one row below it.
    ''' </summary>
    Public Sub CreateGroupsExecutiveSummary(ByVal xlsxSDFile As SLDocument)
        ' Despite its name, this counts user objects (schema class USER), not groups. Its value
        ' becomes the Number of Groups figure of the Groups by User report.
        Dim intUsersGroups As Integer = 0
        Dim intPrivilegedGroupMembers As Integer = 0
        Dim intUniversalSecurityGroupMembers As Integer = 0
        Dim intGroupsWithFSP As Integer = 0
        ' Row and column of the summary table header on the strGroupES sheet. The row grows by one
        ' per report, so with eight reports the report rows are 5 through 12 and column 1 holds
        ' each title.
        Dim intReportInitialRow As Integer = 4
        Dim intReportInitialColumn As Integer = 1
        ' Sequence number that becomes the sheet names G(1) to G(8) in the order the reports are
        ' created.
        Dim intReportNumber As Integer = 0
        ' Write cursor on the detail sheet being filled. Every detail sheet places its table
        ' header on row 4, so data starts on row 5 and the last data row is intWSCurrentRow - 1
        ' once a loop ends.
        Dim intWSCurrentRow As Integer = 4
        ' Groups with at least one direct member; together with intGroupsWithoutMembers it splits
        ' the group list in two.
        Dim intGroupsWithMembers As Integer = 0
        Dim intGroupsWithoutMembers As Integer = 0

        ' Block key of the row being written and key of the last block header. When they differ, a
        ' new header row is emitted. The key is the group name on most sheets, the user name on
        ' Groups by User, and level plus text on Groups by Risk Level.
        Dim strGroupMemberOf As String
        Dim strGroupMemberOfPrevious As String
        ' First and last data row of the open block, passed to GroupRows when the block closes.
        ' Zero means no block is open yet, which stops the first header of a sheet from trying to
        ' close a block that does not exist.
        Dim intWSInitialRow As Integer
        Dim intWSFinalRow As Integer
        ' Alternating band flag used only on the Groups Without Members sheet, where the style
        ' follows the match order instead of the absolute row number.
        Dim blnRowColor As Boolean = True
        ' Running value for the # column. It is reset per sheet but not per block, so numbering
        ' continues across all blocks of a sheet and block header rows take no number.
        Dim intMemberCount As Integer = 0

        Try

            ' The list created here is replaced at once by the list GetADObjectInfo returns.
            lstADObjectInfo = New List(Of ClassADObjectInfo)
            lstADObjectInfo = GetADObjectInfo()

            lstDomainGroupsAttributes = New List(Of ClassGroupAttributes)
            ' GetGroupProperties receives the object list loaded just above, so the object load
            ' must come first.
            lstDomainGroupsAttributes = GetGroupProperties(True, lstADObjectInfo)
            ' Name order fixes the row order and the block sequence on the first five detail
            ' sheets. String.CompareTo uses a culture-aware comparison.
            lstDomainGroupsAttributes.Sort(Function(x, y) x.Name.CompareTo(y.Name))
            ' With an empty group list nothing is added to the workbook: no summary sheet, no
            ' detail sheets and no executive summary rows. Only the final select and autofit after
            ' this block run.
            If lstDomainGroupsAttributes.Count > 0 Then
                Dim clClassGroupTests As New ClassGroupTests
                ' One pass over the groups computes the counters shown later in the Number of
                ' Groups column. Each group adds to either intGroupsWithMembers or
                ' intGroupsWithoutMembers, so the two always sum to the group count.
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    If clGroupAttributes.lstClassGroupMember.Count > 0 Then
                        intGroupsWithMembers += 1
                    Else
                        intGroupsWithoutMembers += 1
                    End If
                    ' Counts privileged groups that have at least one direct member, not the
                    ' members themselves. Empty privileged groups are left out, just as the
                    ' privileged sheet writes no rows for them.
                    If clGroupAttributes.IsPrivilegedGroup And clGroupAttributes.lstClassGroupMember.Count > 0 Then
                        intPrivilegedGroupMembers += 1
                    End If
                    ' The type test is an exact string comparison with GroupTypeDescription. The
                    ' same literal selects the groups on the universal sheet, so the two must
                    ' change together.
                    If clGroupAttributes.GroupTypeDescription = "Security - Universal" And clGroupAttributes.lstClassGroupMember.Count > 0 Then
                        intUniversalSecurityGroupMembers += 1
                    End If
                    ' Counts every flagged group, whether or not its member list is empty.
                    If clGroupAttributes.ContainsForeignSecurityPrincipals Then
                        intGroupsWithFSP += 1
                    End If
                Next

                ' Counts objects whose schema class is user in any letter case. For example, 120
                ' user objects and 15 computer objects give 120.
                For Each clADObjectInfo In lstADObjectInfo
                    If clADObjectInfo.SchemaClassName.ToUpper = "USER" Then
                        intUsersGroups += 1
                    End If
                Next

                ' In SpreadsheetLight, AddWorksheet makes the new sheet current, so the header and
                ' table cells below land on the group summary sheet. MoveWorksheet then places it
                ' at position 4 in the tab order.
                xlsxSDFile.AddWorksheet(strGroupES)
                xlsxSDFile.MoveWorksheet(strGroupES, 4)
                ' The header helper gets the summary sheet's name and the executive summary
                ' sheet's name. Row 0 is passed as the last argument, where detail sheets pass
                ' their summary row instead.
                InsertReportHeader_(xlsxSDFile, strGroupES, strExecutiveSummary, 1, 4, 2, 0)
                ' Four summary columns: report title with link, risk level, count, description.
                ' Every report row below fills the same four cells.
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, "Report")
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, "Number of Groups")
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, "Description")

                ' Header style covers only these four cells, columns 1 to 4.
                xlsxSDFile.SetCellStyle(intReportInitialRow, intReportInitialColumn, intReportInitialRow, intReportInitialColumn + 3, stHeaderTableCellStyle)
                ' Makes the summary sheet current again before its first report row is written.
                xlsxSDFile.SelectWorksheet(strGroupES)

                ' Steps from the table header to this report's own row. Every report repeats this
                ' step, so report n lands on row 4 + n.
                intReportInitialRow += 1
                intReportNumber += 1
                With clClassGroupTests.GroupsInAD
                    ' For the first report the count is simply the number of groups returned.
                    .NumberOfGroups = lstDomainGroupsAttributes.Count
                    .Report_Title = "Groups in AD"
                    .Risk_Level = 1
                    .Risk_Description = "Information of the existing groups in the Active Directory"
                    ' The sheet name doubles as the link target. Report number 1 gives G(1). Names
                    ' must stay unique within the workbook, which the increasing report number
                    ' ensures.
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.GroupsInAD.Report_Title)
                ' Called after the title is written into the same cell, so the cell keeps its text
                ' and carries the link to the detail sheet.
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.GroupsInAD.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsInAD.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.GroupsInAD.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.GroupsInAD.Risk_Description)
                ' Row parity picks the band style. With the header on row 4, the first report on
                ' row 5 is odd and gets stOddRowCellStyle, and the report on row 6 gets
                ' stEvenRowCellStyle.
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                ' Colours only the Risk Level cell, column 2, according to the report's level.
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsInAD.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.GroupsInAD.WS_Link)
                ' The newly added detail sheet is current, so every write down to the next
                ' SelectWorksheet goes to it. The column count, 10 here, matches the table columns
                ' written below, and the summary row number is passed along with the summary
                ' sheet's name.
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.GroupsInAD.Report_Title, strGroupES, 1, 10, 3, intReportInitialRow)

                intWSCurrentRow = 4
                ' The ten header columns must stay in step with the ten values written per group
                ' and with the 10 used by the style, AutoFit and Filter calls.
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "Primary")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "Privileged")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "# Members")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "# Member Of")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 8, "Descripton")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 9, "Changed")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 10, "Created")
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 10, stHeaderTableCellStyle)
                intWSCurrentRow += 1
                ' On this sheet the counter numbers groups, one row each.
                intMemberCount = 0

                ' One row per group in name order, with no blocks or outline groups. Primary and
                ' privileged flags become X or an empty cell.
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    intMemberCount += 1
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                    If clGroupAttributes.IsPrimaryGroup Then
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "X")
                    Else
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "")
                    End If
                    If clGroupAttributes.IsPrivilegedGroup Then
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "X")
                    Else
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "")
                    End If


                    xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clGroupAttributes.GroupTypeDescription)
                    ' Member and member-of counts are the sizes of the two lists, so a group
                    ' without members shows 0.
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 6, clGroupAttributes.lstClassGroupMember.Count)
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.lstClassGroupMemberOf.Count)
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.Description)
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 9, clGroupAttributes.WhenChanged)
                    xlsxSDFile.SetCellValue(intWSCurrentRow, 10, clGroupAttributes.WhenCreated)
                    ' Same parity banding as on the summary sheet: data row 5 is odd, row 6 even.
                    If intWSCurrentRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 10, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 10, stOddRowCellStyle)
                    End If
                    ' Applied after the band style so the X flags in columns 3 and 4 end up
                    ' centred.
                    xlsxSDFile.SetCellStyle(intWSCurrentRow, 3, intWSCurrentRow, 4, stHorizontalCenterAlignStyle)
                    intWSCurrentRow += 1
                Next

                ' Closing steps repeated for every detail sheet. Fit the column widths, freeze the
                ' top four rows so the header stays visible, filter from the header to the last
                ' written row, and return to the summary sheet. With no data rows, intWSCurrentRow
                ' - 1 is 4 and the filter covers only the header.
                xlsxSDFile.AutoFitColumn(1, 10)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 10)
                xlsxSDFile.SelectWorksheet(strGroupES)

                intReportInitialRow += 1
                intReportNumber += 1
                ' Here Number of Groups is the count of groups with at least one member, while the
                ' sheet has one row per membership.
                With clClassGroupTests.GroupMembers
                    .NumberOfGroups = intGroupsWithMembers
                    .Report_Title = "Group Members"
                    .Risk_Level = 1
                    .Risk_Description = "Information of the members of each group in the Active Directory"
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.GroupMembers.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.GroupMembers.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupMembers.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.GroupMembers.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.GroupMembers.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupMembers.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.GroupMembers.WS_Link)
                ' Eight-column member sheet, filled with the block layout described below.
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.GroupMembers.Report_Title, strGroupES, 1, 8, 3, intReportInitialRow)

                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "Privileged")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "Member Name")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "SamAccountName")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "Status")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 8, "Descripton")
                ' Header style spans the eight table columns, matching the later AutoFit and
                ' Filter ranges.
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 8, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                Dim strRiskLevel As String

                ' Block state starts empty for this sheet. The empty previous key makes the first
                ' member written open a new block.
                intWSInitialRow = 0
                intWSFinalRow = 0
                strGroupMemberOf = ""
                strGroupMemberOfPrevious = ""
                intMemberCount = 0
                ' Walks groups in name order and each group's members in list order. A member of
                ' the group whose block is open adds one row and moves the block end down.
                ' Otherwise the open block is closed, a header row for this group is written, and
                ' the member's row starts a new block.
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    ' Groups with no members write nothing, not even a header row.
                    If clGroupAttributes.lstClassGroupMember.Count > 0 Then
                        For Each clClassGroupMember In clGroupAttributes.lstClassGroupMember
                            strGroupMemberOf = clGroupAttributes.Name
                            ' Example: table header on row 4. Group A has three members, so its
                            ' block header is on row 5 and its members on rows 6 to 8. When group
                            ' B's first member arrives, rows 6 to 8 are grouped and collapsed, and
                            ' B's header goes on row 9.
                            If strGroupMemberOf = strGroupMemberOfPrevious Then
                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                If clGroupAttributes.IsPrivilegedGroup Then
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "X")
                                Else
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "")
                                End If
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, clClassGroupMember.GroupMemberType)
                                ' Member status maps Enabled to [E] and Disabled to [D]; any other
                                ' value, including empty, shows a dash.
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.Description)
                                ' Only the Privileged cell is centred; member rows on this sheet
                                ' get no band style.
                                xlsxSDFile.SetCellStyle(intWSCurrentRow, 3, intWSCurrentRow, 3, stHorizontalCenterAlignStyle)
                                ' Extends the open block down to this row so the later GroupRows
                                ' call covers it.
                                intWSFinalRow = intWSCurrentRow
                                intWSCurrentRow += 1
                            Else
                                ' Closes the previous block: its member rows are grouped, then
                                ' collapsed by passing the row just after them, which is the new
                                ' header row. The header stays visible while the members fold away
                                ' beneath the preceding header.
                                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                                End If

                                ' Block header row: group name in column 2 and the totals style
                                ' over all eight columns; the # column stays empty.
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 8, stTotalsRowCellStyle)
                                intWSCurrentRow += 1

                                ' First member of a new block, written in full; the block range
                                ' then starts and ends on this row.
                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                If clGroupAttributes.IsPrivilegedGroup Then
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "X")
                                Else
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "")
                                End If
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.Description)
                                xlsxSDFile.SetCellStyle(intWSCurrentRow, 3, intWSCurrentRow, 3, stHorizontalCenterAlignStyle)
                                intWSInitialRow = intWSCurrentRow
                                intWSFinalRow = intWSCurrentRow
                                ' The key is remembered only here, so the header is written once
                                ' for each run of members sharing it.
                                strGroupMemberOfPrevious = strGroupMemberOf
                                intWSCurrentRow += 1
                            End If

                        Next
                    End If
                Next
                ' No later key change closes the last block, so it is closed after the loop. If no
                ' member rows were written, both values are still 0 and nothing is grouped.
                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 8)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 8)
                xlsxSDFile.SelectWorksheet(strGroupES)

                intReportInitialRow += 1
                intReportNumber += 1
                With clClassGroupTests.GroupsByUser
                    ' This count is the number of user objects from the first pass, not a number
                    ' of groups.
                    .NumberOfGroups = intUsersGroups
                    .Report_Title = "Groups by User"
                    .Risk_Level = 1
                    .Risk_Description = "Information of the groups that each user is member"
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.GroupsByUser.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.GroupsByUser.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsByUser.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.GroupsByUser.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.GroupsByUser.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsByUser.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.GroupsByUser.WS_Link)
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.GroupsByUser.Report_Title, strGroupES, 1, 8, 3, intReportInitialRow)

                ' Eight columns: user details in 2 to 4, the group the user belongs to in 5 to 8.
                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "User")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "SamAccountName")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "Status")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Privileged")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 8, "Description")
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 8, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                intWSInitialRow = 0
                intWSFinalRow = 0
                strGroupMemberOf = ""
                strGroupMemberOfPrevious = ""
                intMemberCount = 0
                ' Pivots the membership data by user. For each user object in load order, every
                ' group (in name order) whose direct member list holds that user's distinguished
                ' name adds a row. The block key is the user's name, so each user gets one header
                ' row over their groups, and users in no group write nothing.
                For Each clADObjectInfo In lstADObjectInfo
                    If clADObjectInfo.SchemaClassName.ToUpper = "USER" Then
                        intUsersGroups += 1
                        For Each clGroupAttributes In lstDomainGroupsAttributes
                            ' Membership is an exact string match on DistinguishedName against the
                            ' group's direct members only. The work grows with users times groups
                            ' times members per group.
                            If clGroupAttributes.lstClassGroupMember.FindIndex(Function(F) F.DistinguishedName = clADObjectInfo.DistinguishedName) >= 0 Then
                                strGroupMemberOf = clADObjectInfo.Name
                                If strGroupMemberOf = strGroupMemberOfPrevious Then
                                    intMemberCount += 1
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clADObjectInfo.Name)
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clADObjectInfo.SamAccountName)
                                    ' The disabled flag is compared as a string: "0" shows [E];
                                    ' anything else, including empty, shows [D]. Unlike the member
                                    ' sheets, no dash is ever written.
                                    If clADObjectInfo.UAC_02_ACCOUNTDISABLE = "0" Then
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "[E]")
                                    Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "[D]")
                                    End If
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clGroupAttributes.Name)
                                    If clGroupAttributes.IsPrivilegedGroup Then
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "X")
                                    Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "")
                                    End If
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.GroupTypeDescription)
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.Description)
                                    ' On this sheet the Privileged flag sits in column 6, so that
                                    ' cell is the one centred.
                                    xlsxSDFile.SetCellStyle(intWSCurrentRow, 6, intWSCurrentRow, 6, stHorizontalCenterAlignStyle)
                                    intWSFinalRow = intWSCurrentRow
                                    intWSCurrentRow += 1
                                Else
                                    ' Closes the previous user's block the same way as on the
                                    ' member sheet: group its rows, then collapse via the new
                                    ' header row.
                                    If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                                        xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                                        xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                                    End If

                                    ' User block header: the user's name with the totals style
                                    ' over eight columns.
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clADObjectInfo.Name)
                                    xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 8, stTotalsRowCellStyle)
                                    intWSCurrentRow += 1

                                    intMemberCount += 1
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clADObjectInfo.Name)
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clADObjectInfo.SamAccountName)
                                    If clADObjectInfo.UAC_02_ACCOUNTDISABLE = "0" Then
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "[E]")
                                    Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "[D]")
                                    End If
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clGroupAttributes.Name)
                                    If clGroupAttributes.IsPrivilegedGroup Then
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "X")
                                    Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "")
                                    End If
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.GroupTypeDescription)
                                    xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.Description)
                                    xlsxSDFile.SetCellStyle(intWSCurrentRow, 6, intWSCurrentRow, 6, stHorizontalCenterAlignStyle)
                                    ' Starts the new user's block on this first group row.
                                    intWSInitialRow = intWSCurrentRow
                                    intWSFinalRow = intWSCurrentRow
                                    strGroupMemberOfPrevious = strGroupMemberOf
                                    intWSCurrentRow += 1
                                End If
                            End If
                        Next
                    End If
                Next
                ' Closes the final user block; zero values mean no user was a member of any group.
                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 8)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 8)
                xlsxSDFile.SelectWorksheet(strGroupES)

                intReportInitialRow += 1
                intReportNumber += 1
                ' Level 4 report. Its count is the number of privileged groups with at least one
                ' member, worked out in the first pass.
                With clClassGroupTests.PrivilegedGroupMembers
                    .NumberOfGroups = intPrivilegedGroupMembers
                    .Report_Title = "Privileged Group Members"
                    .Risk_Level = 4
                    .Risk_Description = "Privileged Group members have powerful permissions that allow them to perform nearly any action in Active Directory"
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.PrivilegedGroupMembers.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.PrivilegedGroupMembers.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.PrivilegedGroupMembers.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.PrivilegedGroupMembers.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.PrivilegedGroupMembers.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.PrivilegedGroupMembers.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.PrivilegedGroupMembers.WS_Link)
                ' Seven-column sheet with the block layout of Group Members, minus the Privileged
                ' column and the centring.
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.PrivilegedGroupMembers.Report_Title, strGroupES, 1, 7, 3, intReportInitialRow)

                ' The Universal and Foreign Security Principals sheets use this same seven-column
                ' layout and the same row-writing steps.
                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "Member Name")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "SamAccountName")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Status")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "Descripton")
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 7, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                intWSInitialRow = 0
                intWSFinalRow = 0
                strGroupMemberOf = ""
                strGroupMemberOfPrevious = ""
                intMemberCount = 0
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    ' Every privileged group is visited in name order; those with an empty member
                    ' list produce neither a header nor rows.
                    If clGroupAttributes.IsPrivilegedGroup Then
                        For Each clClassGroupMember In clGroupAttributes.lstClassGroupMember
                            strGroupMemberOf = clGroupAttributes.Name
                            If strGroupMemberOf = strGroupMemberOfPrevious Then
                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.Description)
                                intWSFinalRow = intWSCurrentRow
                                intWSCurrentRow += 1
                            Else
                                ' Closes the previous group's block before this group's header is
                                ' written below it.
                                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                                End If

                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 7, stTotalsRowCellStyle)
                                intWSCurrentRow += 1

                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.Description)
                                intWSInitialRow = intWSCurrentRow
                                intWSFinalRow = intWSCurrentRow
                                strGroupMemberOfPrevious = strGroupMemberOf
                                intWSCurrentRow += 1
                            End If

                        Next
                    End If
                Next
                ' Closes the last privileged group's block, if any rows were written.
                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 7)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 7)
                xlsxSDFile.SelectWorksheet(strGroupES)

                intReportInitialRow += 1
                intReportNumber += 1
                With clClassGroupTests.UniversalSecurityGroupMembers
                    ' Count of universal security groups that have members, from the first pass;
                    ' empty ones are left out here just as they write no rows below.
                    .NumberOfGroups = intUniversalSecurityGroupMembers
                    .Report_Title = "Universal Security Group Members"
                    .Risk_Level = 1
                    .Risk_Description = "Information of the members of Universal Groups"
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.UniversalSecurityGroupMembers.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.UniversalSecurityGroupMembers.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.UniversalSecurityGroupMembers.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.UniversalSecurityGroupMembers.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.UniversalSecurityGroupMembers.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.UniversalSecurityGroupMembers.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.UniversalSecurityGroupMembers.WS_Link)
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.UniversalSecurityGroupMembers.Report_Title, strGroupES, 1, 7, 3, intReportInitialRow)

                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "Member Name")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "SamAccountName")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Status")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "Descripton")
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 7, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                intWSInitialRow = 0
                intWSFinalRow = 0
                strGroupMemberOf = ""
                strGroupMemberOfPrevious = ""
                intMemberCount = 0
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    ' Same exact literal as in the counting pass; a group whose type text differs
                    ' in any character is skipped in both places.
                    If clGroupAttributes.GroupTypeDescription = "Security - Universal" Then
                        For Each clClassGroupMember In clGroupAttributes.lstClassGroupMember
                            strGroupMemberOf = clGroupAttributes.Name
                            If strGroupMemberOf = strGroupMemberOfPrevious Then
                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.Description)
                                intWSFinalRow = intWSCurrentRow
                                intWSCurrentRow += 1
                            Else
                                ' Closes the previous universal group's block before starting the
                                ' next.
                                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                                End If

                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 7, stTotalsRowCellStyle)
                                intWSCurrentRow += 1

                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.Description)
                                intWSInitialRow = intWSCurrentRow
                                intWSFinalRow = intWSCurrentRow
                                strGroupMemberOfPrevious = strGroupMemberOf
                                intWSCurrentRow += 1
                            End If
                        Next
                    End If
                Next
                ' Closes the last universal group's block, if any.
                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 7)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 7)
                xlsxSDFile.SelectWorksheet(strGroupES)

                intReportInitialRow += 1
                intReportNumber += 1
                With clClassGroupTests.GroupsWithoutMembers
                    ' Level 3 report. Its count comes from the first pass and equals the number of
                    ' rows written below, since both test for an empty member list.
                    .NumberOfGroups = intGroupsWithoutMembers
                    .Report_Title = "Groups Without Members"
                    .Risk_Level = 3
                    .Risk_Description = "Empty non-system groups are not necessary and should be considered to deletion"
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.GroupsWithoutMembers.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.GroupsWithoutMembers.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsWithoutMembers.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.GroupsWithoutMembers.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.GroupsWithoutMembers.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsWithoutMembers.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.GroupsWithoutMembers.WS_Link)
                ' Six-column sheet without member columns, since these groups have no direct
                ' members.
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.GroupsWithoutMembers.Report_Title, strGroupES, 1, 6, 3, intReportInitialRow)

                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "Primary")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "Privileged")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Descripton")

                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 6, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                ' Resets the alternation so the first data row takes the even style, unlike the
                ' parity rule on other sheets: row 5 gets stEvenRowCellStyle and row 6 the odd
                ' style.
                blnRowColor = True
                intMemberCount = 0
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    ' Only groups with an empty direct member list, one row each in name order,
                    ' with no blocks.
                    If clGroupAttributes.lstClassGroupMember.Count = 0 Then
                        intMemberCount += 1
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                        If clGroupAttributes.IsPrimaryGroup Then
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "X")
                        Else
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "")
                        End If
                        If clGroupAttributes.IsPrivilegedGroup Then
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "X")
                        Else
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "")
                        End If
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clGroupAttributes.GroupTypeDescription)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, clGroupAttributes.Description)
                        If blnRowColor Then
                            xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 6, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 6, stOddRowCellStyle)
                        End If
                        intWSCurrentRow += 1
                        ' Flips the band for the next written row only, so skipped groups do not
                        ' break the alternation.
                        blnRowColor = Not blnRowColor
                    End If
                Next

                xlsxSDFile.AutoFitColumn(1, 6)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 6)
                xlsxSDFile.SelectWorksheet(strGroupES)

                intReportInitialRow += 1
                intReportNumber += 1
                With clClassGroupTests.GroupsWithFSP
                    ' Count of flagged groups, including any flagged group with an empty member
                    ' list, which writes no rows below.
                    .NumberOfGroups = intGroupsWithFSP
                    .Report_Title = "Groups With Foreign Security Principals"
                    ' Level 5 report, the highest level used in this file.
                    .Risk_Level = 5
                    .Risk_Description = "Foreign Security Principals (FPS) represent identities of Active Directory objects of external forests or domains that have permissions to resources in this domain. It should be determined whether FPS permissions are actually needed."
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.GroupsWithFSP.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.GroupsWithFSP.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsWithFSP.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.GroupsWithFSP.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.GroupsWithFSP.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsWithFSP.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.GroupsWithFSP.WS_Link)
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.GroupsWithFSP.Report_Title, strGroupES, 1, 7, 3, intReportInitialRow)

                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, "Member Name")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "SamAccountName")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Status")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "Descripton")
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 7, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                intWSInitialRow = 0
                intWSFinalRow = 0
                strGroupMemberOf = ""
                strGroupMemberOfPrevious = ""
                intMemberCount = 0
                ' strRiskLevel is filled only in the risk-level loop further down.
                strRiskLevel = ""
                ' Re-sorts by RiskLevel descending (y compared with x) so this sheet lists groups
                ' from the highest level down. List.Sort is not stable, so groups with equal
                ' levels need not keep their name order. The list keeps this order for the rest of
                ' the method.
                lstDomainGroupsAttributes.Sort(Function(x, y) y.RiskLevel.CompareTo(x.RiskLevel))
                For Each clGroupAttributes In lstDomainGroupsAttributes

                    ' Lists every member of a flagged group, not only its foreign principals, in
                    ' blocks keyed by group name.
                    If clGroupAttributes.ContainsForeignSecurityPrincipals Then
                        For Each clClassGroupMember In clGroupAttributes.lstClassGroupMember
                            strGroupMemberOf = clGroupAttributes.Name
                            If strGroupMemberOf = strGroupMemberOfPrevious Then
                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.Description)
                                intWSFinalRow = intWSCurrentRow
                                intWSCurrentRow += 1
                            Else
                                ' Closes the previous flagged group's block before this group's
                                ' header.
                                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                                End If

                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 7, stTotalsRowCellStyle)
                                intWSCurrentRow += 1

                                intMemberCount += 1
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 3, clClassGroupMember.Name)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clClassGroupMember.SamAccountName)
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, clClassGroupMember.GroupMemberType)
                                Select Case clClassGroupMember.GroupMemberStatus
                                    Case "Enabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[E]")
                                    Case "Disabled"
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "[D]")
                                    Case Else
                                        xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "-")
                                End Select
                                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.Description)
                                intWSInitialRow = intWSCurrentRow
                                intWSFinalRow = intWSCurrentRow
                                strGroupMemberOfPrevious = strGroupMemberOf
                                intWSCurrentRow += 1
                            End If

                        Next
                    End If
                Next

                ' Closes the last flagged group's block, if any.
                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 7)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 7)
                xlsxSDFile.SelectWorksheet(strGroupES)


                intReportInitialRow += 1
                intReportNumber += 1
                With clClassGroupTests.GroupsByRiskLevel
                    ' Count is the full group list, since every group gets a row on this sheet;
                    ' the report itself carries level 0.
                    .NumberOfGroups = lstDomainGroupsAttributes.Count
                    .Report_Title = "Groups by Risk Level"
                    .Risk_Level = 0
                    .Risk_Description = "Information of Active Directory Groups by Risk Level."
                    .WS_Link = "G(" & intReportNumber.ToString & ")"
                End With
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn, clClassGroupTests.GroupsByRiskLevel.Report_Title)
                InsertLinkToReportSumary(xlsxSDFile, clClassGroupTests.GroupsByRiskLevel.WS_Link, intReportInitialRow, intReportInitialColumn)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsByRiskLevel.Risk_Level)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 2, clClassGroupTests.GroupsByRiskLevel.NumberOfGroups)
                xlsxSDFile.SetCellValue(intReportInitialRow, intReportInitialColumn + 3, clClassGroupTests.GroupsByRiskLevel.Risk_Description)
                If intReportInitialRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intReportInitialRow, 1, intReportInitialRow, intReportInitialColumn + 3, stOddRowCellStyle)
                End If
                ' Level 0 is what gets passed to the colour helper for this summary cell.
                SetRiskColorInCell(xlsxSDFile, intReportInitialRow, intReportInitialColumn + 1, intReportInitialRow, intReportInitialColumn + 1, clClassGroupTests.GroupsByRiskLevel.Risk_Level)

                ' Write the report results in the worksheet
                xlsxSDFile.AddWorksheet(clClassGroupTests.GroupsByRiskLevel.WS_Link)
                ' Ten table columns, with 4 in the following argument where the other detail
                ' sheets pass 3.
                InsertReportHeader_(xlsxSDFile, clClassGroupTests.GroupsByRiskLevel.Report_Title, strGroupES, 1, 10, 4, intReportInitialRow)

                ' Columns 2 and 3 hold the level and its text, which shifts the group data to
                ' columns 4 to 10.
                intWSCurrentRow = 4
                xlsxSDFile.SetCellValue(intWSCurrentRow, 1, "#")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 2, "Risk Level")
                ' Merges the Risk Level header across columns 2 and 3, matching the level number
                ' and level text written in those columns on each row.
                xlsxSDFile.MergeWorksheetCells(intWSCurrentRow, 2, intWSCurrentRow, 3)
                xlsxSDFile.SetCellValue(intWSCurrentRow, 4, "Group")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "Primary")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "Privileged")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 7, "Type")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 8, "# Members")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 9, "# Member Of")
                xlsxSDFile.SetCellValue(intWSCurrentRow, 10, "Descripton")
                xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 10, stHeaderTableCellStyle)
                intWSCurrentRow += 1

                intWSInitialRow = 0
                intWSFinalRow = 0
                strGroupMemberOf = ""
                strGroupMemberOfPrevious = ""
                intMemberCount = 0
                ' Descending RiskLevel again, so all groups of one level are adjacent. The block
                ' logic depends on that: a level appearing in two separate runs would get two
                ' headers.
                lstDomainGroupsAttributes.Sort(Function(x, y) y.RiskLevel.CompareTo(x.RiskLevel))
                For Each clGroupAttributes In lstDomainGroupsAttributes
                    ' Maps levels 5 down to 1 to fixed texts; a level outside 1 to 5 sets no text
                    ' in this Select.
                    Select Case clGroupAttributes.RiskLevel
                        Case 5
                            strRiskLevel = "The Group Has Foreign Security Principals"
                        Case 4
                            strRiskLevel = "The Group Has Priviledeged Rights"
                        Case 3
                            strRiskLevel = "The Group Does Not Contain Members"
                        Case 2
                            strRiskLevel = "The Group is Integrates Other Group(s)"
                        Case 1
                            strRiskLevel = "The Group Has a Reduced Risk"
                    End Select

                    ' Block key joins level and text, for example "4-The Group Has Priviledeged
                    ' Rights", giving one block per level.
                    strGroupMemberOf = clGroupAttributes.RiskLevel.ToString & "-" & strRiskLevel
                    If strGroupMemberOf = strGroupMemberOfPrevious Then
                        ' Continuation row of an open level block: full group details plus its
                        ' level and text.
                        intMemberCount += 1
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.RiskLevel)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 3, strRiskLevel)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clGroupAttributes.Name)
                        If clGroupAttributes.IsPrimaryGroup Then
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "X")
                        Else
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "")
                        End If
                        If clGroupAttributes.IsPrivilegedGroup Then
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "X")
                        Else
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "")
                        End If
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.GroupTypeDescription)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.lstClassGroupMember.Count)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 9, clGroupAttributes.lstClassGroupMemberOf.Count)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 10, clGroupAttributes.Description)
                        ' Colours both level cells of the row by the group's own level, so every
                        ' row shows its risk colour even when the block is collapsed open.
                        SetRiskColorInCell(xlsxSDFile, intWSCurrentRow, 2, intWSCurrentRow, 3, clGroupAttributes.RiskLevel)
                        intWSFinalRow = intWSCurrentRow
                        intWSCurrentRow += 1
                    Else
                        ' Closes the previous level's block, grouping and collapsing its group
                        ' rows under that level's header.
                        If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                            xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                            xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                        End If

                        ' Level header row: level and text, the totals style over all ten columns,
                        ' then the risk colour applied to columns 2 and 3 after the style.
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.RiskLevel)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 3, strRiskLevel)
                        xlsxSDFile.SetCellStyle(intWSCurrentRow, 1, intWSCurrentRow, 10, stTotalsRowCellStyle)
                        SetRiskColorInCell(xlsxSDFile, intWSCurrentRow, 2, intWSCurrentRow, 3, clGroupAttributes.RiskLevel)
                        intWSCurrentRow += 1

                        ' First group of a new level, written in full; the block starts and ends
                        ' here until more groups of that level follow.
                        intMemberCount += 1
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 1, intMemberCount)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 2, clGroupAttributes.RiskLevel)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 3, strRiskLevel)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 4, clGroupAttributes.Name)
                        If clGroupAttributes.IsPrimaryGroup Then
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "X")
                        Else
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 5, "")
                        End If
                        If clGroupAttributes.IsPrivilegedGroup Then
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "X")
                        Else
                            xlsxSDFile.SetCellValue(intWSCurrentRow, 6, "")
                        End If
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 7, clGroupAttributes.GroupTypeDescription)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 8, clGroupAttributes.lstClassGroupMember.Count)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 9, clGroupAttributes.lstClassGroupMemberOf.Count)
                        xlsxSDFile.SetCellValue(intWSCurrentRow, 10, clGroupAttributes.Description)
                        SetRiskColorInCell(xlsxSDFile, intWSCurrentRow, 2, intWSCurrentRow, 3, clGroupAttributes.RiskLevel)
                        intWSInitialRow = intWSCurrentRow
                        intWSFinalRow = intWSCurrentRow
                        strGroupMemberOfPrevious = strGroupMemberOf
                        intWSCurrentRow += 1
                    End If

                Next
                ' Closes the final level's block; with an empty list this is skipped, but the list
                ' is never empty inside this branch.
                If intWSInitialRow > 0 And intWSFinalRow > 0 Then
                    xlsxSDFile.GroupRows(intWSInitialRow, intWSFinalRow)
                    xlsxSDFile.CollapseRows(intWSFinalRow + 1)
                End If

                xlsxSDFile.AutoFitColumn(1, 10)
                xlsxSDFile.FreezePanes(4, 0)
                xlsxSDFile.Filter(4, 1, intWSCurrentRow - 1, 10)
                xlsxSDFile.SelectWorksheet(strGroupES)

                ' Back on the summary sheet: fit its four table columns and freeze its top four
                ' rows.
                xlsxSDFile.AutoFitColumn(1, 4)
                xlsxSDFile.FreezePanes(4, 0)

                ' Marks where this section starts in the executive summary, using the int_SE_
                ' cursor shared with the rest of the program.
                int_SE_InitialRow = int_SE_CurrentRow
                int_SE_CurrentRow = int_SE_InitialRow
                int_SE_InitialColumn = int_SE_CurrentColumn
                int_SE_CurrentColumn = int_SE_InitialColumn

                ' Switches to the executive summary and writes the section heading one row below
                ' the last used row.
                xlsxSDFile.SelectWorksheet(strExecutiveSummary)
                int_SE_CurrentRow += 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strGroupES)
                ' Links the heading to cell A4 of the group summary sheet, where its report table
                ' header sits. The sheet name is wrapped in quotes so names containing spaces
                ' still resolve.
                xlsxSDFile.InsertHyperlink(int_SE_CurrentRow, int_SE_CurrentColumn, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strGroupES & "'!A4")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, "Description")
                ' Heading style spans the three executive summary columns: title, risk level,
                ' description.
                xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stHeaderRowCellStyle)

                ' The eight reports are offered in creation order. The helper decides which appear
                ' and appends each accepted one directly below the last row used.
                With clClassGroupTests.GroupsInAD
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.GroupMembers
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.GroupsByUser
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.PrivilegedGroupMembers
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.UniversalSecurityGroupMembers
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.GroupsWithoutMembers
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.GroupsWithFSP
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
                With clClassGroupTests.GroupsByRiskLevel
                    InsertGroupsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfGroups, .Risk_Level, .Risk_Description, .WS_Link)
                End With
            End If
            ' Runs whether or not any groups were found: it selects the executive summary and fits
            ' its first six columns.
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)
            xlsxSDFile.AutoFitColumn(1, 6)

            ' Leaves before the handler. An exception thrown anywhere above lands in the Catch,
            ' where it is logged with this method's name, and the workbook keeps whatever was
            ' written up to that point.
            Exit Sub
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one report row to the executive summary when the report found something and meets
    ''' the minimum risk. Example: with IntMinimumRiskLevelToPresentInReport at 3, Privileged Group
    ''' Members at level 4 with two groups is written, and Groups in AD at level 1 is not. Groups
    ''' With Foreign Security Principals with zero groups is skipped despite level 5. Groups by Risk
    ''' Level carries level 0, so it appears only if the minimum is 0 or lower.
    ''' </summary>
    Public Sub InsertGroupsTestResultInExecutiveSummary(ByVal xlsxSDFile As SLDocument,
                                                         ByVal strReportTitle As String, ByVal intNumberOfGroups As Integer,
                                                         ByVal intTestResultRisk As Integer, ByVal strtestRiskDescription As String,
                                                         ByVal strReportLink As String)

        Try
            ' Both conditions are evaluated, since And does not short-circuit. The cursor moves
            ' only for accepted reports, so skipped reports leave no empty rows.
            If intNumberOfGroups > 0 And intTestResultRisk >= IntMinimumRiskLevelToPresentInReport Then
                int_SE_CurrentRow += 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strReportTitle)
                ' The title cell carries the link to the report's detail sheet, as on the group
                ' summary sheet.
                InsertLinkToReportSumary(xlsxSDFile, strReportLink, int_SE_CurrentRow, int_SE_CurrentColumn)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, strtestRiskDescription)
                ' Banding follows the absolute row number of the shared cursor, so which style a
                ' report gets depends on where earlier sections of the executive summary ended.
                If int_SE_CurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                ' Colours only the Risk Level cell, one column right of the title.
                SetRiskColorInCell(xlsxSDFile, int_SE_CurrentRow, int_SE_CurrentColumn + 1, int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller goes on with the next report. If
            ' the failure came after the cursor moved, that row stays partly written.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub


End Module
