' Sorts user accounts into buckets by how long ago their password was last set, then writes the
' enabled accounts of one bucket as a table on a worksheet.
' GetUserAccountPasswordLastSetInformation builds nine bucket records in a fixed order: seven age
' ranges, one for "must change password at next logon", and one for "attribute not set". Each
' record starts with risk levels and descriptions from GetTestRiskLevel. The method then walks the
' users and adds each one to a single bucket's enabled or disabled count and list.
' InsertUserAccountPasswordLastSetStatInCell takes one of those records and renders its enabled
' list on a sheet named "U(n)". The Period text is the shared key: the seven dated buckets are
' found by matching Period against the strings chosen in the Select Case, so those literals must
' stay identical.
Partial Module UsersExecutiveSummary

''' <summary>
''' Returns the nine buckets in the order they are added below, with counts and member lists filled
''' in. All nine are built before any user is examined. If lstClUserAttributes is Nothing, the loop
''' throws and is caught, so the caller still gets nine buckets with zero counts. An exception in
''' the middle of the loop stops the counting for all remaining users, and the partly filled list is
''' returned.
''' </summary>
Public Function GetUserAccountPasswordLastSetInformation(
    lstClUserAttributes As List(Of PublicVariables.ClassUserAttributes)) As List(Of PublicVariables.ClassUserAccountPasswordLastSet)

    ' The order of the Add calls below is the order in which the buckets come back to the caller.
    Dim lstClUserAccountPasswordLastSet As New List(Of PublicVariables.ClassUserAccountPasswordLastSet)
    Dim ClUserAccountPasswordLastSet As PublicVariables.ClassUserAccountPasswordLastSet
    ' Reused for each bucket. Each GetTestRiskLevel call replaces it before the next record copies
    ' the enabled and disabled risk level and description.
    Dim datePeriodRiskLevelDescription As Global.ADSecurityAssessmentAndAudit.PublicVariables.ClassRiskLevelAndDescription
    Dim diffDate As TimeSpan
    Dim strPeriod As String

    Try
        ' The second argument is the test key that selects this bucket's risk settings. The same
        ' key feeds both the enabled and the disabled risk fields.
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetLessEq1Day", "")
        ' Both flags are False, which marks this as a dated bucket reached only through its Period
        ' text. "<= 1" must match the strPeriod literal set in the Select Case.
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "<= 1",
            .UserAccountPasswordLastSet_Description = "Password Last Set - <= 1 day",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        ' Counts start at 0, and the member lists start empty but not Nothing. The loop below can
        ' therefore increment and Add without further checks.
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This bucket covers more than 1 day up to 7 days. Its lower bound is implied by the
        ' Select Case order, not stored in the record.
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetMore1DayLessEq7Days", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "<= 7",
            .UserAccountPasswordLastSet_Description = "Password Last Set - > 1 day And <= 7 days",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This bucket covers more than 7 days up to 30 days. Its Period "<= 30" is the key the
        ' loop searches for.
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetMore7DaysLessEq30Days", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "<= 30",
            .UserAccountPasswordLastSet_Description = "Password Last Set - > 7 day And <= 30 days",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This bucket covers more than 30 days up to 90 days, keyed by "<= 90".
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetMore30DaysLessEq90Days", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "<= 90",
            .UserAccountPasswordLastSet_Description = "Password Last Set - > 30 day And <= 90 days",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This bucket covers more than 90 days up to 180 days, keyed by "<= 180".
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetMore90DaysLessEq180Days", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "<= 180",
            .UserAccountPasswordLastSet_Description = "Password Last Set - > 90 day And <= 180 days",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This bucket covers more than 180 days up to 365 days, keyed by "<= 365".
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetMore180DaysLessEq1Year", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "<= 365",
            .UserAccountPasswordLastSet_Description = "Password Last Set - > 180 day And <= 1 year",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This is the open-ended top bucket. "> 365" is also the final Case, so every date older
        ' than a year lands here.
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PwdLastSetMore1Year", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "> 365",
            .UserAccountPasswordLastSet_Description = "Password Last Set - > 1 year",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This is the only record with ChangePWDNextLogon True. The loop finds it by that flag
        ' rather than by Period, so its Period text is only a label.
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "UsrMustChangePwdNextLogOn", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = True,
            .UserAccountPasswordLastSet_AttributeNotSet = False,
            .UserAccountPasswordLastSet_Period = "Change Password",
            .UserAccountPasswordLastSet_Description = "Password Last Set - Must Change Password at Next Logon",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' This is the only record with AttributeNotSet True. Two paths reach it: a PWDLASTSET of
        ' "0" on an account whose password never expires, and a PWDLASTSET that is neither "0" nor
        ' a readable date.
        datePeriodRiskLevelDescription = GetTestRiskLevel("USER", "PWDLASTSETAttibuteNotSet", "")
        ClUserAccountPasswordLastSet = New PublicVariables.ClassUserAccountPasswordLastSet With {
            .UserAccountPasswordLastSet_ChangePWDNextLogon = False,
            .UserAccountPasswordLastSet_AttributeNotSet = True,
            .UserAccountPasswordLastSet_Period = "Not Set",
            .UserAccountPasswordLastSet_Description = "Password Last Set - Attribute Not Set",
            .UserAccountPasswordLastSet_Enabled = 0,
            .UserAccountPasswordLastSet_Enabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Enabled,
            .UserAccountPasswordLastSet_Enabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Enabled,
            .UserAccountPasswordLastSet_Enabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Enabled = New List(Of PublicVariables.ClassUserAttributes),
            .UserAccountPasswordLastSet_Disabled = 0,
            .UserAccountPasswordLastSet_Disabled_Risk = datePeriodRiskLevelDescription.TestRiskLevel_Disabled,
            .UserAccountPasswordLastSet_Disabled_RiskDescription = datePeriodRiskLevelDescription.TestRiskDescription_Disabled,
            .UserAccountPasswordLastSet_Disabled_ReportLink = "",
            .lstUserAccountPasswordLastSet_Disabled = New List(Of PublicVariables.ClassUserAttributes)
        }
        lstClUserAccountPasswordLastSet.Add(ClUserAccountPasswordLastSet)

        ' Each user goes into exactly one bucket through this three-way If. Within that bucket,
        ' the user goes into exactly one of the enabled or disabled count-and-list pairs.
        For Each ClUserAttributes In lstClUserAttributes
            strPeriod = ""
            ' PWDLASTSET is compared as text. Only the exact string "0" takes this branch.
            If ClUserAttributes.PWDLASTSET = "0" Then
                ' --- Must Change Password at Next Logon
                If ClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                    ' --- Password set not to never expire
                    ClUserAccountPasswordLastSet = lstClUserAccountPasswordLastSet.Find(Function(Y) Y.UserAccountPasswordLastSet_ChangePWDNextLogon = True And Y.UserAccountPasswordLastSet_AttributeNotSet = False)
                    ' An account counts as disabled only when UAC_02_ACCOUNTDISABLE is 1. Every
                    ' other value counts as enabled.
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Disabled += 1
                        ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Disabled.Add(ClUserAttributes)
                    Else
                        ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled += 1
                        ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Enabled.Add(ClUserAttributes)
                    End If
                Else
                    ' --- Password never expire
                    ClUserAccountPasswordLastSet = lstClUserAccountPasswordLastSet.Find(Function(Y) Y.UserAccountPasswordLastSet_ChangePWDNextLogon = False And Y.UserAccountPasswordLastSet_AttributeNotSet = True)
                    ' With "0" and the never-expire flag set, the account goes into the
                    ' attribute-not-set bucket, not the must-change bucket.
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Disabled += 1
                        ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Disabled.Add(ClUserAttributes)
                    Else
                        ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled += 1
                        ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Enabled.Add(ClUserAttributes)
                    End If
                End If
            ElseIf IsDate(ClUserAttributes.PWDLASTSET) Then
                ' --- check the PWD Last Set date
                diffDate = Now - Convert.ToDateTime(ClUserAttributes.PWDLASTSET)
                ' Cases are tested top-down and the first match wins, so each upper bound also
                ' acts as the next bucket's lower bound. For example, a password set 10.4 days ago
                ' fails "<= 1" and "<= 7", then matches "<= 30". A value of 1.2 days falls into
                ' "<= 7". A future date gives a negative total, which lands in "<= 1". The final
                ' "> 365" covers everything left, so strPeriod always receives one of the seven
                ' Period keys.
                Select Case diffDate.TotalDays
                    Case <= 1
                        strPeriod = "<= 1"
                    Case <= 7
                        strPeriod = "<= 7"
                    Case <= 30
                        strPeriod = "<= 30"
                    Case <= 90
                        strPeriod = "<= 90"
                    Case <= 180
                        strPeriod = "<= 180"
                    Case <= 365
                        strPeriod = "<= 365"
                    Case > 365
                        strPeriod = "> 365"
                End Select
                ' Find returns the first record whose Period equals strPeriod. If a Period literal
                ' and a Case literal ever differ, Find returns Nothing. The increment then throws,
                ' and the Catch ends the whole loop.
                ClUserAccountPasswordLastSet = lstClUserAccountPasswordLastSet.Find(Function(Y) Y.UserAccountPasswordLastSet_Period = strPeriod)
                If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                    ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Disabled += 1
                    ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Disabled.Add(ClUserAttributes)
                Else
                    ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled += 1
                    ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Enabled.Add(ClUserAttributes)
                End If
            Else
                ' The fallback for text that is neither "0" nor a date, for example an empty
                ' value, is the attribute-not-set bucket.
                ClUserAccountPasswordLastSet = lstClUserAccountPasswordLastSet.Find(Function(Y) Y.UserAccountPasswordLastSet_ChangePWDNextLogon = False And Y.UserAccountPasswordLastSet_AttributeNotSet = True)
                If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                    ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Disabled += 1
                    ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Disabled.Add(ClUserAttributes)
                Else
                    ClUserAccountPasswordLastSet.UserAccountPasswordLastSet_Enabled += 1
                    ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Enabled.Add(ClUserAttributes)
                End If
            End If
        Next

    Catch ex As Exception
        ' The error is logged under this method's name and not rethrown, so execution continues to
        ' the Return with whatever was counted so far.
        InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
    End Try

    ' Returned even after an error. The nine records exist whenever the construction steps
    ' completed.
    Return lstClUserAccountPasswordLastSet

End Function


''' <summary>
''' Writes only the enabled-account list of the given bucket; the disabled list is not rendered
''' here. The table header goes on row 4 and the data rows start at row 5. Rows 1 to 3 are filled
''' afterwards by InsertReportHeader_, which receives intReferenceRow unchanged. Errors are logged
''' and the sheet is left as far as it got.
''' </summary>
Public Sub InsertUserAccountPasswordLastSetStatInCell(xlsxSDFile As SpreadsheetLight.SLDocument,
    ClUserAccountPasswordLastSet As PublicVariables.ClassUserAccountPasswordLastSet,
    strReportTitle As String,
    intUserReportNumber As Integer,
    Optional intReferenceRow As Integer = 0)

    Dim intCurrentRow As Integer
    Dim intCurrentColumn As Integer
    Dim strWorkSheetNAme As String
    Dim intCount As Integer

    Try
        intCurrentRow = 0
        intCurrentColumn = 0
        ' The sheet name is built from the report number, so number 3 gives "U(3)". Calls with the
        ' same number write into the same sheet.
        strWorkSheetNAme = "U(" & intUserReportNumber.ToString & ")"
        intCount = 0

        ' If the sheet is not there yet, it is added. Either path leaves it as the sheet that the
        ' following cell writes go to.
        If xlsxSDFile.SelectWorksheet(strWorkSheetNAme) = False Then
            xlsxSDFile.AddWorksheet(strWorkSheetNAme)
        End If

        ' Row 4 holds the column headings. The three rows above are left free for the report
        ' header written later.
        intCurrentRow += 4
        intCurrentColumn = 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "#")
        intCurrentColumn += 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "SAM Account Name")
        intCurrentColumn += 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Name")
        intCurrentColumn += 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "E-Mail")
        intCurrentColumn += 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Last Logon")
        intCurrentColumn += 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Password Last Set")
        intCurrentColumn += 1
        xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Description")
        ' The header style is applied over columns 1 to 7, the last column written in this row.
        xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stHeaderTableCellStyle)
        ' Rows are numbered from 1 in the "#" column through intCount. The row number on the sheet
        ' is intCount + 4.
        For Each ClUserAttributes In ClUserAccountPasswordLastSet.lstUserAccountPasswordLastSet_Enabled
            intCurrentRow += 1
            intCount += 1
            intCurrentColumn = 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, intCount)
            intCurrentColumn += 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, ClUserAttributes.SAMACCOUNTNAME)
            intCurrentColumn += 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, ClUserAttributes.NAME)
            intCurrentColumn += 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, ClUserAttributes.MAIL)
            intCurrentColumn += 1
            ' The Last Logon value comes from GetLastLogOn, which combines the two last-logon
            ' attributes into one cell value.
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))
            intCurrentColumn += 1
            ' PWDLASTSET is written as the raw stored text, so a "0" or an empty value appears
            ' exactly as held.
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, ClUserAttributes.PWDLASTSET)
            intCurrentColumn += 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, ClUserAttributes.DESCRIPTION)
            ' Striping follows the sheet row number, not intCount. The first data row, 5, is odd
            ' and gets the odd style; row 6 gets the even style.
            If intCurrentRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stOddRowCellStyle)
            End If
        Next
        ' Written after the data because it needs the final column count. intCurrentColumn is 7
        ' here even for an empty list, since the heading row already advanced it to 7.
        InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intCurrentColumn, 3, intReferenceRow)
        ' Freezing at row 4 keeps the report header and the column headings visible while
        ' scrolling.
        xlsxSDFile.FreezePanes(4, 0)
        ' The filter spans from the heading row to the last data row. With an empty list,
        ' intCurrentRow is still 4, so the range covers only the headings.
        xlsxSDFile.Filter(4, 1, intCurrentRow, intCurrentColumn)
        ' Autofit runs over all seven table columns before the two manual width adjustments below.
        xlsxSDFile.AutoFitColumn(1, intCurrentColumn)
        ' If the autofit widths of columns 1 and 2 add up to less than 22, column 1 is set to 7
        ' and column 2 to 15. For example, widths of 5 and 12 give 17, so they become 7 and 15.
        ' Widths of 6 and 20 give 26, so only column 1 changes, to 7, and column 2 keeps 20.
        If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
            xlsxSDFile.SetColumnWidth(1, 7)
            xlsxSDFile.SetColumnWidth(2, 15)

        Else
            xlsxSDFile.SetColumnWidth(1, 7)

        End If


    Catch ex As Exception
        ' The error is logged as a procedure failure under this method's name and not rethrown.
        ' The caller continues with whatever was already written to the sheet.
        InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
    End Try

End Sub


End Module
