' Writes a failed logon report onto a worksheet named after the user report number, as one row per
' failed attempt, newest first. Failed attempts arrive pre-bucketed by year, by year and month, by
' day and by hour, and the nested loops walk those buckets in descending order. The loops pick
' each level's entries by matching the keys of the bucket above. Each detail row joins an attempt
' with the user attributes whose distinguished name matches, and each new day starts with a styled
' day row. Each day's detail rows are grouped and collapsed in the outline, and the sheet gets a
' report header, frozen titles, a filter and fitted column widths.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports SpreadsheetLight

Partial Module UsersExecutiveSummary
    ''' <summary>
    ''' Fills rows from row 4 down on the sheet named U(n). Attempts whose distinguished name has no
    ''' match in lstClUserAttributes are skipped. Any exception is logged and swallowed, so the
    ''' caller gets no error and the sheet may be left partly written.
    ''' </summary>
    Public Sub InsertFailedLogOnAttemptStatInCell(ByVal xlsxSDFile As SLDocument,
                                                  ByVal ClAllFailedLogOnInformation As ClassAllFailedLogOnInformation,
                                                  ByVal lstClUserAttributes As List(Of ClassUserAttributes),
                                                  ByVal strReportTitle As String, ByVal intUserReportNumber As Integer,
                                                  Optional ByVal intReferenceRow As Integer = 0)
        Try
            ' Row and column cursors shared by the header, the day rows and the detail rows; each
            ' write moves them forward.
            Dim intRowPosition As Integer = 0
            Dim intColumnPosition As Integer = 0
            ' For example, a report number of 3 gives the sheet name "U(3)".
            Dim strCurrentUReportNumber As String = "U" & "(" & intUserReportNumber.ToString & ")"

            ' Running count shown in the "#" column; it counts detail rows over the whole sheet
            ' and is not reset when the day changes.
            Dim intTotal As Integer = 0

            Dim ClUserAttributes As ClassUserAttributes

            ' The sheet is only added when selecting it fails, so calling this again for the same
            ' number writes into the existing sheet.
            If xlsxSDFile.SelectWorksheet(strCurrentUReportNumber) = False Then
                xlsxSDFile.AddWorksheet(strCurrentUReportNumber)
            End If

            ' The column titles go on row 4, leaving rows 1 to 3 for the report header. Row 4 is
            ' also where the frozen pane and the filter start.
            intRowPosition += 4
            intColumnPosition = 1
            ' Fourteen titles fill columns 1 to 14. The day-row style below is hard-coded to 14
            ' columns, so adding a column means changing that too.
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "#")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Year")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Month")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Day")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Hour")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "DC")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Status")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "SAM Account Name")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Name")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "E-Mail")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Last Logon in DC")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Last Attempt in DC")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Number of Attempts")
            intColumnPosition += 1
            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "Description")
            'Set Header Style 
            xlsxSDFile.SetCellStyle(intRowPosition, 1, intRowPosition, intColumnPosition, stHeaderTableCellStyle)

            ' The day key of the last day row written. It starts empty, and a built key always
            ' contains hyphens, so the first matched attempt always opens a new day.
            Dim strPreviousYearMonthDay As String = ""
            Dim strCurrentYearMonthDay As String = ""

            ' First and last detail row of the current day's outline group; both stay 0 until the
            ' first day has a detail row, which keeps an empty group from being made.
            Dim intGroupRowFrom As Integer = 0
            Dim intGroupRowTo As Integer = 0

            ' Sorts the caller's year list in place, newest year first, because y is compared
            ' against x.
            ClAllFailedLogOnInformation.lstClFailedLogOnByYear.Sort(
                Function(x, y) (y.FailedLogOn_Year).CompareTo(x.FailedLogOn_Year)
                )

            For Each ClFailedLogOnByYear As ClassFailedLogOnByYear In ClAllFailedLogOnInformation.lstClFailedLogOnByYear

                Dim lstClFailedLogOnByYearMonth As New List(Of ClassFailedLogOnByYearMonth)
                ' FindAll returns a new list holding only this year's months, so sorting it does
                ' not reorder the shared month list.
                lstClFailedLogOnByYearMonth = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonth.FindAll(
                    Function(p) p.FailedLogOn_Year = ClFailedLogOnByYear.FailedLogOn_Year
                    )
                lstClFailedLogOnByYearMonth.Sort(
                    Function(x, y) (y.FailedLogOn_Month).CompareTo(x.FailedLogOn_Month)
                    )

                For Each ClFailedLogOnByYearMonth As ClassFailedLogOnByYearMonth In lstClFailedLogOnByYearMonth
                    Dim lstClFailedLogOnByYearMonthDay As New List(Of ClassFailedLogOnByYearMonthDay)
                    ' Keeps only the days of the current year and month, then sorts them from
                    ' latest to earliest.
                    lstClFailedLogOnByYearMonthDay = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDay.FindAll(
                            Function(p) p.FailedLogOn_Year = ClFailedLogOnByYear.FailedLogOn_Year And
                                    p.FailedLogOn_Month = ClFailedLogOnByYearMonth.FailedLogOn_Month
                        )
                    lstClFailedLogOnByYearMonthDay.Sort(
                        Function(x, y) (y.FailedLogOn_Day).CompareTo(x.FailedLogOn_Day)
                        )


                    For Each ClFailedLogOnByYearMonthDay As ClassFailedLogOnByYearMonthDay In lstClFailedLogOnByYearMonthDay

                        Dim lstClFailedLogOnByYearMonthDayHour As New List(Of ClassFailedLogOnByYearMonthDayHour)
                        ' Keeps only the hours of the current year, month and day, so every
                        ' attempt visited below belongs to the current day.
                        lstClFailedLogOnByYearMonthDayHour = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDayHour.FindAll(
                            Function(p) p.FailedLogOn_Year = ClFailedLogOnByYear.FailedLogOn_Year And
                                    p.FailedLogOn_Month = ClFailedLogOnByYearMonth.FailedLogOn_Month And
                                    p.FailedLogOn_Day = ClFailedLogOnByYearMonthDay.FailedLogOn_Day
                            )
                        lstClFailedLogOnByYearMonthDayHour.Sort(
                            Function(x, y) (y.FailedLogOn_Hour).CompareTo(x.FailedLogOn_Hour)
                            )

                        For Each ClFailedLogOnByYearMonthDayHour As ClassFailedLogOnByYearMonthDayHour In lstClFailedLogOnByYearMonthDayHour
                            ' Each hour bucket holds its own list of user attempts; each attempt
                            ' becomes at most one detail row.
                            For Each ClFailedLogOnUserInformation As ClassFailedLogOnUserInformation In ClFailedLogOnByYearMonthDayHour.lstClFailedLogOnUserInformation
                                Dim intTempListSearchResultsIndexPosition As Integer = -1
                                ' Takes the first user with the same distinguished name. A result
                                ' of -1 means no match, and the attempt is then left out entirely,
                                ' with no row and no count.
                                intTempListSearchResultsIndexPosition = lstClUserAttributes.FindIndex(
                                             Function(p) p.DISTINGUISHEDNAME = ClFailedLogOnUserInformation.DISTINGUISHEDNAME
                                             )

                                If intTempListSearchResultsIndexPosition >= 0 Then
                                    ' The key joins year, month and day as text, for example 2024,
                                    ' 3, 7 gives "2024-3-7". Its only use is to spot a change of day
                                    ' from one row to the next.
                                    strCurrentYearMonthDay = ClFailedLogOnByYearMonthDayHour.FailedLogOn_Year & "-" & ClFailedLogOnByYearMonthDayHour.FailedLogOn_Month & "-" & ClFailedLogOnByYearMonthDayHour.FailedLogOn_Day
                                    ' Same day as the row before: only a detail row is added, and
                                    ' the open group is stretched to cover it.
                                    If strCurrentYearMonthDay = strPreviousYearMonthDay Then
                                        ClUserAttributes = lstClUserAttributes(intTempListSearchResultsIndexPosition)
                                        'Increment the row position
                                        intRowPosition += 1
                                        intTotal += 1
                                        intColumnPosition = 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, intTotal)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Year)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Month)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Day)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Hour)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.DCNAME)
                                        intColumnPosition += 1
                                        ' The status column shows "[D]" when the disable flag
                                        ' equals 1 and "[E]" for any other value.
                                        If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "[D]")
                                        Else
                                            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "[E]")
                                        End If
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.SAMACCOUNTNAME)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.NAME)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.MAIL)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.LASTLOGON_IN_DC)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.BADPASSWORDTIME_IN_DC)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.BADPWDCOUNT_IN_DC)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.DESCRIPTION)

                                        ' Extends the current day's group to this row so that the
                                        ' grouping done later covers every detail row of the day.
                                        intGroupRowTo = intRowPosition
                                    Else
                                        'GroupRows (earlier)
                                        If intGroupRowFrom > 0 And intGroupRowTo > 0 Then
                                            ' Closes the previous day's group before the new day
                                            ' row is written. The cursor still points at that
                                            ' day's last detail row, so intGroupRowTo + 1 is the
                                            ' row the new day row is about to take. For example,
                                            ' detail rows 6 to 8 are grouped and row 9 is
                                            ' collapsed.
                                            xlsxSDFile.GroupRows(intGroupRowFrom, intGroupRowTo)
                                            xlsxSDFile.CollapseRows(intGroupRowTo + 1)
                                        End If

                                        ' The day row holds only year, month and day in columns 2
                                        ' to 4. Its "#" cell stays empty and intTotal is not
                                        ' increased for it.
                                        intRowPosition += 1
                                        intColumnPosition = 2
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Year)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Month)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Day)

                                        'Add Totals Row Style 
                                        xlsxSDFile.SetCellStyle(intRowPosition, 1, intRowPosition, 14, stTotalsRowCellStyle)

                                        ' After the day row, the first attempt of the new day gets
                                        ' its own detail row with the same fourteen columns as the
                                        ' same-day branch.
                                        ClUserAttributes = lstClUserAttributes(intTempListSearchResultsIndexPosition)
                                        'Increment the row position
                                        intRowPosition += 1
                                        intTotal += 1

                                        intColumnPosition = 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, intTotal)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Year)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Month)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Day)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnByYearMonthDayHour.FailedLogOn_Hour)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.DCNAME)
                                        intColumnPosition += 1
                                        If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "[D]")
                                        Else
                                            xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, "[E]")
                                        End If
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.SAMACCOUNTNAME)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.NAME)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.MAIL)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.LASTLOGON_IN_DC)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.BADPASSWORDTIME_IN_DC)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClFailedLogOnUserInformation.BADPWDCOUNT_IN_DC)
                                        intColumnPosition += 1
                                        xlsxSDFile.SetCellValue(intRowPosition, intColumnPosition, ClUserAttributes.DESCRIPTION)

                                        ' The new group starts and ends at this first detail row.
                                        ' The day row above it stays outside the group, so it
                                        ' remains visible when the group collapses.
                                        intGroupRowFrom = intRowPosition
                                        intGroupRowTo = intRowPosition
                                        ' Remembers the day key so that the following attempts of
                                        ' the same day take the same-day branch.
                                        strPreviousYearMonthDay = strCurrentYearMonthDay
                                    End If
                                End If
                            Next
                        Next
                    Next
                Next
            Next

            'GroupRows (last) 
            If intGroupRowFrom > 0 And intGroupRowTo > 0 Then
                ' The last day's group is never closed inside the loop, because no further day
                ' change follows it, so it is grouped and collapsed here.
                xlsxSDFile.GroupRows(intGroupRowFrom, intGroupRowTo)
                xlsxSDFile.CollapseRows(intGroupRowTo + 1)
            End If

            'Insert the report header
            InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intColumnPosition, 3, intReferenceRow)

            ' Freezes the top four rows, the report header area and the column titles, so they
            ' stay in view while scrolling. intColumnPosition ends at 14 whether or not any row
            ' was written, so the header and the filter span all fourteen columns.
            xlsxSDFile.FreezePanes(4, 0)
            ' The filter runs from the title row to the last row written. When no attempt matched,
            ' intRowPosition is still 4, so the filter covers only the titles.
            xlsxSDFile.Filter(4, 1, intRowPosition, intColumnPosition)
            xlsxSDFile.AutoFitColumn(1, intColumnPosition)
            ' Auto-fitting can leave "#" and "Year" too narrow. When their combined width is under
            ' 22, both are set to fixed widths: auto widths of 5 and 10 (total 15) become 7 and
            ' 15. When the total is 22 or more, only the "#" column is reset to 7: 6 and 20 (total
            ' 26) become 7 and 20.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7.0)
                xlsxSDFile.SetColumnWidth(2, 15.0)
            Else
                xlsxSDFile.SetColumnWidth(1, 7.0)
            End If
        Catch ex As Exception
            ' Logs the exception with this method's name and "Procedure" as its kind. The
            ' exception is not rethrown, so the caller carries on with whatever was written before
            ' the failure.
            Call InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub


End Module
