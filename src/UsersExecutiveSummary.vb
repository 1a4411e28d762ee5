' Builds the Users sheet of a SpreadsheetLight workbook, with one row per user-account check
' holding a label, a risk level, an account count and a risk description, and then repeats those
' results on the Executive Summary sheet. The user attribute list is loaded once, and each
' statistic is derived from it through the Get…Information helpers. For categories with a non-zero
' count, an Insert…StatInCell helper is called, and InsertLinkToReportSumary adds a running label
' U(1), U(2), and so on. That label is stored back in the result object for the summary rows
' written last. Shared state is the workbook, the module style objects, the sheet-name variables
' and the int_SE_* counters.
Imports SpreadsheetLight

Partial Module UsersExecutiveSummary

    ''' <summary>
    ''' Risk levels as SetRiskColorInCell colours them.
    ''' </summary>
    Public Enum enumRisk
        ''' <summary>
        ''' Values run from 1 to 5 in rising order, so a larger number means a higher risk. The
        ''' Locked Accounts thresholds below choose one of these five members. The chosen value is
        ''' written into the Risk Level column and passed to SetRiskColorInCell.
        ''' </summary>
        VeryLow = 1
        Low = 2
        Medium = 3
        High = 4
        VeryHigh = 5
    End Enum

    ''' <summary>
    ''' Sheet positions: Executive Summary 1, Forest 2, Users 3, Groups 4, Computers 5,
    ''' Organizational Units 6 and Exchange Devices 7.
    ''' </summary>
    Public Enum enumWorksheetArrangement
        ''' <summary>
        ''' This is the only member. Its value is the position given to MoveWorksheet for the Users
        ''' sheet, so changing it moves that sheet to another place among the workbook's tabs.
        ''' </summary>
        UserExecutiveSummary = 3
    End Enum

    ''' <summary>
    ''' The first column of the report title, as the other sheets' headers use.
    ''' </summary>
    Public Enum enumTextReportTitleRow
        ''' <summary>
        ''' This is the only member. It is passed as the fourth argument of InsertReportHeader_ when
        ''' the Users sheet header is written.
        ''' </summary>
        UserExecutiveSummary = 1
    End Enum

    ''' <summary>
    ''' Writes the whole Users sheet, then appends a users block to the Executive Summary sheet. The
    ''' sheet named strUserES is created when absent, moved into place and filled from row 4 down.
    ''' Every category row is written even when its count is zero, but only non-zero categories get
    ''' a detail call and a U(n) link. The Executive Summary sheet is reached by selecting
    ''' strExecutiveSummary and is not created here. Any exception ends the work at the Catch and is
    ''' logged, leaving in the workbook whatever was already written.
    ''' </summary>
    Public Sub CreateUsersExecutiveSummary(ByVal xlsxSDFile As SLDocument)
        ' Running number of linked categories. It grows only when a category has accounts, or for
        ' the by-year failed-logon row when there is year data, so labels stay consecutive across
        ' skipped rows. With zero locked accounts, User Accounts gets U(1) and the next non-empty
        ' category gets U(2).
        Dim lngExecutiveSummaryCount As Integer = 0
        ' Sheet row of the category being written. Each category adds 1 before it writes, so after
        ' each block this holds the row just filled, and the next block starts one below it.
        Dim lngCurrentRow As Integer = 0
        ' Column of the Report label. The other three cells are addressed as offsets +1 to +3 from
        ' it, so while this stays 1 the table spans columns 1 to 4, matching the AutoFitColumn and
        ' header-style ranges.
        Dim lngIntCurrCol As Integer = 0
        ' Label of the current category. The same text goes to the detail helper and into column 1
        ' of its row, so both places show identical wording for one category.
        Dim strValue As String = ""
        ' These first instances are replaced by the results of GetUserAttributes and
        ' GetUserAccountsTestResults inside the Try block before either is read.
        Dim lstUserAttributes As New List(Of ClassUserAttributes)
        Dim clsUserAccountsTestResults As New ClassUserAccountsTestResults

        ' Everything, including sheet creation, runs inside this one Try. A failure at any row
        ' ends the method at the Catch, and no later Users rows or executive-summary lines are
        ' written.
        Try
            'Verify is the worksheet exist
            If Not xlsxSDFile.SelectWorksheet(strUserES) Then
                ' SelectWorksheet returns False when no sheet of this name exists. So the sheet is
                ' added only when missing, and an existing one is reused as it stands, with only
                ' the cells written below being replaced.
                xlsxSDFile.AddWorksheet(strUserES)
            End If
            ' Runs whether the sheet was just added or already present, so the Users sheet ends at
            ' the position given by enumWorksheetArrangement.UserExecutiveSummary on every call.
            xlsxSDFile.MoveWorksheet(strUserES, enumWorksheetArrangement.UserExecutiveSummary)
            ' This attribute list is the single source for the per-category statistics. It is
            ' passed to GetUserAccountsTestResults, to every Get…Information helper below except
            ' GetFailedLogOnInformation, and to the detail helpers that accept it.
            lstUserAttributes = GetUserAttributes()
            ' The returned object carries a count, a risk, a risk description and a report-link
            ' field for each fixed category. This method reads those fields for the rows, assigns
            ' the Locked Accounts risk itself, and fills in the report links as categories are
            ' linked.
            clsUserAccountsTestResults = GetUserAccountsTestResults(lstUserAttributes)

            ' Row 4 holds the column titles. Data therefore starts at row 5, because each category
            ' adds 1 before writing. The FreezePanes(4, 0) call near the end keeps rows 1 to 4 in
            ' view while the table scrolls.
            lngCurrentRow = 4
            lngIntCurrCol = 1

            'Insert Header
            Call InsertReportHeader_(xlsxSDFile, strUserES, strExecutiveSummary, enumTextReportTitleRow.UserExecutiveSummary, lngIntCurrCol + 3, 2, 0)

            'Insert the row names and column names
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, "Report")
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, "Risk Level")
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, "Number of Accounts")
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, "Description")
            ' One call styles all four title cells, from column 1 to column 4, so the header
            ' styling follows the same range as the data rows.
            xlsxSDFile.SetCellStyle(lngCurrentRow, lngIntCurrCol, lngCurrentRow, lngIntCurrCol + 3, stHeaderTableCellStyle)

            ' Fixed categories start here, and each block follows the same order. It advances the
            ' row, calls the detail helper and adds a link when the count is above zero, then
            ' re-selects the Users sheet. It then writes the four cells, applies the row band and
            ' colours the risk cell. User Accounts lands on row 5.
            strValue = "User Accounts"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.UserAccounts > 0 Then
                lngExecutiveSummaryCount += 1
                ' Called only when the category has accounts, and before this row's cells are
                ' written. It receives the workbook, the attribute list, the results object, the
                ' label, the running number and this row.
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                ' SpreadsheetLight writes to the currently selected sheet, and the helper just
                ' called may leave another sheet selected. Re-selecting the Users sheet makes sure
                ' the link goes onto this sheet.
                xlsxSDFile.SelectWorksheet(strUserES)
                ' The link text is "U(" plus the running number plus ")", so the third linked
                ' category reads U(3). It targets column 1 of this row, the same cell that
                ' receives the label just below.
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                ' The same label is kept in the result object so the executive-summary line
                ' written at the end can show it. For a category with no accounts, this method
                ' never assigns the property.
                clsUserAccountsTestResults.UserAccounts_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            ' These cell writes sit outside the If, so a zero-count category still gets a full row
            ' showing count 0, its risk and its description.
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.UserAccounts_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.UserAccounts)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.UserAccounts_RiskDescription)
            ' Banding follows the absolute row number. Row 5 is odd and gets stOddRowCellStyle,
            ' while row 6 is even and gets stEvenRowCellStyle. Adding or removing a category
            ' therefore swaps the band of every row below it.
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            ' The risk colour is applied after the band style and only to the single cell in
            ' column 2 of this row, so the band style set just before does not cover it.
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.UserAccounts_Risk)

            ' Locked Accounts takes row 6. It is the only fixed category whose risk level is
            ' decided in this method rather than taken from the results object.
            strValue = "Locked Accounts"
            lngCurrentRow += 1
            ' The risk is assigned here, before the row is written, from fixed thresholds on the
            ' count. Examples: 0 gives VeryLow, 4 gives Low, 5 gives Medium, 19 gives High and 20
            ' gives VeryHigh. A negative count also falls into VeryLow, because it is below 1.
            If clsUserAccountsTestResults.LockedUserAccounts_Enabled < 1 Then
                clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk = enumRisk.VeryLow
            ElseIf clsUserAccountsTestResults.LockedUserAccounts_Enabled < 5 Then
                clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk = enumRisk.Low
            ElseIf clsUserAccountsTestResults.LockedUserAccounts_Enabled < 10 Then
                clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk = enumRisk.Medium
            ElseIf clsUserAccountsTestResults.LockedUserAccounts_Enabled < 20 Then
                clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk = enumRisk.High
            ElseIf clsUserAccountsTestResults.LockedUserAccounts_Enabled >= 20 Then
                clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk = enumRisk.VeryHigh
            End If
            ' The link test uses "above zero" while VeryLow uses "below 1". For whole counts these
            ' meet at the same boundary, so a count of 0 gives VeryLow with no link, and 1 gives
            ' Low with a link.
            If clsUserAccountsTestResults.LockedUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.LockedUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            ' The computed risk appears in the cell and also drives SetRiskColorInCell further
            ' down, so the number and the colour always come from the same threshold result.
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.LockedUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.LockedUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk)

            ' UnLocked Accounts takes row 7. From here on, each risk and description is read
            ' unchanged from the results object. No thresholds are computed in this method for
            ' these categories.
            strValue = "UnLocked Accounts"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.UnLockedUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_Risk)

            ' Normal Accounts takes row 8, an even band. Its link number depends on how many
            ' earlier categories were linked. If User Accounts and UnLocked Accounts had accounts
            ' but none were locked, this row becomes U(3).
            strValue = "Normal Accounts"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.NormalUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.NormalUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.NormalUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.NormalUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.NormalUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.NormalUserAccounts_Enabled_Risk)

            ' Abnormal Accounts takes row 9, an odd band. Its count is a separate field from the
            ' normal count and is tested on its own, so either row can carry a link without the
            ' other.
            strValue = "Abnormal Accounts"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.AbNormalUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_Risk)

            ' Members of Protected Groups takes row 10. Across the fixed categories,
            ' InsertStatInCell gets the same attribute list and results object each time. Only the
            ' label, the running number and the row differ from one call to the next.
            strValue = "Members of Protected Groups"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_Risk)

            ' Moved From Another Domain takes row 11. With every earlier category non-empty, it
            ' would carry U(7).
            strValue = "Moved From Another Domain"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_Risk)

            ' With MailBox takes row 12. Its count, risk, description and link come from the
            ' WithEmailAddressUserAccounts_Enabled group of fields, although the label reads
            ' MailBox.
            strValue = "With MailBox"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_Risk)

            ' With Photo in AD takes row 13. The Executive Summary line for it is written with its
            ' own label text rather than this variable, so the two places are spelled separately.
            strValue = "With Photo in AD"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_Risk)

            ' With Public Keys takes row 14, an even band. The count shown is the
            ' WithPublicKeysUserAccounts_Enabled field as returned by GetUserAccountsTestResults.
            strValue = "With Public Keys"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_Risk)

            ' With Home Page takes row 15. Like the other fixed rows, it is written in full even
            ' when no account matches, showing a count of 0.
            strValue = "With Home Page"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_Risk)

            ' Manage Other AD Objects takes row 16. Its link number only counts linked categories,
            ' so with three empty categories above it, it would read U(9) instead of U(12).
            strValue = "Manage Other AD Objects"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_Risk)

            ' Domain-to-Domain Trust takes row 17. The label is hyphenated here and in its
            ' Executive Summary line, so both sheets show the same text.
            strValue = "Domain-to-Domain Trust"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_Risk)

            ' Trusted For Kerberos Delegation takes row 18. With all previous categories
            ' non-empty, it would carry U(14).
            strValue = "Trusted For Kerberos Delegation"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_Risk)

            ' Cannot Be Delegated takes row 19. Its values come from the
            ' CantBeDelegatedUserAccounts_Enabled group of fields on the results object.
            strValue = "Cannot Be Delegated"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_Risk)

            ' Trusted For Delegation By a Service takes row 20, an even band. The same label text
            ' is used again in its Executive Summary line.
            strValue = "Trusted For Delegation By a Service"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_Risk)

            ' Requires SmartCard to LogOn takes row 21. Only the count decides whether the detail
            ' helper is called and a link added; the risk level plays no part in that choice.
            strValue = "Requires SmartCard to LogOn"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_Risk)

            ' Kerberos Pre-Authentication Disabled takes row 22. Its Executive Summary line passes
            ' its own label text rather than reusing this variable.
            strValue = "Kerberos Pre-Authentication Disabled"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_Risk)

            ' Allowed to Dial In takes row 23. It and the next row read separate count fields, and
            ' each gets its own link decision.
            strValue = "Allowed to Dial In"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_Risk)

            ' Not Allowed to Dial In takes row 24, an even band. Its link decision does not depend
            ' on the Allowed to Dial In count on the row above.
            strValue = "Not Allowed to Dial In"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_Risk)

            ' Password Not Required takes row 25. The risk and description shown are those
            ' supplied in the results object for this field group.
            strValue = "Password Not Required"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_Risk)

            ' User Cannot Change Password takes row 26. Its values come from the
            ' UserCanNotChangePasswordUserAccounts_Enabled group of fields.
            strValue = "User Cannot Change Password"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_Risk)

            ' Password Encrypted in Reversible Form takes row 27 and is the last fixed category.
            ' Rows produced by lists start at row 28.
            strValue = "Password Encrypted in Reversible Form"
            lngCurrentRow += 1
            If clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled > 0 Then
                lngExecutiveSummaryCount += 1
                Call InsertStatInCell(xlsxSDFile, lstUserAttributes, clsUserAccountsTestResults, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
            End If

            'Insert Risk Collor in Cell
            xlsxSDFile.SelectWorksheet(strUserES)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_Risk)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled)
            xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_RiskDescription)
            If lngCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
            End If
            Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_Risk)

            'SAM Account Types
            Dim lstSamAccounType As List(Of ClassSamAccounType)
            Dim clsSamAccounType As ClassSamAccounType

            lstSamAccounType = New List(Of ClassSamAccounType)
            ' The New List on the line above is replaced at once by the helper's result. The loop
            ' then writes one row per entry, in list order, starting at row 28. An empty list adds
            ' no rows and leaves the counters unchanged.
            lstSamAccounType = GetSamAccounTypeInformation(lstUserAttributes)
            ' Each entry supplies its own description as the row label. Only entries with accounts
            ' go to InsertSamAccountTypeStatInCell, which receives the single entry rather than
            ' the attribute list and results object.
            For Each clsSamAccounType In lstSamAccounType
                lngCurrentRow += 1
                strValue = clsSamAccounType.AccountType_Description
                If clsSamAccounType.AccountType_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertSamAccountTypeStatInCell(xlsxSDFile, clsSamAccounType, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    ' Stored on the entry itself, so the later executive-summary loop over this
                    ' same list can show the label. The list must not be rebuilt between here and
                    ' that loop, or the labels would be lost.
                    clsSamAccounType.AccountType_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsSamAccounType.AccountType_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsSamAccounType.AccountType_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsSamAccounType.AccountType_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                ' Colours only the risk cell of this entry's row, using the risk carried by the
                ' entry.
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsSamAccounType.AccountType_Enabled_Risk)
            Next

            'User Account Expiration Account Types
            Dim lstUserAccountExpiration As List(Of ClassUserAccountExpiration)
            Dim clsUserAccountExpiration As ClassUserAccountExpiration

            lstUserAccountExpiration = New List(Of ClassUserAccountExpiration)
            ' Expiration entries follow the SAM account-type rows directly. Each entry adds
            ' exactly one row, whatever its count.
            lstUserAccountExpiration = GetUserAccountExpirationInformation(lstUserAttributes)
            For Each clsUserAccountExpiration In lstUserAccountExpiration
                lngCurrentRow += 1
                strValue = clsUserAccountExpiration.UserAccountExpiration_Description
                If clsUserAccountExpiration.UserAccountExpiration_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    ' The detail helper gets this entry, its description, the running number and
                    ' the row. The Users sheet is re-selected right after for the same reason as
                    ' for the fixed categories.
                    Call InsertUserAccountExpirationStatInCell(xlsxSDFile, clsUserAccountExpiration, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountExpiration.UserAccountExpiration_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountExpiration.UserAccountExpiration_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountExpiration.UserAccountExpiration_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountExpiration.UserAccountExpiration_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountExpiration.UserAccountExpiration_Enabled_Risk)
            Next

            'User Account LastLogOn
            Dim lstUserAccountLastLogOn As List(Of ClassUserAccountLastLogOn)
            Dim clsUserAccountLastLogOn As ClassUserAccountLastLogOn

            lstUserAccountLastLogOn = New List(Of ClassUserAccountLastLogOn)
            ' Last-logon entries come next, one row each in list order. Each linked entry takes
            ' the next U(n) number after the last linked expiration entry.
            lstUserAccountLastLogOn = GetUserAccountLastLogOnInformation(lstUserAttributes)
            For Each clsUserAccountLastLogOn In lstUserAccountLastLogOn
                lngCurrentRow += 1
                strValue = clsUserAccountLastLogOn.UserAccountLastLogOn_Description
                If clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountLastLogOnStatInCell(xlsxSDFile, clsUserAccountLastLogOn, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_Risk)
            Next

            'User Account LogOnHours
            Dim lstUserAccountLogOnHours As List(Of ClassUserAccountLogOnHours)
            Dim clsUserAccountLogOnHours As ClassUserAccountLogOnHours

            lstUserAccountLogOnHours = New List(Of ClassUserAccountLogOnHours)
            ' Logon-hours entries follow, with the same per-entry pattern. The row number keeps
            ' rising from the previous section, so the banding continues without a break.
            lstUserAccountLogOnHours = GetUserAccountLogOnHoursInformation(lstUserAttributes)
            For Each clsUserAccountLogOnHours In lstUserAccountLogOnHours
                lngCurrentRow += 1
                strValue = clsUserAccountLogOnHours.UserAccountLogOnHours_Description
                If clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountLogOnHoursStatInCell(xlsxSDFile, clsUserAccountLogOnHours, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_Risk)
            Next

            'User Account PasswordExpires
            Dim lstUserAccountPasswordExpires As List(Of ClassUserAccountPasswordExpires)
            Dim clsUserAccountPasswordExpires As ClassUserAccountPasswordExpires

            lstUserAccountPasswordExpires = New List(Of ClassUserAccountPasswordExpires)
            ' Fetched once, then walked in five filtered passes below. The passes, not the list
            ' order, decide where password-expiry rows appear. An entry is written once for each
            ' pass whose filter it meets, and an entry that meets none gets no row.
            lstUserAccountPasswordExpires = GetUserAccountPasswordExpiresInformation(lstUserAttributes)
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                ' First pass: entries whose password expires, whose expiration date is set and
                ' whose Period is empty. And evaluates all three comparisons, not stopping at the
                ' first False.
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Period = "" Then
                    lngCurrentRow += 1
                    strValue = clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description
                    If clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled > 0 Then
                        lngExecutiveSummaryCount += 1
                        Call InsertUserAccountPasswordExpiresStatInCell(xlsxSDFile, clsUserAccountPasswordExpires, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                        xlsxSDFile.SelectWorksheet(strUserES)
                        Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                        clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                    End If

                    'Insert Risk Collor in Cell
                    xlsxSDFile.SelectWorksheet(strUserES)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription)
                    If lngCurrentRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                    End If
                    Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                ' Second pass: entries whose password expires, with an empty Period, but with no
                ' expiration date set.
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = False And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Period = "" Then
                    lngCurrentRow += 1
                    strValue = clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description
                    If clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled > 0 Then
                        lngExecutiveSummaryCount += 1
                        Call InsertUserAccountPasswordExpiresStatInCell(xlsxSDFile, clsUserAccountPasswordExpires, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                        xlsxSDFile.SelectWorksheet(strUserES)
                        Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                        clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                    End If

                    'Insert Risk Collor in Cell
                    xlsxSDFile.SelectWorksheet(strUserES)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription)
                    If lngCurrentRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                    End If
                    Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                ' Third pass: entries whose password never expires, whatever their date flag or
                ' Period.
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = False Then
                    lngCurrentRow += 1
                    strValue = clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description
                    If clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled > 0 Then
                        lngExecutiveSummaryCount += 1
                        Call InsertUserAccountPasswordExpiresStatInCell(xlsxSDFile, clsUserAccountPasswordExpires, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                        xlsxSDFile.SelectWorksheet(strUserES)
                        Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                        clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                    End If

                    'Insert Risk Collor in Cell
                    xlsxSDFile.SelectWorksheet(strUserES)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription)
                    If lngCurrentRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                    End If
                    Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                ' Fourth pass: entries whose password expires with a date set and whose
                ' description contains "Password Expires In". Matching is by description text, so
                ' renaming that text in the helper changes which rows appear here.
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description.Contains("Password Expires In") Then
                    lngCurrentRow += 1
                    strValue = clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description
                    If clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled > 0 Then
                        lngExecutiveSummaryCount += 1
                        Call InsertUserAccountPasswordExpiresStatInCell(xlsxSDFile, clsUserAccountPasswordExpires, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                        xlsxSDFile.SelectWorksheet(strUserES)
                        Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                        clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                    End If

                    'Insert Risk Collor in Cell
                    xlsxSDFile.SelectWorksheet(strUserES)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription)
                    If lngCurrentRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                    End If
                    Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                ' Fifth pass: entries whose password expires with a date set and whose description
                ' contains "Password Expired". This is the last password-expiry group before the
                ' password-last-set rows.
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description.Contains("Password Expired") Then
                    lngCurrentRow += 1
                    strValue = clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description
                    If clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled > 0 Then
                        lngExecutiveSummaryCount += 1
                        Call InsertUserAccountPasswordExpiresStatInCell(xlsxSDFile, clsUserAccountPasswordExpires, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                        xlsxSDFile.SelectWorksheet(strUserES)
                        Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                        clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                    End If

                    'Insert Risk Collor in Cell
                    xlsxSDFile.SelectWorksheet(strUserES)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled)
                    xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription)
                    If lngCurrentRow Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                    End If
                    Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk)
                End If
            Next

            'UserAccount PasswordLastSet
            Dim lstUserAccountPasswordLastSet As List(Of ClassUserAccountPasswordLastSet)
            Dim clsUserAccountPasswordLastSet As ClassUserAccountPasswordLastSet

            lstUserAccountPasswordLastSet = New List(Of ClassUserAccountPasswordLastSet)
            ' Password-last-set entries follow the expiry groups, one row each in list order, with
            ' the usual link-when-non-empty rule.
            lstUserAccountPasswordLastSet = GetUserAccountPasswordLastSetInformation(lstUserAttributes)
            For Each clsUserAccountPasswordLastSet In lstUserAccountPasswordLastSet
                lngCurrentRow += 1
                strValue = clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Description
                If clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountPasswordLastSetStatInCell(xlsxSDFile, clsUserAccountPasswordLastSet, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_Risk)
            Next

            'User Account Failed LogOn Attempt
            Dim lstUserAccountFailedLogOnAttempt As List(Of ClassUserAccountFailedLogOnAttempt)
            Dim clsUserAccountFailedLogOnAttempt As ClassUserAccountFailedLogOnAttempt

            lstUserAccountFailedLogOnAttempt = New List(Of ClassUserAccountFailedLogOnAttempt)
            lstUserAccountFailedLogOnAttempt = GetUserAccountFailedLogOnAttemptInformation(lstUserAttributes)
            ' Each failed-logon entry takes two rows. The first shows enabled accounts and the
            ' second disabled accounts, and both carry the same description label.
            For Each clsUserAccountFailedLogOnAttempt In lstUserAccountFailedLogOnAttempt
                lngCurrentRow += 1
                strValue = clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Description
                ' The running number grows once per entry when either side has accounts, so both
                ' rows share it. For example, with 3 enabled and 0 disabled, only the first row
                ' links to U(n). With 0 enabled and 2 disabled, only the second row links, and it
                ' also uses U(n).
                If clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled + clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountFailedLogOnAttemptStatInCell(xlsxSDFile, clsUserAccountFailedLogOnAttempt, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                End If

                ' Reached only after the increment above when the enabled count is positive, so
                ' the link uses the number just assigned to this entry.
                If clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled > 0 Then
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_Risk)

                ' Moves to the second row of the same entry. The two rows fall in opposite parity
                ' bands, so they get different row styles.
                lngCurrentRow += 1
                ' The disabled row is linked only when it has accounts. It stores its label in the
                ' separate Disabled_ReportLink field.
                If clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled > 0 Then
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled_Risk)
            Next

            'User Account Failed LogOn Attempt by Year/Month/Day/Hour
            Dim clsAllFailedLogOnInformation As New ClassAllFailedLogOnInformation
            clsAllFailedLogOnInformation = GetFailedLogOnInformation()
            ' The by-year row is added only when the failed-logon data has at least one year
            ' entry. Otherwise neither the row nor the running number changes.
            If clsAllFailedLogOnInformation.lstClFailedLogOnByYear.Count > 0 Then
                strValue = "Failed LogOn Attempts by Year/Month/Day/Hour"
                lngExecutiveSummaryCount += 1
                ' The number and the row advance together here, inside the If, so an absent row
                ' leaves no gap in either count.
                lngCurrentRow += 1
                ' The detail helper for this row receives both the failed-logon data and the full
                ' attribute list.
                Call InsertFailedLogOnAttemptStatInCell(xlsxSDFile, clsAllFailedLogOnInformation, lstUserAttributes, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                xlsxSDFile.SelectWorksheet(strUserES)
                Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                ' Column 2 receives a plain 0 and column 3 the total of accounts with failed
                ' logons. Only three cells of this row are written, and no band style or risk
                ' colour is applied.
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, 0)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsAllFailedLogOnInformation.TotalNumberOfAccountsWithFailedLog)
            End If

            'User Account Unfilled Attributes
            Dim lstUserAccountUnfilledAttributes As List(Of ClassUserAccountUnfilledAttributes)
            Dim clsUserAccountUnfilledAttributes As ClassUserAccountUnfilledAttributes

            lstUserAccountUnfilledAttributes = New List(Of ClassUserAccountUnfilledAttributes)
            ' Unfilled-attribute entries start below the failed-logon rows, one row each, linked
            ' only when they have accounts.
            lstUserAccountUnfilledAttributes = GetUserAccountUnfilledAttributesInformation(lstUserAttributes)
            For Each clsUserAccountUnfilledAttributes In lstUserAccountUnfilledAttributes
                lngCurrentRow += 1
                strValue = clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Description
                If clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountUnfilledAttributesStatInCell(xlsxSDFile, clsUserAccountUnfilledAttributes, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_Risk)
            Next

            'User Account Created
            Dim lstUserAccountCreated As List(Of ClassUserAccountCreated)
            Dim clsUserAccountCreated As ClassUserAccountCreated

            lstUserAccountCreated = New List(Of ClassUserAccountCreated)
            ' Creation entries follow, with one row per entry and the same link rule.
            lstUserAccountCreated = GetUserAccountCreatedInformation(lstUserAttributes)
            For Each clsUserAccountCreated In lstUserAccountCreated
                lngCurrentRow += 1
                strValue = clsUserAccountCreated.UserAccountCreated_Description
                If clsUserAccountCreated.UserAccountCreated_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountCreatedStatInCell(xlsxSDFile, clsUserAccountCreated, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountCreated.UserAccountCreated_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountCreated.UserAccountCreated_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountCreated.UserAccountCreated_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountCreated.UserAccountCreated_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountCreated.UserAccountCreated_Enabled_Risk)
            Next

            'User Account Changed
            Dim lstUserAccountChanged As List(Of ClassUserAccountChanged)
            Dim clsUserAccountChanged As ClassUserAccountChanged

            lstUserAccountChanged = New List(Of ClassUserAccountChanged)
            ' Change entries are the last Users-sheet rows. After this loop the Users columns are
            ' auto-fitted and the top four rows frozen.
            lstUserAccountChanged = GetUserAccountChangedInformation(lstUserAttributes)
            For Each clsUserAccountChanged In lstUserAccountChanged
                lngCurrentRow += 1
                strValue = clsUserAccountChanged.UserAccountChanged_Description
                If clsUserAccountChanged.UserAccountChanged_Enabled > 0 Then
                    lngExecutiveSummaryCount += 1
                    Call InsertUserAccountChangedStatInCell(xlsxSDFile, clsUserAccountChanged, strValue, lngExecutiveSummaryCount, lngCurrentRow)
                    xlsxSDFile.SelectWorksheet(strUserES)
                    Call InsertLinkToReportSumary(xlsxSDFile, "U(" + lngExecutiveSummaryCount.ToString + ")", lngCurrentRow, lngIntCurrCol)
                    clsUserAccountChanged.UserAccountChanged_Enabled_ReportLink = "U(" + lngExecutiveSummaryCount.ToString + ")"
                End If

                'Insert Risk Collor in Cell
                xlsxSDFile.SelectWorksheet(strUserES)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol, strValue)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 1, clsUserAccountChanged.UserAccountChanged_Enabled_Risk)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 2, clsUserAccountChanged.UserAccountChanged_Enabled)
                xlsxSDFile.SetCellValue(lngCurrentRow, lngIntCurrCol + 3, clsUserAccountChanged.UserAccountChanged_Enabled_RiskDescription)
                If lngCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(lngCurrentRow, 1, lngCurrentRow, lngIntCurrCol + 3, stOddRowCellStyle)
                End If
                Call SetRiskColorInCell(xlsxSDFile, lngCurrentRow, lngIntCurrCol + 1, lngCurrentRow, lngIntCurrCol + 1, clsUserAccountChanged.UserAccountChanged_Enabled_Risk)
            Next

            'Adjust the Columns Width
            xlsxSDFile.AutoFitColumn(1, 4)
            'Freeze Top Panel
            xlsxSDFile.FreezePanes(4, 0)

            ' The initial and current row are set to the same value, and the columns likewise. So
            ' the users block on the Executive Summary sheet starts from wherever earlier sections
            ' left int_SE_CurrentRow.
            int_SE_InitialRow = int_SE_CurrentRow
            int_SE_CurrentRow = int_SE_InitialRow
            int_SE_InitialColumn = int_SE_CurrentColumn
            int_SE_CurrentColumn = int_SE_InitialColumn

            'Insert Shortcut For User on executive summary tab if the table
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)
            ' The users heading goes one row below the position carried over, so it does not
            ' overwrite the last row written there.
            int_SE_CurrentRow += 1
            xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strUserES)
            ' Makes the heading cell jump to A4 of the Users sheet, its column-title row. The
            ' sheet name is wrapped in single quotes so names containing spaces still form a valid
            ' reference.
            xlsxSDFile.InsertHyperlink(int_SE_CurrentRow, int_SE_CurrentColumn, SpreadsheetLight.SLHyperlinkTypeValues.InternalDocumentLink, "'" + strUserES + "'!A4")
            xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, "Risk Level")
            xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, "Description")
            ' Styles the three heading cells: the sheet name, Risk Level and Description.
            xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stHeaderRowCellStyle)

            ' These calls follow the same category order as the Users sheet rows. Each passes the
            ' ReportLink stored earlier, and for a category with no accounts this method has not
            ' set that property.
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "User Accounts", clsUserAccountsTestResults.UserAccounts, clsUserAccountsTestResults.UserAccounts_Risk, clsUserAccountsTestResults.UserAccounts_RiskDescription, clsUserAccountsTestResults.UserAccounts_ReportLink)
            ' Passes the risk computed by the Locked Accounts thresholds above, so the Executive
            ' Summary and the Users sheet show the same level.
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Locked Accounts", clsUserAccountsTestResults.LockedUserAccounts_Enabled, clsUserAccountsTestResults.LockedUserAccounts_Enabled_Risk, clsUserAccountsTestResults.LockedUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.LockedUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "UnLocked Accounts", clsUserAccountsTestResults.UnLockedUserAccounts_Enabled, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_Risk, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.UnLockedUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Normal Accounts", clsUserAccountsTestResults.NormalUserAccounts_Enabled, clsUserAccountsTestResults.NormalUserAccounts_Enabled_Risk, clsUserAccountsTestResults.NormalUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.NormalUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Abnormal Accounts", clsUserAccountsTestResults.AbNormalUserAccounts_Enabled, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_Risk, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.AbNormalUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Members of Protected Groups", clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_Risk, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.MemberOfProtectGroupUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Moved From Another Domain", clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_Risk, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.MovedFromAnotherDomainUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "With MailBox", clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_Risk, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.WithEmailAddressUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "With Photo In AD", clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_Risk, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.WithPhotoInADUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "With Public Keys", clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_Risk, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.WithPublicKeysUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "With Home Page", clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_Risk, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.WithHomePageUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Manage Other AD Objects", clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_Risk, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.ManageOtherADObjectsUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Domain-to-Domain Trust", clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_Risk, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.DomainToDomainTrustUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Trusted For Kerberos Delegation", clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_Risk, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.TrustedForKerberosDelegationUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Cannot Be Delegated", clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_Risk, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.CantBeDelegatedUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Trusted For Delegation By a Service", clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_Risk, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.TrustedForDelegationByServiceUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Requires SmartCard to LogOn", clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_Risk, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.RequiresSmartCardLogOnUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Kerberos Pre - Authentication Disabled", clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_Risk, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.KerberosPreAuthenticationDisabledUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Allowed to Dial In", clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_Risk, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.AllowedDialInUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Not Allowed to Dial In", clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_Risk, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.NotAllowedDialInUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Password Not Required", clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_Risk, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.PasswordNotRequiredUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "User Cannot Change Password", clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_Risk, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.UserCanNotChangePasswordUserAccounts_Enabled_ReportLink)
            Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, "Password Encrypted in Reversible Form", clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_Risk, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_RiskDescription, clsUserAccountsTestResults.PasswordEncryptedInReversibleFormUserAccounts_Enabled_ReportLink)
            ' Loops over the same list objects used for the Users rows, whose entries now hold
            ' their report links. Each entry gets one summary line.
            For Each clsSamAccounType In lstSamAccounType
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsSamAccounType.AccountType_Description, clsSamAccounType.AccountType_Enabled, clsSamAccounType.AccountType_Enabled_Risk, clsSamAccounType.AccountType_Enabled_RiskDescription, clsSamAccounType.AccountType_Enabled_ReportLink)
            Next
            For Each clsUserAccountExpiration In lstUserAccountExpiration
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountExpiration.UserAccountExpiration_Description, clsUserAccountExpiration.UserAccountExpiration_Enabled, clsUserAccountExpiration.UserAccountExpiration_Enabled_Risk, clsUserAccountExpiration.UserAccountExpiration_Enabled_RiskDescription, clsUserAccountExpiration.UserAccountExpiration_Enabled_ReportLink)
            Next
            For Each clsUserAccountLastLogOn In lstUserAccountLastLogOn
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountLastLogOn.UserAccountLastLogOn_Description, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_Risk, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_RiskDescription, clsUserAccountLastLogOn.UserAccountLastLogOn_Enabled_ReportLink)
            Next
            For Each clsUserAccountLogOnHours In lstUserAccountLogOnHours
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountLogOnHours.UserAccountLogOnHours_Description, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_Risk, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_RiskDescription, clsUserAccountLogOnHours.UserAccountLogOnHours_Enabled_ReportLink)
            Next
            ' The same five password-expiry filters are repeated in the same order, so the summary
            ' lines appear in the same order as the rows on the Users sheet.
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Period = "" Then
                    Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = False And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Period = "" Then
                    Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = False Then
                    Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description.Contains("Password Expires In") Then
                    Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink)
                End If
            Next
            For Each clsUserAccountPasswordExpires In lstUserAccountPasswordExpires
                If clsUserAccountPasswordExpires.UserAccountPasswordExpires_PasswordExpires = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_ExpirationDateSet = True And
                    clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description.Contains("Password Expired") Then
                    Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Description, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_Risk, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_RiskDescription, clsUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled_ReportLink)
                End If
            Next
            For Each clsUserAccountPasswordLastSet In lstUserAccountPasswordLastSet
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Description, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_Risk, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_RiskDescription, clsUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled_ReportLink)
            Next
            For Each clsUserAccountFailedLogOnAttempt In lstUserAccountFailedLogOnAttempt
                ' Each failed-logon entry gets one summary line whose count is enabled plus
                ' disabled, so 3 and 2 show as 5. The risk, description and link come from the
                ' enabled side only, so a link appears only when the enabled count was above zero.
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Description, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled + clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_Risk, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_RiskDescription, clsUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled_ReportLink)
            Next
            For Each clsUserAccountUnfilledAttributes In lstUserAccountUnfilledAttributes
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Description, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_Risk, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_RiskDescription, clsUserAccountUnfilledAttributes.UserAccountUnfilledAttributes_Enabled_ReportLink)
            Next
            For Each clsUserAccountCreated In lstUserAccountCreated
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountCreated.UserAccountCreated_Description, clsUserAccountCreated.UserAccountCreated_Enabled, clsUserAccountCreated.UserAccountCreated_Enabled_Risk, clsUserAccountCreated.UserAccountCreated_Enabled_RiskDescription, clsUserAccountCreated.UserAccountCreated_Enabled_ReportLink)
            Next
            For Each clsUserAccountChanged In lstUserAccountChanged
                Call InsertUsersTestResultInExecutiveSummary(xlsxSDFile, clsUserAccountChanged.UserAccountChanged_Description, clsUserAccountChanged.UserAccountChanged_Enabled, clsUserAccountChanged.UserAccountChanged_Enabled_Risk, clsUserAccountChanged.UserAccountChanged_Enabled_RiskDescription, clsUserAccountChanged.UserAccountChanged_Enabled_ReportLink)
            Next

            'Adjust the Columns Width
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)
            ' Auto-fits columns 1 to 6 of the Executive Summary sheet after the users lines are
            ' added.
            xlsxSDFile.AutoFitColumn(1, 6)

        Catch exc As Exception
            ' Logs the exception under this method's name. No rethrow follows, so the caller
            ' carries on with the workbook as it stands.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", exc)
        End Try
    End Sub

End Module
