' Sorts user account records into fixed statistic groups and writes one worksheet of group members
' for an Excel executive summary. The two Get functions first create every group with zero counts,
' empty member lists and risk levels from GetTestRiskLevel. They then walk the records once, drop
' each into exactly one group and split it by the disable flag. The three Insert procedures each
' take one group and write its enabled members to the worksheet "U(n)". The table header goes on
' row 4 and the report header is placed above it once the data has been written. Every routine
' logs an exception through InsertErrorLog instead of raising it, so callers get whatever was
' built before the failure.
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Drawing.Charts
Imports DocumentFormat.OpenXml.Drawing
Imports DocumentFormat.OpenXml.Office.CustomUI
Imports DocumentFormat.OpenXml.Spreadsheet
Imports DocumentFormat.OpenXml.EMMA
Imports FontAwesome.Sharp

Module UsersExecutiveSummary


#Region "User Account Expiration"

    ''' <summary>
    ''' Writes the enabled members of one account-expiration group as a seven-column table. The
    ''' optional intReferenceRow is not used here; it is only passed on to InsertReportHeader_.
    ''' </summary>
    Public Sub InsertUserAccountExpirationStatInCell(ByVal xlsxSDFile As SLDocument, ByVal ClUserAccountExpiration As ClassUserAccountExpiration, ByVal strReportTitle As String, ByVal intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)

        Try

            Dim intRowIndex As Integer = 0
            Dim intColumnIndex As Integer = 0

            ' The sheet name comes from the report number alone, so report number 3 gives "U(3)".
            ' A second call with the same number reuses that sheet and overwrites its cells from
            ' row 4 down.
            Dim strWorksheetName = "U(" & intUserReportNumber.ToString & ")"
            Dim blnWorksheetExists As Boolean

            Dim intIndex As Integer = 0

            ' SelectWorksheet returns False when no sheet has that name, and False compares equal
            ' to 0. AddWorksheet then creates the sheet and makes it the current one, so the
            ' writes below always go to "U(n)".
            blnWorksheetExists = xlsxSDFile.SelectWorksheet(strWorksheetName)
            If blnWorksheetExists = 0 Then
                xlsxSDFile.AddWorksheet(strWorksheetName)
            End If

            ' Rows 1 to 3 are left empty for the report header written after the loop. The column
            ' titles go on row 4, which the freeze, the filter and the InsertReportHeader_ call
            ' all depend on.
            intRowIndex += 4
            intColumnIndex = 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "#")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "SAM Account Name")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Name")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "E-Mail")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Last Logon")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Account Expires")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Description")

            ' Styles only the header cells from column 1 to the last title column, which is 7 at
            ' this point.
            xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stHeaderTableCellStyle)

            ' Only the enabled list is written. intIndex is a running 1-based number shown in the
            ' "#" column and does not depend on the worksheet row.
            For Each row As ClassUserAttributes In ClUserAccountExpiration.lstUserAccountExpiration_Enabled
                intRowIndex += 1

                intIndex += 1

                intColumnIndex = 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, intIndex)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.SAMACCOUNTNAME)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.NAME)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.MAIL)
                intColumnIndex += 1
                ' GetLastLogOn receives both logon attributes and its result becomes the Last
                ' Logon cell.
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, GetLastLogOn(row.LASTLOGON, row.LASTLOGONTIMESTAMP))
                intColumnIndex += 1
                ' The expiry value is written exactly as stored on the record, with no conversion.
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.ACCOUNTEXPIRES)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.DESCRIPTION)

                ' Banding follows the worksheet row, not intIndex. The first data row is 5, which
                ' is odd and gets the odd style; row 6 gets the even style, and so on.
                If intRowIndex Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stOddRowCellStyle)
                End If
            Next

            ' The header runs after the table because the data sets the span. intColumnIndex is 7
            ' here even when the list is empty, since the title row already advanced it to 7.
            Call InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intColumnIndex, 3, intReferenceRow)

            ' Freezing at row 4 keeps the report header and the column titles visible while
            ' scrolling.
            xlsxSDFile.FreezePanes(4, 0)
            ' The filter covers rows 4 to the last written row. With no members the range shrinks
            ' to the title row alone.
            xlsxSDFile.Filter(4, 1, intRowIndex, intColumnIndex)
            xlsxSDFile.AutoFitColumn(1, intColumnIndex)

            ' AutoFit runs first, then column 1 is fixed at 7. If the two fitted widths add up to
            ' less than 22, for example 4 + 12 = 16, column 2 is also set to 15.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed, so any rows written before the failure stay
            ' in the sheet.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

#Region "User Account Last LogOn"

    ''' <summary>
    ''' Builds eight last-logon groups and fills them from the records. UserAccountLastLogOn_Period
    ''' is the key the loop uses to find a group. The list is returned even after an exception,
    ''' holding only the rows classified before it.
    ''' </summary>
    Public Function GetUserAccountLastLogOnInformation(ByVal lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountLastLogOn)

        Dim lstClUserAccountLastLogOn As New List(Of ClassUserAccountLastLogOn)
        Dim blnastLogOn As Boolean
        Dim blnTimeStamp As Boolean
        ' Holds the most recent logon date chosen for the current record, despite its prefix.
        Dim blnDateTimeDate As DateTime
        Dim blnAllNever As Boolean
        ' Holds the Period key of the group the current record belongs to.
        Dim blnLastLogOnPeriod As String

        Try

            Dim ClUserAccountLastLogOn As ClassUserAccountLastLogOn

            Dim TestRiskLevel As ClassRiskLevelAndDescription

            ' 1 day
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnLessEq1Day", "")
            ' This Period string must match exactly the value the classification loop assigns for
            ' the range, or Find below returns Nothing. The same holds for the seven groups that
            ' follow.
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "<= 1",
                .UserAccountLastLogOn_Description = "Last LogOn - <= 1 day",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' 7 days
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnMore1DayLess7Days", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "<= 7",
                .UserAccountLastLogOn_Description = "Last LogOn - > 1 day And <= 7 days",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' 15 days
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnMore7DaysLess15Days", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "<= 15",
                .UserAccountLastLogOn_Description = "Last LogOn - > 7 day And <= 15 days",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' 30 days
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnMore15DaysLess30Days", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "<= 30",
                .UserAccountLastLogOn_Description = "Last LogOn - > 15 day And <= 30 days",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' 90 days
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnMore30DaysLess90Days", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "<= 90",
                .UserAccountLastLogOn_Description = "Last LogOn - > 30 day And <= 90 days",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' 180 days
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnMore90DaysLess180Days", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "<= 180",
                .UserAccountLastLogOn_Description = "Last LogOn - > 90 day And <= 180 days",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' Over 180 days
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnMore180Days", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "> 180",
                .UserAccountLastLogOn_Description = "Last LogOn - > 180 days",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' Never
            TestRiskLevel = GetTestRiskLevel("USER", "LastLogOnNever", "")
            ClUserAccountLastLogOn = New ClassUserAccountLastLogOn With {
                .UserAccountLastLogOn_Period = "Never",
                .UserAccountLastLogOn_Description = "Last LogOn - Never",
                .UserAccountLastLogOn_Enabled = 0,
                .UserAccountLastLogOn_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLastLogOn_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLastLogOn_Enabled_ReportLink = "",
                .lstUserAccountLastLogOn_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLastLogOn_Disabled = 0,
                .UserAccountLastLogOn_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLastLogOn_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLastLogOn_Disabled_ReportLink = "",
                .lstUserAccountLastLogOn_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLastLogOn.Add(ClUserAccountLastLogOn)

            ' Set to empty only once. Every path through the loop assigns a real key before Find
            ' runs, so this value is never looked up.
            blnLastLogOnPeriod = ""

            For Each row As ClassUserAttributes In lstClUserAttributes

                ' The flags are reset for each record so that one account's missing dates do not
                ' carry over to the next.
                blnastLogOn = True
                blnTimeStamp = True
                blnAllNever = False

                ' A value of "0" or an empty string counts as no logon. VB string equality also
                ' treats Nothing as equal to "", so a Nothing attribute counts as absent too.
                If row.LASTLOGON = "0" Or row.LASTLOGON = "" Then
                    blnastLogOn = False
                End If

                If row.LASTLOGONTIMESTAMP = "0" Or row.LASTLOGONTIMESTAMP = "" Then
                    blnTimeStamp = False
                End If

                ' When both attributes are present, the later date wins. If LASTLOGON parses to 10
                ' March and LASTLOGONTIMESTAMP to 12 March, the 12 March date is kept.
                ' Convert.ToDateTime parses with the current culture; a value it cannot read
                ' throws, and the Catch then ends the whole loop.
                If blnastLogOn And blnTimeStamp Then
                    If Convert.ToDateTime(row.LASTLOGON) > Convert.ToDateTime(row.LASTLOGONTIMESTAMP) Then
                        blnDateTimeDate = Convert.ToDateTime(row.LASTLOGON)
                    Else
                        blnDateTimeDate = Convert.ToDateTime(row.LASTLOGONTIMESTAMP)
                    End If
                ElseIf blnastLogOn Then
                    blnDateTimeDate = Convert.ToDateTime(row.LASTLOGON)
                ElseIf blnTimeStamp Then
                    blnDateTimeDate = Convert.ToDateTime(row.LASTLOGONTIMESTAMP)
                Else
                    ' Neither attribute carries a date, so the account goes to the "Never" group
                    ' and no elapsed time is computed.
                    blnAllNever = True
                End If

                If blnAllNever Then
                    blnLastLogOnPeriod = "Never"
                Else
                    ' Elapsed time is measured from the local Now and kept as fractional days.
                    ' Thirty-six hours ago gives 1.5, which fails "<= 1" and lands in "<= 7". A
                    ' date in the future gives a negative value and lands in "<= 1".
                    Dim tsElapsed As TimeSpan = Now - blnDateTimeDate
                    Dim dblNumberOfDays As Double = tsElapsed.TotalDays

                    If dblNumberOfDays <= 1 Then
                        blnLastLogOnPeriod = "<= 1"
                    ElseIf dblNumberOfDays <= 7 Then
                        blnLastLogOnPeriod = "<= 7"
                    ElseIf dblNumberOfDays <= 15 Then
                        blnLastLogOnPeriod = "<= 15"
                    ElseIf dblNumberOfDays <= 30 Then
                        blnLastLogOnPeriod = "<= 30"
                    ElseIf dblNumberOfDays <= 90 Then
                        blnLastLogOnPeriod = "<= 90"
                    ElseIf dblNumberOfDays <= 180 Then
                        blnLastLogOnPeriod = "<= 180"
                    ElseIf dblNumberOfDays > 180 Then
                        blnLastLogOnPeriod = "> 180"
                    End If
                End If

                ' Find returns the group whose Period equals the key just chosen. Because each
                ' path assigns one of the eight keys created above, a group is always found.
                ClUserAccountLastLogOn = lstClUserAccountLastLogOn.Find(Function(x) x.UserAccountLastLogOn_Period = blnLastLogOnPeriod)

                ' Only a flag value of 1 counts as disabled; any other value puts the record in
                ' the enabled count and list.
                If row.UAC_02_ACCOUNTDISABLE = 1 Then
                    ClUserAccountLastLogOn.UserAccountLastLogOn_Disabled += 1
                    ClUserAccountLastLogOn.lstUserAccountLastLogOn_Disabled.Add(row)
                Else
                    ClUserAccountLastLogOn.UserAccountLastLogOn_Enabled += 1
                    ClUserAccountLastLogOn.lstUserAccountLastLogOn_Enabled.Add(row)
                End If

            Next

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        ' Sits outside the Try, so the caller gets the list even after a logged exception.
        Return lstClUserAccountLastLogOn

    End Function

    ''' <summary>
    ''' Writes the enabled members of one last-logon group in the same layout as the expiration
    ''' sheet, minus the Account Expires column. It has six columns in total.
    ''' </summary>
    Public Sub InsertUserAccountLastLogOnStatInCell(ByVal xlsxSDFile As SLDocument, ByVal ClUserAccountLastLogOn As ClassUserAccountLastLogOn,
                                               ByVal strReportTitle As String, ByVal intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)

        Try

            Dim intRowIndex As Integer = 0
            Dim intColumnIndex As Integer = 0

            Dim strWorksheetName = "U(" & intUserReportNumber.ToString & ")"
            Dim blnWorksheetExists As Boolean

            Dim intIndex As Integer = 0

            ' A missing sheet is created and selected exactly as in the expiration procedure.
            blnWorksheetExists = xlsxSDFile.SelectWorksheet(strWorksheetName)
            If blnWorksheetExists = 0 Then
                xlsxSDFile.AddWorksheet(strWorksheetName)
            End If

            intRowIndex += 4
            intColumnIndex = 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "#")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "SAM Account Name")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Name")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "E-Mail")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Last Logon")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Description")

            xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stHeaderTableCellStyle)

            ' Only lstUserAccountLastLogOn_Enabled is written; disabled members of the group never
            ' reach this sheet.
            For Each row As ClassUserAttributes In ClUserAccountLastLogOn.lstUserAccountLastLogOn_Enabled
                intRowIndex += 1

                intIndex += 1

                intColumnIndex = 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, intIndex)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.SAMACCOUNTNAME)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.NAME)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.MAIL)
                intColumnIndex += 1
                ' GetLastLogOn receives both attributes, as in the expiration sheet.
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, GetLastLogOn(row.LASTLOGON, row.LASTLOGONTIMESTAMP))
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.DESCRIPTION)

                ' Banding follows the worksheet row, so row 5 is styled odd and row 6 even.
                If intRowIndex Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stOddRowCellStyle)
                End If
            Next

            ' intColumnIndex is 6 here, whether or not the group had members, so the report header
            ' spans six columns.
            Call InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intColumnIndex, 3, intReferenceRow)

            xlsxSDFile.FreezePanes(4, 0)
            ' The filter covers row 4 down to the last member row, or the title row alone when the
            ' group is empty.
            xlsxSDFile.Filter(4, 1, intRowIndex, intColumnIndex)
            xlsxSDFile.AutoFitColumn(1, intColumnIndex)

            ' Same width rule as the expiration sheet: column 1 is fixed at 7, and column 2
            ' becomes 15 when the two fitted widths add up to less than 22.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed; a partly filled sheet is left as it is.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

#Region "User Account LogOn Hours"

    ''' <summary>
    ''' Builds three logon-hours groups, keyed by their description text, and fills them from the
    ''' records. The list is returned even after an exception, holding the rows classified so far.
    ''' </summary>
    Public Function GetUserAccountLogOnHoursInformation(ByVal lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountLogOnHours)

        Dim lstClUserAccountLogOnHours As New List(Of ClassUserAccountLogOnHours)
        Dim strParameter As String

        Try

            Dim ClUserAccountLogOnHours As ClassUserAccountLogOnHours

            Dim TestRiskLevel As ClassRiskLevelAndDescription

            ' Not Defined
            TestRiskLevel = GetTestRiskLevel("USER", "NotDefined", "")
            ' The description is both the label and the lookup key. It must match exactly the
            ' strParameter values assigned in the loop.
            ClUserAccountLogOnHours = New ClassUserAccountLogOnHours With {
                .UserAccountLogOnHours_Description = "LogOn Hours - Not Defined",
                .UserAccountLogOnHours_Enabled = 0,
                .UserAccountLogOnHours_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLogOnHours_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLogOnHours_Enabled_ReportLink = "",
                .lstUserAccountLogOnHours_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLogOnHours_Disabled = 0,
                .UserAccountLogOnHours_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLogOnHours_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLogOnHours_Disabled_ReportLink = "",
                .lstUserAccountLogOnHours_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLogOnHours.Add(ClUserAccountLogOnHours)

            ' Not Restricted
            TestRiskLevel = GetTestRiskLevel("USER", "NotRestricted", "")
            ClUserAccountLogOnHours = New ClassUserAccountLogOnHours With {
                .UserAccountLogOnHours_Description = "LogOn Hours - Not Restricted",
                .UserAccountLogOnHours_Enabled = 0,
                .UserAccountLogOnHours_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLogOnHours_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLogOnHours_Enabled_ReportLink = "",
                .lstUserAccountLogOnHours_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLogOnHours_Disabled = 0,
                .UserAccountLogOnHours_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLogOnHours_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLogOnHours_Disabled_ReportLink = "",
                .lstUserAccountLogOnHours_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLogOnHours.Add(ClUserAccountLogOnHours)

            ' Restricted
            TestRiskLevel = GetTestRiskLevel("USER", "Restricted", "")
            ClUserAccountLogOnHours = New ClassUserAccountLogOnHours With {
                .UserAccountLogOnHours_Description = "LogOn Hours - Restricted",
                .UserAccountLogOnHours_Enabled = 0,
                .UserAccountLogOnHours_Enabled_Risk = TestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountLogOnHours_Enabled_RiskDescription = TestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountLogOnHours_Enabled_ReportLink = "",
                .lstUserAccountLogOnHours_Enabled = New List(Of ClassUserAttributes),
                .UserAccountLogOnHours_Disabled = 0,
                .UserAccountLogOnHours_Disabled_Risk = TestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountLogOnHours_Disabled_RiskDescription = TestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountLogOnHours_Disabled_ReportLink = "",
                .lstUserAccountLogOnHours_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountLogOnHours.Add(ClUserAccountLogOnHours)

            ' Set to empty only once. Each record overwrites it with one of the three description
            ' keys before Find runs.
            strParameter = ""

            For Each row As ClassUserAttributes In lstClUserAttributes

                ' Or evaluates both sides, so LOGONHOURS.Length is read for every record. A record
                ' must therefore carry a non-Nothing string, or the Catch ends the loop. The "0"
                ' test uses the untrimmed value, so " 0" does not match here and falls through to
                ' Restricted.
                If row.LOGONHOURS = "0" Or row.LOGONHOURS.Length = 0 Then
                    strParameter = "LogOn Hours - Not Defined"
                ElseIf row.LOGONHOURS.Trim().ToUpper() = "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" Then
                    strParameter = "LogOn Hours - Not Restricted"
                Else
                    strParameter = "LogOn Hours - Restricted"
                End If

                ' The lambda matches on the description text, so each of the three strParameter
                ' values above finds its group.
                ClUserAccountLogOnHours = lstClUserAccountLogOnHours.Find(Function(x) x.UserAccountLogOnHours_Description = strParameter)

                ' Only a flag value of 1 counts as disabled; any other value goes to the enabled
                ' count and list.
                If row.UAC_02_ACCOUNTDISABLE = 1 Then
                    ClUserAccountLogOnHours.UserAccountLogOnHours_Disabled += 1
                    ClUserAccountLogOnHours.lstUserAccountLogOnHours_Disabled.Add(row)
                Else
                    ClUserAccountLogOnHours.UserAccountLogOnHours_Enabled += 1
                    ClUserAccountLogOnHours.lstUserAccountLogOnHours_Enabled.Add(row)
                End If

            Next

        Catch ex As Exception
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        ' Returned outside the Try, so a logged exception still hands back the groups filled up to
        ' that point.
        Return lstClUserAccountLogOnHours

    End Function

    ''' <summary>
    ''' Writes the enabled members of one logon-hours group in the six-column layout used for the
    ''' last-logon sheet. The logon-hours value itself is not one of the columns.
    ''' </summary>
    Public Sub InsertUserAccountLogOnHoursStatInCell(ByVal xlsxSDFile As SLDocument, ByVal ClUserAccountLogOnHours As ClassUserAccountLogOnHours,
                                               ByVal strReportTitle As String, ByVal intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)

        Try

            Dim intRowIndex As Integer = 0
            Dim intColumnIndex As Integer = 0

            Dim strWorksheetName = "U(" & intUserReportNumber.ToString & ")"
            Dim blnWorksheetExists As Boolean

            Dim intIndex As Integer = 0

            ' A missing sheet is created and selected exactly as in the other two Insert
            ' procedures.
            blnWorksheetExists = xlsxSDFile.SelectWorksheet(strWorksheetName)
            If blnWorksheetExists = 0 Then
                xlsxSDFile.AddWorksheet(strWorksheetName)
            End If

            intRowIndex += 4
            intColumnIndex = 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "#")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "SAM Account Name")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Name")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "E-Mail")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Last Logon")
            intColumnIndex += 1
            xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, "Description")

            xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stHeaderTableCellStyle)

            ' Only lstUserAccountLogOnHours_Enabled is written; disabled members stay in the group
            ' object only.
            For Each row As ClassUserAttributes In ClUserAccountLogOnHours.lstUserAccountLogOnHours_Enabled
                intRowIndex += 1

                intIndex += 1

                intColumnIndex = 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, intIndex)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.SAMACCOUNTNAME)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.NAME)
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.MAIL)
                intColumnIndex += 1
                ' GetLastLogOn fills the Last Logon column, as in the other two sheets.
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, GetLastLogOn(row.LASTLOGON, row.LASTLOGONTIMESTAMP))
                intColumnIndex += 1
                xlsxSDFile.SetCellValue(intRowIndex, intColumnIndex, row.DESCRIPTION)

                ' Row 5 is styled odd and row 6 even, matching the banding of the other sheets.
                If intRowIndex Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intRowIndex, 1, intRowIndex, intColumnIndex, stOddRowCellStyle)
                End If
            Next

            ' intColumnIndex is 6 here, so the report header spans the six table columns.
            Call InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intColumnIndex, 3, intReferenceRow)

            xlsxSDFile.FreezePanes(4, 0)
            ' The filter spans row 4 to the last written row, or just row 4 when there are no
            ' members.
            xlsxSDFile.Filter(4, 1, intRowIndex, intColumnIndex)
            xlsxSDFile.AutoFitColumn(1, intColumnIndex)

            ' Same width rule as the other sheets: column 1 is fixed at 7, and column 2 becomes 15
            ' when the two fitted widths add up to less than 22.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed, leaving whatever was already written in the
            ' sheet.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

End Module
