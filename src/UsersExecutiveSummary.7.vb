' Sorts directory user records into report buckets and writes one bucket's users to a
' SpreadsheetLight worksheet. Each Get function first builds a fixed, ordered list of buckets,
' taking each bucket's enabled and disabled risk level and description from GetTestRiskLevel. It
' then walks the user list once and adds each user to the enabled or disabled side of one bucket,
' bumping that side's counter. InsertSamAccountTypeStatInCell takes a bucket produced by
' GetSamAccounTypeInformation and lays its enabled users out as a filtered table under a report
' header. Every routine logs exceptions through InsertErrorLog instead of raising them, so callers
' may receive partly filled results.
Imports SpreadsheetLight

Partial Module UsersExecutiveSummary
#Region "Users Sections"

#Region "Account Type Section"
    ''' <summary>
    ''' Returns one ClassSamAccounType bucket per known account type code, plus a final catch-all
    ''' bucket, with users counted and listed by enabled or disabled state. Users are matched by
    ''' comparing the bucket's code string with SAMACCOUNTTYPE.ToString, so codes must be stored as
    ''' plain decimal text without padding or separators. For example, a user whose SAMACCOUNTTYPE
    ''' is 805306368 and whose disable flag is 0 lands in "Account Type - User Object", with that
    ''' bucket's AccountType_Enabled going from 0 to 1.
    ''' </summary>
    Public Function GetSamAccounTypeInformation(lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassSamAccounType)
        ' Created outside the Try so the Return below hands back whatever buckets were added
        ' before any exception, never Nothing.
        Dim lstClSamAccounType As New List(Of ClassSamAccounType)
        Try
            Dim itmClSamAccounType_ As ClassSamAccounType
            Dim testRisk As ClassRiskLevelAndDescription


            ' Each GetTestRiskLevel call is keyed by "USER" and a bucket key, and its result
            ' supplies separate risk values for the enabled and disabled halves of the bucket that
            ' follows.
            testRisk = GetTestRiskLevel("USER", "SAM_DOMAIN_OBJECT", "")
            ' Every bucket starts with zero counts, empty report links and its own new user lists,
            ' so the counting loop can add to them without null checks. The order of Add calls
            ' fixes the row order of the returned list.
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "0",
                                                        .AccountType_Description = "Account Type - Domain Object",
                                                        .AccountType_Enabled = 0,
                                                        .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                        .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                        .AccountType_Enabled_ReportLink = "",
                                                        .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                        .AccountType_Disabled = 0,
                                                        .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                        .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                        .AccountType_Disabled_ReportLink = "",
                                                        .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_GROUP_OBJECT", "")
            ' Codes are kept as strings, not numbers, because matching uses string equality
            ' against the user's SAMACCOUNTTYPE text.
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "268435456",
                                                        .AccountType_Description = "Account Type - Group Object",
                                                        .AccountType_Enabled = 0,
                                                        .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                        .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                        .AccountType_Enabled_ReportLink = "",
                                                        .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                        .AccountType_Disabled = 0,
                                                        .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                        .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                        .AccountType_Disabled_ReportLink = "",
                                                        .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_NON_SECURITY_GROUP_OBJECT", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "268435457",
                                                        .AccountType_Description = "Account Type - Non Security Group Object",
                                                        .AccountType_Enabled = 0,
                                                        .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                        .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                        .AccountType_Enabled_ReportLink = "",
                                                        .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                        .AccountType_Disabled = 0,
                                                        .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                        .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                        .AccountType_Disabled_ReportLink = "",
                                                        .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_ALIAS_OBJECT", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "536870912",
                                                        .AccountType_Description = "Account Type - Alias Object",
                                                        .AccountType_Enabled = 0,
                                                        .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                        .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                        .AccountType_Enabled_ReportLink = "",
                                                        .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                        .AccountType_Disabled = 0,
                                                        .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                        .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                        .AccountType_Disabled_ReportLink = "",
                                                        .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_NON_SECURITY_ALIAS_OBJECT", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "536870913",
                                                        .AccountType_Description = "Account Type - Non Security Alias Object",
                                                        .AccountType_Enabled = 0,
                                                        .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                        .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                       .AccountType_Enabled_ReportLink = "",
                                                       .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                        .AccountType_Disabled = 0,
                                                        .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                        .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                       .AccountType_Disabled_ReportLink = "",
                                                       .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_USER_OBJECT", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "805306368",
                                                        .AccountType_Description = "Account Type - User Object",
                                                        .AccountType_Enabled = 0,
                                                        .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                        .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                        .AccountType_Enabled_ReportLink = "",
                                                        .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                        .AccountType_Disabled = 0,
                                                        .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                        .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                        .AccountType_Disabled_ReportLink = "",
                                                        .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_MACHINE_ACCOUNT", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "805306369",
                                                        .AccountType_Description = "Account Type - Machine Account",
                                                       .AccountType_Enabled = 0,
                                                       .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                       .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                      .AccountType_Enabled_ReportLink = "",
                                                      .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                       .AccountType_Disabled = 0,
                                                       .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                       .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                      .AccountType_Disabled_ReportLink = "",
                                                      .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_TRUST_ACCOUNT", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "805306370",
                                                        .AccountType_Description = "Account Type - Trust Account",
                                                       .AccountType_Enabled = 0,
                                                       .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                       .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                      .AccountType_Enabled_ReportLink = "",
                                                      .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                       .AccountType_Disabled = 0,
                                                       .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                       .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                      .AccountType_Disabled_ReportLink = "",
                                                      .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_APP_BASIC_GROUP", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "1073741824",
                                                        .AccountType_Description = "Account Type - Basic Group",
                                                       .AccountType_Enabled = 0,
                                                       .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                       .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                      .AccountType_Enabled_ReportLink = "",
                                                      .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                       .AccountType_Disabled = 0,
                                                       .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                       .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                      .AccountType_Disabled_ReportLink = "",
                                                      .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            testRisk = GetTestRiskLevel("USER", "SAM_APP_QUERY_GROUP", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "1073741825",
                                                        .AccountType_Description = "Account Type - Query Group",
                                                       .AccountType_Enabled = 0,
                                                       .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                       .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                      .AccountType_Enabled_ReportLink = "",
                                                      .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                       .AccountType_Disabled = 0,
                                                       .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                       .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                      .AccountType_Disabled_ReportLink = "",
                                                      .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            ' Codes here must stay unique: List.Find returns the first bucket with an equal code,
            ' so a duplicate code would leave the later bucket always empty.
            testRisk = GetTestRiskLevel("USER", "SAM_ACCOUNT_TYPE_MAX", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "2147483647",
                                                        .AccountType_Description = "Account Type - Account Type Max",
                                                       .AccountType_Enabled = 0,
                                                       .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                       .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                      .AccountType_Enabled_ReportLink = "",
                                                      .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                       .AccountType_Disabled = 0,
                                                       .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                       .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                      .AccountType_Disabled_ReportLink = "",
                                                      .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)


            ' The catch-all bucket uses an empty code. It must be added before the counting loop
            ' because the Else branch below looks it up by that empty code and uses it without a
            ' null check.
            testRisk = GetTestRiskLevel("USER", "NO_SAM_ACCOUNT_TYPE", "")
            itmClSamAccounType_ = New ClassSamAccounType With {.AccountType_Code = "",
                                                        .AccountType_Description = "Account Type - No SAM Account Type",
                                                       .AccountType_Enabled = 0,
                                                       .AccountType_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                       .AccountType_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                      .AccountType_Enabled_ReportLink = "",
                                                      .lstAccountType_Enabled = New List(Of ClassUserAttributes),
                                                       .AccountType_Disabled = 0,
                                                       .AccountType_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                       .AccountType_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                      .AccountType_Disabled_ReportLink = "",
                                                      .lstAccountType_Disabled = New List(Of ClassUserAttributes)}
            lstClSamAccounType.Add(itmClSamAccounType_)

            ' Single pass over all users; an empty input list returns the eleven buckets with
            ' every count at zero.
            For Each itmUser As ClassUserAttributes In lstClUserAttributes
                ' Find returns Nothing when no bucket code equals the user's SAMACCOUNTTYPE text,
                ' which sends the user to the catch-all bucket below.
                Dim check = lstClSamAccounType.Find(Function(Z) Z.AccountType_Code = itmUser.SAMACCOUNTTYPE.ToString)

                If Not IsNothing(check) Then
                    ' Only flag values 0 (enabled) and 1 (disabled) are counted; any other value
                    ' matches no Case, so that user is neither counted nor listed in any bucket.
                    Select Case itmUser.UAC_02_ACCOUNTDISABLE
                        Case 0
                            ' The counter and the list are updated together, so
                            ' AccountType_Enabled always equals the length of
                            ' lstAccountType_Enabled for buckets filled by this loop.
                            check.AccountType_Enabled += 1
                            check.lstAccountType_Enabled.Add(itmUser)
                        Case 1
                            check.AccountType_Disabled += 1
                            check.lstAccountType_Disabled.Add(itmUser)
                    End Select
                Else
                    ' Unmatched codes fall back to the empty-code bucket. For example, a user with
                    ' SAMACCOUNTTYPE 123 matches none of the listed codes and is counted under
                    ' "Account Type - No SAM Account Type".
                    check = lstClSamAccounType.Find(Function(Y) Y.AccountType_Code = "")
                    ' Same 0/1 rule as the matched branch: other flag values are dropped here too.
                    Select Case itmUser.UAC_02_ACCOUNTDISABLE
                        Case 0
                            check.AccountType_Enabled += 1
                            check.lstAccountType_Enabled.Add(itmUser)
                        Case 1
                            check.AccountType_Disabled += 1
                            check.lstAccountType_Disabled.Add(itmUser)
                    End Select
                End If

            Next

        Catch ex As Exception
            ' Logs the method name with the "Function" tag; execution then continues to the
            ' Return, so a failure midway yields fewer buckets or partial counts rather than an
            ' exception.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        ' Bucket order in the result matches the order of the Add calls above, ending with the
        ' catch-all bucket.
        Return lstClSamAccounType
    End Function

    ''' <summary>
    ''' Writes the enabled users of one account type bucket as a table on worksheet "U(n)": header
    ''' row 4, data from row 5, then the report header, frozen panes, an autofilter and column
    ''' widths. intReferenceRow is only passed through to InsertReportHeader_. Only
    ''' lstAccountType_Enabled is written; the disabled list of the bucket is not touched here.
    ''' </summary>
    Sub InsertSamAccountTypeStatInCell(xlsxSDFile As SLDocument, ClSamAccounType As ClassSamAccounType, strReportTitle As String,
                                     intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)
        Try

            Dim intRowNumber As Integer = 0
            Dim intColumnNumber As Integer = 0
            ' For example, intUserReportNumber 3 gives the sheet name "U(3)", so each report
            ' number maps to its own sheet.
            Dim strWorksheetName As String = "U(" & intUserReportNumber.ToString & ")"

            Dim itmCount As Integer = 0

            ' SelectWorksheet returns False when no sheet of that name exists; AddWorksheet then
            ' creates it and makes it current, so every later write targets this sheet either way.
            If Not xlsxSDFile.SelectWorksheet(strWorksheetName) Then
                xlsxSDFile.AddWorksheet(strWorksheetName)
            End If
            ' intRowNumber starts at 0, so the table header lands on row 4, leaving rows 1 to 3
            ' for the report header written after the data.
            intRowNumber += 4
            intColumnNumber = 1

            xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, "#")
            intColumnNumber += 1
            xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, "SAM Account Name")
            intColumnNumber += 1
            xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, "Name")
            intColumnNumber += 1
            xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, "E-Mail")
            intColumnNumber += 1
            xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, "Last Logon")
            intColumnNumber += 1
            xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, "Description")

            ' After the last header cell intColumnNumber is 6, so the header style covers columns
            ' 1 through 6 of row 4.
            xlsxSDFile.SetCellStyle(intRowNumber, 1, intRowNumber, intColumnNumber, stHeaderTableCellStyle)

            ' Each enabled user gets one row, starting at row 5; an empty list leaves only the
            ' header row and intRowNumber stays at 4.
            For Each itmUser As ClassUserAttributes In ClSamAccounType.lstAccountType_Enabled
                intRowNumber += 1
                itmCount += 1
                intColumnNumber = 1
                ' itmCount restarts at 1 on each call, so the "#" column numbers users 1, 2, 3 in
                ' list order, independent of the sheet row.
                xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, itmCount)
                intColumnNumber += 1
                xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, itmUser.SAMACCOUNTNAME)
                intColumnNumber += 1
                xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, itmUser.NAME)
                intColumnNumber += 1
                xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, itmUser.MAIL)
                intColumnNumber += 1
                ' GetLastLogOn receives both logon attributes and its return value is what appears
                ' in the "Last Logon" column.
                xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, GetLastLogOn(itmUser.LASTLOGON, itmUser.LASTLOGONTIMESTAMP))
                intColumnNumber += 1
                xlsxSDFile.SetCellValue(intRowNumber, intColumnNumber, itmUser.DESCRIPTION)
                ' Striping follows the sheet row, not itmCount: the first data row is 5 (odd) and
                ' gets stOddRowCellStyle, row 6 gets stEvenRowCellStyle, and so on.
                If intRowNumber Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intRowNumber, 1, intRowNumber, intColumnNumber, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intRowNumber, 1, intRowNumber, intColumnNumber, stOddRowCellStyle)
                End If
            Next
            ' Called after the data loop so that intColumnNumber holds the table's last column
            ' (6), letting the header span the same width as the table.
            Call InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intColumnNumber, 3, intReferenceRow)
            ' Freezing at row 4 keeps the header rows and the table header visible while scrolling
            ' through users.
            xlsxSDFile.FreezePanes(4, 0)
            ' The autofilter spans from the header row to the last written row; with no users it
            ' covers row 4 alone.
            xlsxSDFile.Filter(4, 1, intRowNumber, intColumnNumber)
            ' Auto-fit runs first so the width check below sees content-based widths before any
            ' fixed widths are applied.
            xlsxSDFile.AutoFitColumn(1, intColumnNumber)
            ' When the first two columns together are narrower than 22 after auto-fit, column 2 is
            ' widened to 15 as well; in both branches column 1 is set to 7, which is enough for
            ' the row numbers.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then

                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' Errors are logged with the "Procedure" tag and swallowed, so the sheet may be left
            ' partly written.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
#End Region

#Region "Account Exipration Section"
    ''' <summary>
    ''' Returns six ClassUserAccountExpiration buckets keyed by a period label ("&lt;= 0", "&lt;=
    ''' 1", "&lt;= 7", "&lt;= 30", "&gt; 30", "Never"), with each user counted once under enabled or
    ''' disabled. The days until expiry come from subtracting the current local time from the parsed
    ''' ACCOUNTEXPIRES text, so the result depends on when the report runs.
    ''' </summary>
    Public Function GetUserAccountExpirationInformation(lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountExpiration)
        ' Declared outside the Try so the caller always gets a list, even if bucket creation or
        ' counting stops partway.
        Dim lstClAccountExpiration As New List(Of ClassUserAccountExpiration)
        Try
            Dim itmClAccountExpiration As ClassUserAccountExpiration
            Dim testRisk As ClassRiskLevelAndDescription

            ' Each bucket takes its enabled and disabled risk level and description from the
            ' GetTestRiskLevel entry named on the line before it.
            testRisk = GetTestRiskLevel("USER", "AccExpExpired", "")
            ' The Period string is the lookup key used by the counting loop; it must match exactly
            ' the labels assigned in the Select Case below.
            itmClAccountExpiration = New ClassUserAccountExpiration With {.UserAccountExpiration_Period = "<= 0",
                                                    .UserAccountExpiration_Description = "Account Expires In - Expired",
                                                    .UserAccountExpiration_Enabled = 0,
                                                    .UserAccountExpiration_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                    .UserAccountExpiration_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                    .UserAccountExpiration_Enabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Enabled = New List(Of ClassUserAttributes),
                                                    .UserAccountExpiration_Disabled = 0,
                                                    .UserAccountExpiration_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                    .UserAccountExpiration_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                    .UserAccountExpiration_Disabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Disabled = New List(Of ClassUserAttributes)}
            lstClAccountExpiration.Add(itmClAccountExpiration)


            ' Buckets are built from shortest to longest time left, then "Never", which is also
            ' the order of the returned list.
            testRisk = GetTestRiskLevel("USER", "AccExpInLessEq1Day", "")
            itmClAccountExpiration = New ClassUserAccountExpiration With {.UserAccountExpiration_Period = "<= 1",
                                                    .UserAccountExpiration_Description = "Account Expires In - <= 1 day",
                                                    .UserAccountExpiration_Enabled = 0,
                                                    .UserAccountExpiration_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                    .UserAccountExpiration_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                    .UserAccountExpiration_Enabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Enabled = New List(Of ClassUserAttributes),
                                                    .UserAccountExpiration_Disabled = 0,
                                                    .UserAccountExpiration_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                    .UserAccountExpiration_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                    .UserAccountExpiration_Disabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Disabled = New List(Of ClassUserAttributes)}
            lstClAccountExpiration.Add(itmClAccountExpiration)

            testRisk = GetTestRiskLevel("USER", "AccExpInMore1DayLessEq7Days", "")
            itmClAccountExpiration = New ClassUserAccountExpiration With {.UserAccountExpiration_Period = "<= 7",
                                                    .UserAccountExpiration_Description = "Account Expires In - > 1 day And <= 7 days",
                                                    .UserAccountExpiration_Enabled = 0,
                                                    .UserAccountExpiration_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                    .UserAccountExpiration_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                    .UserAccountExpiration_Enabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Enabled = New List(Of ClassUserAttributes),
                                                    .UserAccountExpiration_Disabled = 0,
                                                    .UserAccountExpiration_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                    .UserAccountExpiration_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                    .UserAccountExpiration_Disabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Disabled = New List(Of ClassUserAttributes)}
            lstClAccountExpiration.Add(itmClAccountExpiration)

            testRisk = GetTestRiskLevel("USER", "AccExpInMore7DaysLessEq30Days", "")
            itmClAccountExpiration = New ClassUserAccountExpiration With {.UserAccountExpiration_Period = "<= 30",
                                                    .UserAccountExpiration_Description = "Account Expires In - > 7 day And <= 30 days",
                                                    .UserAccountExpiration_Enabled = 0,
                                                    .UserAccountExpiration_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                    .UserAccountExpiration_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                    .UserAccountExpiration_Enabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Enabled = New List(Of ClassUserAttributes),
                                                    .UserAccountExpiration_Disabled = 0,
                                                    .UserAccountExpiration_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                    .UserAccountExpiration_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                    .UserAccountExpiration_Disabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Disabled = New List(Of ClassUserAttributes)}
            lstClAccountExpiration.Add(itmClAccountExpiration)

            testRisk = GetTestRiskLevel("USER", "AccExpInMore30Days", "")
            itmClAccountExpiration = New ClassUserAccountExpiration With {.UserAccountExpiration_Period = "> 30",
                                                    .UserAccountExpiration_Description = "Account Expires In - > 30 days",
                                                    .UserAccountExpiration_Enabled = 0,
                                                    .UserAccountExpiration_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                    .UserAccountExpiration_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                    .UserAccountExpiration_Enabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Enabled = New List(Of ClassUserAttributes),
                                                    .UserAccountExpiration_Disabled = 0,
                                                    .UserAccountExpiration_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                    .UserAccountExpiration_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                    .UserAccountExpiration_Disabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Disabled = New List(Of ClassUserAttributes)}
            lstClAccountExpiration.Add(itmClAccountExpiration)

            ' "Never" collects every user whose ACCOUNTEXPIRES is "0", empty, or text that does
            ' not parse as a date.
            testRisk = GetTestRiskLevel("USER", "AccExpNever", "")
            itmClAccountExpiration = New ClassUserAccountExpiration With {.UserAccountExpiration_Period = "Never",
                                                    .UserAccountExpiration_Description = "Account Expires In - Never",
                                                    .UserAccountExpiration_Enabled = 0,
                                                    .UserAccountExpiration_Enabled_Risk = testRisk.TestRiskLevel_Enabled,
                                                    .UserAccountExpiration_Enabled_RiskDescription = testRisk.TestRiskDescription_Enabled,
                                                    .UserAccountExpiration_Enabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Enabled = New List(Of ClassUserAttributes),
                                                    .UserAccountExpiration_Disabled = 0,
                                                    .UserAccountExpiration_Disabled_Risk = testRisk.TestRiskLevel_Disabled,
                                                    .UserAccountExpiration_Disabled_RiskDescription = testRisk.TestRiskDescription_Disabled,
                                                    .UserAccountExpiration_Disabled_ReportLink = "",
                                                    .lstUserAccountExpiration_Disabled = New List(Of ClassUserAttributes)}
            lstClAccountExpiration.Add(itmClAccountExpiration)

            ' Declared once outside the loop, but every path through the loop body assigns it
            ' before the lookup, so no value carries over from the previous user.
            Dim strAccountExpirationPeriod As String = ""
            For Each itmClUserAttributes As ClassUserAttributes In lstClUserAttributes

                ' Only a non-empty value other than "0" that parses as a date gets a time-based
                ' period; all other values go to "Never".
                If Not itmClUserAttributes.ACCOUNTEXPIRES.ToUpper = "0" _
                       And Not itmClUserAttributes.ACCOUNTEXPIRES.ToUpper = "" _
                       And IsDate(itmClUserAttributes.ACCOUNTEXPIRES) Then
                    If IsDate(itmClUserAttributes.ACCOUNTEXPIRES) Then
                        ' The difference is a TimeSpan, so TotalDays keeps fractions of a day: an
                        ' expiry 12 hours ahead gives 0.5.
                        Dim numDays = Convert.ToDateTime(itmClUserAttributes.ACCOUNTEXPIRES) - Now
                        ' Cases are checked top to bottom and the first match wins, so each range
                        ' excludes the ones above it. For example, -0.5 days gives "<= 0", exactly
                        ' 1.0 gives "<= 1", 3.5 gives "<= 7", 12 gives "<= 30" and 45 gives ">
                        ' 30"; every number matches one of these cases.
                        Select Case numDays.TotalDays
                            Case <= 0
                                strAccountExpirationPeriod = "<= 0"
                            Case <= 1
                                strAccountExpirationPeriod = "<= 1"
                            Case <= 7
                                strAccountExpirationPeriod = "<= 7"
                            Case <= 30
                                strAccountExpirationPeriod = "<= 30"
                            Case > 30
                                strAccountExpirationPeriod = "> 30"
                        End Select
                    Else
                        strAccountExpirationPeriod = "Never"
                    End If
                Else
                    strAccountExpirationPeriod = "Never"
                End If

                ' Every label assigned above has a bucket with the same Period, so this Find
                ' always returns a bucket for the counting step.
                Dim check1 = lstClAccountExpiration.Find(Function(Z) Z.UserAccountExpiration_Period = strAccountExpirationPeriod)
                ' Unlike the account type section, only a flag of exactly 1 counts as disabled;
                ' every other value, including unexpected ones, is counted as enabled, so each
                ' user lands in exactly one bucket.
                If itmClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                    check1.UserAccountExpiration_Disabled += 1
                    check1.lstUserAccountExpiration_Disabled.Add(itmClUserAttributes)
                Else
                    check1.UserAccountExpiration_Enabled += 1
                    check1.lstUserAccountExpiration_Enabled.Add(itmClUserAttributes)
                End If

            Next
        Catch ex As Exception
            ' Logs with the "Function" tag and falls through to the Return, so counts may be
            ' partial after a failure.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        ' Returns the six buckets in creation order, or fewer if an exception stopped bucket
        ' creation early.
        Return lstClAccountExpiration

    End Function

#End Region


#End Region

End Module
