' Sorts directory user accounts into password-expiry categories and writes the accounts of one
' category into a worksheet table. GetUserAccountPasswordExpiresInformation builds eleven category
' records, each with risk levels from GetTestRiskLevel and empty enabled and disabled counters and
' lists. It then assigns every user to one or two records, based on the never-expire flag and the
' expiration date string, and splits them by the account-disable flag. Records are found by Find
' on their flag and period fields, so the period strings produced in the Select Case must match
' the Period values stored in the records. InsertUserAccountPasswordExpiresStatInCell takes one
' such record and writes its enabled-account list as a styled, filtered table on sheet "U(n)".
' Errors in either routine are logged through InsertErrorLog and not rethrown.
Imports System.ComponentModel
Imports DocumentFormat.OpenXml.Drawing.Diagrams
Imports DocumentFormat.OpenXml.Drawing.Wordprocessing
Imports FontAwesome.Sharp
Imports Microsoft.Data.Sqlite
Imports Microsoft.VisualBasic.ApplicationServices
Imports SourceGrid
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing

Partial Module UsersExecutiveSummary

#Region "Password Expires Tests"

    ''' <summary>
    ''' Returns the category records with their counts and user lists filled in. A caller picks a
    ''' record by its fields or position and can pass it to
    ''' InsertUserAccountPasswordExpiresStatInCell.
    ''' </summary>
    Public Function GetUserAccountPasswordExpiresInformation(ByVal lstClUserAttributes As List(Of PublicVariables.ClassUserAttributes)) As List(Of PublicVariables.ClassUserAccountPasswordExpires)
        ' The result list is created before the Try, so the caller always gets a list. After an
        ' exception it holds the records and counts built up to the failing user.
        GetUserAccountPasswordExpiresInformation = New List(Of PublicVariables.ClassUserAccountPasswordExpires)
        Try
            Dim clUserAccountPasswordExpires As PublicVariables.ClassUserAccountPasswordExpires
            Dim tsWillExpiredTimeSpan As TimeSpan
            Dim clTestRiskLevel As PublicVariables.ClassRiskLevelAndDescription

            ' Summary record for every user that has a parsable expiration date other than "0".
            ' Each such user is also counted in exactly one of the seven period records, so this
            ' record's enabled and disabled counts equal the sums of theirs.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpireFlagSetToExpire", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
            {.UserAccountPasswordExpires_PasswordExpires = True,
            .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "", .UserAccountPasswordExpires_Description = "Password Set To Expire - Expiration Date Set",
            .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' Catches users without the never-expire flag whose PASSWORDEXPIRATIONDATE is "0" or
            ' does not parse as a date.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpireDateNotSet", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = False, .UserAccountPasswordExpires_Period = "", .UserAccountPasswordExpires_Description = "Password Set To Expire - Expiration Date Not Set",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' The only record with PasswordExpires = False, which is how the never-expire branch
            ' below finds it.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpireFlagSetToNotExpire", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = False,
                .UserAccountPasswordExpires_ExpirationDateSet = False, .UserAccountPasswordExpires_Period = "", .UserAccountPasswordExpires_Description = "Password Set To Not Expire",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' Period strings are lookup keys that must equal the values set in the Select Case.
            ' "<= 1" holds dates more than 0 and at most 1 day ahead.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdWillExpireLessEq1Day", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "<= 1", .UserAccountPasswordExpires_Description = "Password Expires In - <= 1 day",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "<= 7" holds dates more than 1 and at most 7 days ahead; a date 3 days ahead has
            ' TotalDays about 3 and lands here.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdWillExpireMore1DayLessEq7Days", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "<= 7", .UserAccountPasswordExpires_Description = "Password Expires In - > 1 day and <= 7 days",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "<= 30" holds dates more than 7 and at most 30 days ahead.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdWillExpireMore7DaysLessEq30Days", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "<= 30", .UserAccountPasswordExpires_Description = "Password Expires In - > 7 day and <= 30 days",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "> 30" holds dates more than 30 days ahead.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdWillExpireMore30Days", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "> 30", .UserAccountPasswordExpires_Description = "Password Expires In - > 30 days",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "<= 0" holds dates from exactly one day ago up to now. TotalDays = -1 fails Is < -1
            ' and matches Is <= 0, so it lands here and not in the next record.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpiredLessEq1Day", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
            {.UserAccountPasswordExpires_PasswordExpires = True,
            .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "<= 0", .UserAccountPasswordExpires_Description = "Password Expired - <= 1 day",
            .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "< -1" holds -7 <= TotalDays < -1; a password that expired 5 days ago gives about -5
            ' and lands here.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpiredMore1DayLessEq7Days", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "< -1", .UserAccountPasswordExpires_Description = "Password Expired - > 1 day and <= 7 days",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "< -7" holds -30 <= TotalDays < -7, so a value of exactly -7 falls to the previous
            ' record.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpiredMore7DaysLessEq30Days", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "< -7", .UserAccountPasswordExpires_Description = "Password Expired - > 7 days and <= 30 days",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' "< -30" holds dates more than 30 days in the past.
            clTestRiskLevel = GetTestRiskLevel("USER", "PwdExpiredMore30Days", "")
            clUserAccountPasswordExpires = New PublicVariables.ClassUserAccountPasswordExpires With
                {.UserAccountPasswordExpires_PasswordExpires = True,
                .UserAccountPasswordExpires_ExpirationDateSet = True, .UserAccountPasswordExpires_Period = "< -30", .UserAccountPasswordExpires_Description = "Password Expired - > 30 days",
                .UserAccountPasswordExpires_Enabled = 0, .UserAccountPasswordExpires_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled, .UserAccountPasswordExpires_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled, .UserAccountPasswordExpires_Enabled_ReportLink = "", .lstUserAccountPasswordExpires_Enabled = New List(Of PublicVariables.ClassUserAttributes),
                .UserAccountPasswordExpires_Disabled = 0, .UserAccountPasswordExpires_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled, .UserAccountPasswordExpires_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled, .UserAccountPasswordExpires_Disabled_ReportLink = "", .lstUserAccountPasswordExpires_Disabled = New List(Of PublicVariables.ClassUserAttributes)}
            GetUserAccountPasswordExpiresInformation.Add(clUserAccountPasswordExpires)

            ' Holds the period key for the current user. It is set to "" before the first lookup
            ' so that lookup matches only the summary record.
            Dim strTestType As String = ""
            ' Each user takes exactly one branch. The never-expire flag is tested first, so such a
            ' user is never placed by date even if a date is present.
            For Each clUserADInformation In lstClUserAttributes
                If clUserADInformation.UAC_17_DONT_EXPIRE_PASSWORD = 1 Then
                    ' Find returns the first matching record, or Nothing if none matches. Nothing
                    ' would raise an exception in the next lines, which the Catch logs, ending the
                    ' loop for the remaining users.
                    clUserAccountPasswordExpires = GetUserAccountPasswordExpiresInformation.Find(Function(Y) Y.UserAccountPasswordExpires_PasswordExpires = False)
                    ' Only the value 1 counts as disabled; any other value counts as enabled. The
                    ' same split is repeated in every branch and feeds both the counter and the
                    ' matching list.
                    If clUserADInformation.UAC_02_ACCOUNTDISABLE = 1 Then
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Disabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Disabled.Add(clUserADInformation)
                    Else
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Enabled.Add(clUserADInformation)
                    End If
                ElseIf clUserADInformation.PASSWORDEXPIRATIONDATE <> "0" And IsDate(clUserADInformation.PASSWORDEXPIRATIONDATE) Then
                    ' Reset needed because strTestType still holds the previous user's period key.
                    strTestType = ""
                    ' Period "" together with ExpirationDateSet = True matches only the first
                    ' record, the "Expiration Date Set" summary.
                    clUserAccountPasswordExpires = GetUserAccountPasswordExpiresInformation.Find(Function(Y) Y.UserAccountPasswordExpires_PasswordExpires = True And Y.UserAccountPasswordExpires_ExpirationDateSet = True And Y.UserAccountPasswordExpires_Period = strTestType)

                    ' First count of this user, in the summary record; the period record below
                    ' gets the second count.
                    If clUserADInformation.UAC_02_ACCOUNTDISABLE = 1 Then
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Disabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Disabled.Add(clUserADInformation)
                    Else
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Enabled.Add(clUserADInformation)
                    End If

                    ' Positive values are days until expiry, negative values days since expiry.
                    ' Now() is read again for each user, so all users are not measured against one
                    ' fixed instant.
                    tsWillExpiredTimeSpan = Convert.ToDateTime(clUserADInformation.PASSWORDEXPIRATIONDATE) - Now()
                    ' The first true Case wins, so the tests must run from the most negative bound
                    ' upward; reordering them would let a wide range swallow a narrower one.
                    ' Example: expired 12 hours ago gives -0.5, which fails < -30, < -7 and < -1
                    ' and matches <= 0.
                    Select Case tsWillExpiredTimeSpan.TotalDays
                        ' Dates more than 30 days in the past.
                        Case Is < -30
                            strTestType = "< -30"
                        Case Is < -7
                            strTestType = "< -7"
                        Case Is < -1
                            strTestType = "< -1"
                        ' Range -1 <= TotalDays <= 0, the record described as expired within a
                        ' day.
                        Case Is <= 0
                            strTestType = "<= 0"

                        ' Reached only for 0 < TotalDays <= 1; expiry in 20 hours gives about 0.83
                        ' and lands here.
                        Case Is <= 1
                            strTestType = "<= 1"
                        Case Is <= 7
                            strTestType = "<= 7"
                        Case Is <= 30
                            strTestType = "<= 30"
                        ' Together with the cases above this covers every Double value, so
                        ' strTestType never stays "" at this point.
                        Case Is > 30
                            strTestType = "> 30"
                    End Select

                    ' Looks up by Period only. The seven period keys are distinct, and none of
                    ' them is "", so the match is unambiguous.
                    clUserAccountPasswordExpires = GetUserAccountPasswordExpiresInformation.Find(Function(Y) Y.UserAccountPasswordExpires_Period = strTestType)
                    ' Second count of the same user, in its period record, with the same enabled
                    ' or disabled split as the summary record.
                    If clUserADInformation.UAC_02_ACCOUNTDISABLE = 1 Then
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Disabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Disabled.Add(clUserADInformation)
                    Else
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Enabled.Add(clUserADInformation)
                    End If
                Else
                    ' Covers users without the never-expire flag whose date is "0", empty or not a
                    ' date.
                    clUserAccountPasswordExpires = GetUserAccountPasswordExpiresInformation.Find(Function(Y) Y.UserAccountPasswordExpires_PasswordExpires = True And Y.UserAccountPasswordExpires_ExpirationDateSet = False)
                    If clUserADInformation.UAC_02_ACCOUNTDISABLE = 1 Then
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Disabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Disabled.Add(clUserADInformation)
                    Else
                        clUserAccountPasswordExpires.UserAccountPasswordExpires_Enabled += 1
                        clUserAccountPasswordExpires.lstUserAccountPasswordExpires_Enabled.Add(clUserADInformation)
                    End If
                End If

            Next


        Catch ex As Exception
            ' Logs the error with the method name and returns the partly filled list without
            ' rethrowing.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
    End Function


    ''' <summary>
    ''' Writes only the enabled-account list of the given record as a table on sheet "U(n)", then
    ''' calls InsertReportHeader_ with the table's column span and intReferenceRow.
    ''' </summary>
    Public Sub InsertUserAccountPasswordExpiresStatInCell(ByVal xlsxSDFile As SLDocument, ByVal ClUserAccountPasswordExpires As PublicVariables.ClassUserAccountPasswordExpires, ByVal strReportTitle As String, ByVal intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)
        Try
            Dim intTempRow As Integer = 0
            Dim intTempColumn As Integer = 0
            ' Sheet name comes from the report number, for example 5 gives "U(5)". If the sheet is
            ' missing it is added, and the following writes go to it.
            Dim strWorksheet As String = "U(" & intUserReportNumber.ToString & ")"
            Dim intNumberOfRecord As Integer = 0

            ' Si la pestaña existe, la selecciona; en caso contrario, la crea
            If xlsxSDFile.SelectWorksheet(strWorksheet) = False Then xlsxSDFile.AddWorksheet(strWorksheet)
            ' Inserta la cabecera de la tabla
            intTempRow += 4
            ' The header row is row 4, which leaves rows 1 to 3 above the table.
            intTempColumn = 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "#")
            intTempColumn += 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "SAM Account Name")
            intTempColumn += 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "Name")
            intTempColumn += 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "E-Mail")
            intTempColumn += 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "Last Logon")
            intTempColumn += 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "Password Expiration Date")
            intTempColumn += 1
            xlsxSDFile.SetCellValue(intTempRow, intTempColumn, "Description")
            ' Applies the header style across columns 1 through 7.
            xlsxSDFile.SetCellStyle(intTempRow, 1, intTempRow, intTempColumn, stHeaderTableCellStyle)

            ' Data rows start at row 5. With an empty list only the header is written, and
            ' intTempColumn stays 7, so the later calls still span seven columns.
            For Each clUserADInformation In ClUserAccountPasswordExpires.lstUserAccountPasswordExpires_Enabled
                intTempRow += 1
                intNumberOfRecord += 1
                intTempColumn = 1
                ' Running number starting at 1, independent of the sheet row.
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, intNumberOfRecord)
                intTempColumn += 1
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, clUserADInformation.SAMACCOUNTNAME)
                intTempColumn += 1
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, clUserADInformation.NAME)
                intTempColumn += 1
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, clUserADInformation.MAIL)
                intTempColumn += 1
                ' The last logon column shows what GetLastLogOn returns for the two logon
                ' attributes.
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, GetLastLogOn(clUserADInformation.LASTLOGON, clUserADInformation.LASTLOGONTIMESTAMP))
                intTempColumn += 1
                ' The expiration date is written as the stored string, not converted to a date
                ' cell.
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, clUserADInformation.PASSWORDEXPIRATIONDATE)
                intTempColumn += 1
                xlsxSDFile.SetCellValue(intTempRow, intTempColumn, clUserADInformation.DESCRIPTION)
                ' Styles alternate by sheet row: the first data row is 5, so it gets the odd
                ' style, row 6 the even style, and so on.
                If intTempRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intTempRow, 1, intTempRow, intTempColumn, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intTempRow, 1, intTempRow, intTempColumn, stOddRowCellStyle)
                End If
            Next


            ' Called after the rows are written, so intTempColumn is the last column, 7. The
            ' freeze at row 4 and the filter from row 4 to the last data row follow.
            InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intTempColumn, 3, intReferenceRow)

            ' Congela el panel para mostrar cabecera
            xlsxSDFile.FreezePanes(4, 0)
            ' Filtros
            xlsxSDFile.Filter(4, 1, intTempRow, intTempColumn)
            ' Auto-fit sets every column from its content, and the column widths are then adjusted
            ' below.
            xlsxSDFile.AutoFitColumn(1, intTempColumn)
            ' Column 1 is always set to 7, and column 2 is set to 15 only when the two fitted
            ' widths sum to less than 22. Example: fitted widths 4 and 12 sum to 16, so column 2
            ' becomes 15; widths 5 and 20 sum to 25, so column 2 keeps 20.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If
        Catch ex As Exception
            ' Logs the error and returns; whatever was already written to the sheet stays in
            ' place.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

#End Region

End Module
