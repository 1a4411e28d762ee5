' Sorts directory user records into failed-logon buckets and writes one bucket's accounts out as a
' spreadsheet table. GetUserAccountFailedLogOnAttemptInformation first creates six bucket objects.
' Each bucket carries enabled and disabled counters, member lists, and a risk level and
' description looked up through SelectRecords.GetTestRiskLevel. It then places every user by the
' age of its last bad password time and, separately, by a nonzero bad password count.
' InsertUserAccountFailedLogOnAttemptStatInCell takes one of those buckets and lists its enabled
' members and then its disabled members on a worksheet named after the report number, with the
' report header added above the table. Both methods log exceptions through InsertErrorLog instead
' of raising them.
Imports System.DirectoryServices.ActiveDirectory
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Wordprocessing
Imports System.Math
Imports DocumentFormat.OpenXml.Drawing.Diagrams
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Net.Security
Imports System.DirectoryServices
Imports System.Diagnostics.Eventing
Imports DocumentFormat.OpenXml.Bibliography
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Data.Sqlite
Imports DocumentFormat.OpenXml.Office2010.Excel
Imports System.Data.SqlClient
Imports System.Management.Instrumentation

Partial Module UsersExecutiveSummary

    ''' <summary>
    ''' Returns six buckets in a fixed order: &lt;= 1 day, &gt; 1 to &lt;= 7 days, &gt; 7 to &lt;=
    ''' 30 days, &gt; 30 days, Never, and Number of Attempts. Each user lands in exactly one of the
    ''' first five. The sixth overlaps them, so a user with a nonzero bad password count is counted
    ''' twice. A bucket's counters always equal the lengths of its matching member lists, because
    ''' both are updated together.
    ''' </summary>
    Public Function GetUserAccountFailedLogOnAttemptInformation(ByVal lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountFailedLogOnAttempt)
        ' Declared outside the Try so that the final assignment still returns whatever buckets
        ' were built before an exception.
        Dim lstClUserAccountFailedLogOnAttempt As New List(Of ClassUserAccountFailedLogOnAttempt)
        Dim clUserAccountFailedLogOnAttempt As ClassUserAccountFailedLogOnAttempt
        Dim clRiskLevelAndDescription As ClassRiskLevelAndDescription
        Dim sPeriod As String
        Try
            ' Each test key fetches the enabled and disabled risk values for one bucket, and the
            ' two sides are stored on separate fields of that bucket.
            clRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "BadPwdTmLessEq1Day", "") 'Last Bad LogOn Attempt <= 1 day
            ' The Period string is the key the classification loop searches for with Find, so it
            ' must match the literal later assigned to sPeriod character for character. Counts
            ' start at zero and report links start empty.
            clUserAccountFailedLogOnAttempt = New ClassUserAccountFailedLogOnAttempt With {
            .UserAccountFailedLogOnAttempt_Period = "<= 1",
            .UserAccountFailedLogOnAttempt_Description = "Failed LogOn Attempts - <= 1 day",
            .UserAccountFailedLogOnAttempt_Description_Enabled = "Failed LogOn Attempts [E] - <= 1 day",
            .UserAccountFailedLogOnAttempt_Description_Disabled = "Failed LogOn Attempts [D] - <= 1 day",
            .UserAccountFailedLogOnAttempt_Enabled = 0,
            .UserAccountFailedLogOnAttempt_Enabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Enabled = New List(Of ClassUserAttributes),
            .UserAccountFailedLogOnAttempt_Disabled = 0,
            .UserAccountFailedLogOnAttempt_Disabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountFailedLogOnAttempt.Add(clUserAccountFailedLogOnAttempt)

            clRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "BadPwdTmMore1DayLessEq7Days", "") 'Last Bad LogOn Attempt > 1 day And <= 7 days
            clUserAccountFailedLogOnAttempt = New ClassUserAccountFailedLogOnAttempt With {
            .UserAccountFailedLogOnAttempt_Period = "<= 7",
            .UserAccountFailedLogOnAttempt_Description = "Failed LogOn Attempts - > 1 day And <= 7 days",
            .UserAccountFailedLogOnAttempt_Description_Enabled = "Failed LogOn Attempts [E] - > 1 day And <= 7 days",
            .UserAccountFailedLogOnAttempt_Description_Disabled = "Failed LogOn Attempts [D] - > 1 day And <= 7 days",
            .UserAccountFailedLogOnAttempt_Enabled = 0,
            .UserAccountFailedLogOnAttempt_Enabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Enabled = New List(Of ClassUserAttributes),
            .UserAccountFailedLogOnAttempt_Disabled = 0,
            .UserAccountFailedLogOnAttempt_Disabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountFailedLogOnAttempt.Add(clUserAccountFailedLogOnAttempt)

            clRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "BadPwdTmMore7DaysLessEq30Days", "") 'Last Bad LogOn Attempt > 7 days And <= 30 days
            clUserAccountFailedLogOnAttempt = New ClassUserAccountFailedLogOnAttempt With {
            .UserAccountFailedLogOnAttempt_Period = "<= 30",
            .UserAccountFailedLogOnAttempt_Description = "Failed LogOn Attempts - > 7 day And <= 30 days",
            .UserAccountFailedLogOnAttempt_Description_Enabled = "Failed LogOn Attempts [E] - > 7 day And <= 30 days",
            .UserAccountFailedLogOnAttempt_Description_Disabled = "Failed LogOn Attempts [D] - > 7 day And <= 30 days",
            .UserAccountFailedLogOnAttempt_Enabled = 0,
            .UserAccountFailedLogOnAttempt_Enabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Enabled = New List(Of ClassUserAttributes),
            .UserAccountFailedLogOnAttempt_Disabled = 0,
            .UserAccountFailedLogOnAttempt_Disabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountFailedLogOnAttempt.Add(clUserAccountFailedLogOnAttempt)

            clRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "BadPwdTmMore30Days", "") 'Last Bad LogOn Attempt > 30 days
            clUserAccountFailedLogOnAttempt = New ClassUserAccountFailedLogOnAttempt With {
            .UserAccountFailedLogOnAttempt_Period = "> 30",
            .UserAccountFailedLogOnAttempt_Description = "Failed LogOn Attempts - > 30 days",
            .UserAccountFailedLogOnAttempt_Description_Enabled = "Failed LogOn Attempts [E] - > 30 days",
            .UserAccountFailedLogOnAttempt_Description_Disabled = "Failed LogOn Attempts [D] - > 30 days",
            .UserAccountFailedLogOnAttempt_Enabled = 0,
            .UserAccountFailedLogOnAttempt_Enabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Enabled = New List(Of ClassUserAttributes),
            .UserAccountFailedLogOnAttempt_Disabled = 0,
            .UserAccountFailedLogOnAttempt_Disabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountFailedLogOnAttempt.Add(clUserAccountFailedLogOnAttempt)

            ' This bucket takes accounts with no usable bad password time: the value "0", an empty
            ' value, or text that IsDate rejects.
            clRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "BadPwdTmNever", "") 'Last Bad LogOn Attempt - Never
            clUserAccountFailedLogOnAttempt = New ClassUserAccountFailedLogOnAttempt With {
            .UserAccountFailedLogOnAttempt_Period = "Never",
            .UserAccountFailedLogOnAttempt_Description = "Failed LogOn Attempts - > Never",
            .UserAccountFailedLogOnAttempt_Description_Enabled = "Failed LogOn Attempts [E] - > Never",
            .UserAccountFailedLogOnAttempt_Description_Disabled = "Failed LogOn Attempts [D] - > Never",
            .UserAccountFailedLogOnAttempt_Enabled = 0,
            .UserAccountFailedLogOnAttempt_Enabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Enabled = New List(Of ClassUserAttributes),
            .UserAccountFailedLogOnAttempt_Disabled = 0,
            .UserAccountFailedLogOnAttempt_Disabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountFailedLogOnAttempt.Add(clUserAccountFailedLogOnAttempt)

            ' Unlike the five period buckets, this one is filled by a separate test on
            ' BADPWDCOUNT, not by elapsed time, so its members also appear in one of the period
            ' buckets.
            clRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "BadPwdCount", "") 'Last Bad LogOn Attempt - Number of Attempts
            clUserAccountFailedLogOnAttempt = New ClassUserAccountFailedLogOnAttempt With {
            .UserAccountFailedLogOnAttempt_Period = "Number of Attempts",
            .UserAccountFailedLogOnAttempt_Description = "Failed LogOn Attempts - > Number of Attempts",
            .UserAccountFailedLogOnAttempt_Description_Enabled = "Failed LogOn Attempts [E] - > Number of Attempts",
            .UserAccountFailedLogOnAttempt_Description_Disabled = "Failed LogOn Attempts [D] - > Number of Attempts",
            .UserAccountFailedLogOnAttempt_Enabled = 0,
            .UserAccountFailedLogOnAttempt_Enabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Enabled,
            .UserAccountFailedLogOnAttempt_Enabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Enabled = New List(Of ClassUserAttributes),
            .UserAccountFailedLogOnAttempt_Disabled = 0,
            .UserAccountFailedLogOnAttempt_Disabled_Risk = clRiskLevelAndDescription.TestRiskLevel_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_RiskDescription = clRiskLevelAndDescription.TestRiskDescription_Disabled,
            .UserAccountFailedLogOnAttempt_Disabled_ReportLink = "",
            .lstUserAccountFailedLogOnAttempt_Disabled = New List(Of ClassUserAttributes)
            }
            lstClUserAccountFailedLogOnAttempt.Add(clUserAccountFailedLogOnAttempt)

            ' Each user is placed in one period bucket and, when BADPWDCOUNT is above zero, also
            ' in the Number of Attempts bucket. The enabled or disabled side is chosen by the same
            ' flag both times.
            For Each clUserAttributes As ClassUserAttributes In lstClUserAttributes
                sPeriod = ""
                ' Or does not short-circuit, so all three tests run. Any of them being true sends
                ' the account to Never, which also keeps Convert.ToDateTime below from receiving
                ' text it cannot parse.
                If clUserAttributes.BADPASSWORDTIME = "0" Or clUserAttributes.BADPASSWORDTIME = "" Or IsDate(clUserAttributes.BADPASSWORDTIME) = False Then
                    sPeriod = "Never"
                Else
                    ' Elapsed time is measured from the local clock at the moment each user is
                    ' processed. A bad password time later than now gives a negative span, which
                    ' falls into <= 1.
                    Dim tsElapsed As TimeSpan = Now - Convert.ToDateTime(clUserAttributes.BADPASSWORDTIME)
                    ' Cases are tried top to bottom and the first match wins, which turns the
                    ' plain upper bounds into ranges. For example, 3.5 days fails <= 1 and matches
                    ' <= 7, 12 days matches <= 30, and 45 days reaches > 30. Exactly 1.0 days
                    ' still counts as <= 1.
                    Select Case tsElapsed.TotalDays
                        Case Is <= 1
                            sPeriod = "<= 1"
                        Case Is <= 7
                            sPeriod = "<= 7"
                        Case Is <= 30
                            sPeriod = "<= 30"
                        Case Is > 30
                            sPeriod = "> 30"
                    End Select
                End If
                ' Every sPeriod value set above has a bucket with the same Period, so Find returns
                ' the bucket created earlier and the increments below change it in place inside
                ' the list.
                clUserAccountFailedLogOnAttempt = lstClUserAccountFailedLogOnAttempt.Find(Function(x) x.UserAccountFailedLogOnAttempt_Period = sPeriod)
                ' Only the value 1 counts as disabled; any other value puts the account on the
                ' enabled side.
                If clUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                    clUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled += 1
                    clUserAccountFailedLogOnAttempt.lstUserAccountFailedLogOnAttempt_Disabled.Add(clUserAttributes)
                Else
                    clUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled += 1
                    clUserAccountFailedLogOnAttempt.lstUserAccountFailedLogOnAttempt_Enabled.Add(clUserAttributes)
                End If
                ' Worked example: take an enabled account with a bad password time ten days ago
                ' and BADPWDCOUNT 2. It has already added one to the enabled count of <= 30, and
                ' here adds one to the enabled count of Number of Attempts. With BADPWDCOUNT 0,
                ' only the <= 30 bucket changes.
                If clUserAttributes.BADPWDCOUNT > 0 Then
                    sPeriod = "Number of Attempts"
                    clUserAccountFailedLogOnAttempt = lstClUserAccountFailedLogOnAttempt.Find(Function(x) x.UserAccountFailedLogOnAttempt_Period = sPeriod)
                    If clUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        clUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Disabled += 1
                        clUserAccountFailedLogOnAttempt.lstUserAccountFailedLogOnAttempt_Disabled.Add(clUserAttributes)
                    Else
                        clUserAccountFailedLogOnAttempt.UserAccountFailedLogOnAttempt_Enabled += 1
                        clUserAccountFailedLogOnAttempt.lstUserAccountFailedLogOnAttempt_Enabled.Add(clUserAttributes)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception, such as one raised during a risk lookup, is logged with the method
            ' name and the list built so far is returned. Buckets that would have been added after
            ' the failure are absent and counts may be partial.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        GetUserAccountFailedLogOnAttemptInformation = lstClUserAccountFailedLogOnAttempt
    End Function

    ''' <summary>
    ''' Writes one bucket as a table on sheet U(n), where n is intUserReportNumber. The table
    ''' heading is on row 4, followed by one row per enabled member and then one per disabled
    ''' member. strReportTitle and intReferenceRow are passed on to InsertReportHeader_ after the
    ''' rows are written.
    ''' </summary>
    Public Sub InsertUserAccountFailedLogOnAttemptStatInCell(ByVal xlsxSDFile As SLDocument, ByVal ClUserAccountFailedLogOnAttempt As ClassUserAccountFailedLogOnAttempt, ByVal strReportTitle As String, ByVal intUserReportNumber As Integer, Optional ByVal intReferenceRow As Integer = 0)
        Dim iRow As Integer
        Dim iCol As Integer
        Dim strSheetNameReferral As String
        Dim intStatNumber As Integer
        Try
            iRow = 0
            iCol = 0
            strSheetNameReferral = "U(" + intUserReportNumber.ToString + ")"
            intStatNumber = 0
            ' Reuses the sheet if it already exists, otherwise creates it. In either case that
            ' sheet becomes the one the following SetCellValue calls write to.
            If xlsxSDFile.SelectWorksheet(strSheetNameReferral) = False Then xlsxSDFile.AddWorksheet(strSheetNameReferral)

            ' Rows 1 to 3 are left for the report header written at the end, so the table heading
            ' lands on row 4.
            iRow += 4   'Blank rows at beginning of table
            iCol = 1
            xlsxSDFile.SetCellValue(iRow, iCol, "#")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "Status")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "SAM Account Name")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "Name")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "E-Mail")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "Last Logon")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "Last Attempt")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "Number of Attempts")
            iCol += 1
            xlsxSDFile.SetCellValue(iRow, iCol, "Description")
            ' After the last heading cell iCol is 9, and each data row also ends with iCol at 9.
            ' The styling, header span, filter and autofit below therefore all cover columns 1 to
            ' 9, even when both member lists are empty.
            xlsxSDFile.SetCellStyle(iRow, 1, iRow, iCol, stHeaderTableCellStyle)

            ' Enabled members are written first and disabled ones after. intStatNumber keeps
            ' running across both loops, so the # column numbers the whole table from 1.
            For Each clUserAttributes As ClassUserAttributes In ClUserAccountFailedLogOnAttempt.lstUserAccountFailedLogOnAttempt_Enabled
                iRow += 1
                intStatNumber += 1
                iCol = 1
                xlsxSDFile.SetCellValue(iRow, iCol, intStatNumber)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, "[E]")
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.SAMACCOUNTNAME)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.NAME)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.MAIL)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, GetLastLogOn(clUserAttributes.LASTLOGON, clUserAttributes.LASTLOGONTIMESTAMP))
                iCol += 1
                ' The bad password time is written exactly as stored, so accounts in the Never
                ' bucket show their raw value, such as "0", in this column.
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.BADPASSWORDTIME)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.BADPWDCOUNT)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.DESCRIPTION)
                ' Banding follows the sheet row number, not the member index. The first data row
                ' is 5, so it takes the odd style, row 6 the even style, and so on.
                If iRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(iRow, 1, iRow, iCol, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(iRow, 1, iRow, iCol, stOddRowCellStyle)
                End If
            Next

            ' Same layout as the enabled loop, except the Status column reads [D]. Because iRow
            ' continues from the enabled rows, the banding carries on without restarting between
            ' the two groups.
            For Each clUserAttributes As ClassUserAttributes In ClUserAccountFailedLogOnAttempt.lstUserAccountFailedLogOnAttempt_Disabled
                iRow += 1
                intStatNumber += 1
                iCol = 1
                xlsxSDFile.SetCellValue(iRow, iCol, intStatNumber)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, "[D]")
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.SAMACCOUNTNAME)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.NAME)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.MAIL)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, GetLastLogOn(clUserAttributes.LASTLOGON, clUserAttributes.LASTLOGONTIMESTAMP))
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.BADPASSWORDTIME)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.BADPWDCOUNT)
                iCol += 1
                xlsxSDFile.SetCellValue(iRow, iCol, clUserAttributes.DESCRIPTION)
                If iRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(iRow, 1, iRow, iCol, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(iRow, 1, iRow, iCol, stOddRowCellStyle)
                End If
            Next

            ' Called after the table is written, with columns 1 to iCol, so the header spans the
            ' table's full width. strUserES, 3 and intReferenceRow are passed through unchanged.
            InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, iCol, 3, intReferenceRow)
            ' Freezes the top four rows, the report header rows plus the table heading, so they
            ' stay visible when scrolling the rows below.
            xlsxSDFile.FreezePanes(4, 0)

            ' The filter range starts at the heading row 4 and ends at the last data row. With no
            ' members, iRow is still 4 and the filter covers only the heading.
            xlsxSDFile.Filter(4, 1, iRow, iCol)
            xlsxSDFile.AutoFitColumn(1, iCol)
            ' After autofit, column 1 is always set to width 7. Column 2 is set to 15 only when
            ' the first two autofit widths add up to less than 22. Example: widths 4 and 10 sum to
            ' 14, giving 7 and 15; widths 5 and 20 sum to 25, so column 2 keeps 20.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' Errors are logged with the Procedure tag, and the workbook keeps whatever cells were
            ' written before the failure.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Module
