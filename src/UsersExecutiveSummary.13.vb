' Sorts directory user records into age buckets: by time since creation (WHENCREATED) and by time
' since last change (WHENCHANGED). Each bucket has separate counts and user lists for enabled and
' disabled accounts. Each Get function first builds seven buckets in a fixed order, each with risk
' text from SelectRecords.GetTestRiskLevel. It then classifies every user into exactly one bucket
' by matching a period string. Each Insert procedure takes one bucket and writes its enabled users
' as a styled, filtered table on a worksheet named "U(n)" of a SpreadsheetLight document. Every
' method catches its own exceptions, logs them through InsertRecords.InsertErrorLog and returns
' normally.
Imports System.DirectoryServices
Imports System.Security.Principal
Imports Microsoft.Data.Sqlite
Imports System.Runtime.InteropServices
Imports SpreadsheetLight
Partial Module UsersExecutiveSummary


#Region "User Account Created"
    ''' <summary>
    ''' Returns seven creation-age buckets in this order: "&lt;= 1", "&lt;= 7", "&lt;= 30", "&lt;=
    ''' 90", "&lt;= 180", "&gt; 180" and "Not Set". Every user in lstClUserAttributes is counted
    ''' once, in the enabled or disabled half of one bucket. An empty input list yields the seven
    ''' buckets with zero counts and empty lists.
    ''' </summary>
    Public Function GetUserAccountCreatedInformation(lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountCreated)

        ' Assigning the function name first means the partly built list, not Nothing, is returned
        ' if the Try block throws and the Catch swallows the exception.
        GetUserAccountCreatedInformation = New List(Of ClassUserAccountCreated)

        Try
            Dim ClUserAccountCreated As ClassUserAccountCreated
            Dim ClTestRiskLevel As ClassRiskLevelAndDescription
            ' One risk lookup per bucket: the "USER" category and a bucket-specific key supply the
            ' enabled and disabled risk levels and descriptions, so a call makes seven lookups.
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserCreatedLessEq1Day", "")
            ' _Period is the key the loop below matches with Find. The user lists are created here
            ' because ClassUserAccountCreated leaves them Nothing, and the Add calls in the loop
            ' rely on them existing.
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "<= 1",
                                                                                 .UserAccountCreated_Description = "Created - <= 1 day",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}
            ' Buckets are appended from newest to oldest, so the returned list keeps that order
            ' for whoever reads it.
            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserCreatedMore1DayLessEq7Days", "")
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "<= 7",
                                                                                 .UserAccountCreated_Description = "Created - > 1 day And <= 7 days",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserCreatedMore7DaysLessEq30Days", "")
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "<= 30",
                                                                                 .UserAccountCreated_Description = "Created - > 7 day And <= 30 days",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserCreatedMore30DaysLessEq90Days", "")
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "<= 90",
                                                                                 .UserAccountCreated_Description = "Created - > 30 day And <= 90 days",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserCreatedMore90DaysLessEq180Days", "")
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "<= 180",
                                                                                 .UserAccountCreated_Description = "Created - > 90 day And <= 180 days",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserCreatedMore180Days", "")
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "> 180",
                                                                                 .UserAccountCreated_Description = "Created - > 180 days",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}

            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)
            ' Catch-all bucket for accounts whose creation date is missing or cannot be parsed.
            ' Without it, Find would return Nothing for such users and the increment below would
            ' throw.
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "WHENCREATEDAttibuteNotSet", "")
            ClUserAccountCreated = New ClassUserAccountCreated With {.UserAccountCreated_Period = "Not Set",
                                                                                 .UserAccountCreated_Description = "Created - Attribute Not Set",
                                                                                 .UserAccountCreated_Enabled = 0,
                                                                                 .UserAccountCreated_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountCreated_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountCreated_Enabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountCreated_Disabled = 0,
                                                                                 .UserAccountCreated_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountCreated_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountCreated_Disabled_ReportLink = "",
                                                                                 .lstUserAccountCreated_Disabled = New List(Of ClassUserAttributes)}

            GetUserAccountCreatedInformation.Add(ClUserAccountCreated)

            ' Declared once outside the loop, but every path through the If below assigns it, so
            ' no value carries over from the previous user.
            Dim strUserAccountCreatedPeriod As String = ""
            For Each UserAttributes In lstClUserAttributes
                ' Or evaluates all three tests. A Nothing value compares equal to "" in VB string
                ' comparison, and IsDate rejects any unparsable text, so these cases all land in
                ' "Not Set".
                If UserAttributes.WHENCREATED = "0" Or UserAttributes.WHENCREATED = "" Or Not IsDate(UserAttributes.WHENCREATED) Then
                    strUserAccountCreatedPeriod = "Not Set"
                Else
                    Dim DaysDiff As Double
                    ' The age is measured from the local current time, read again for each user.
                    ' Convert.ToDateTime parses the stored text with the current culture's date
                    ' rules.
                    Dim d1 As Date = Now
                    Dim d2 As Date = Convert.ToDateTime(UserAttributes.WHENCREATED)
                    Dim t As TimeSpan = d1 - d2
                    DaysDiff = t.TotalDays
                    ' Age is measured in fractional days, and the first true test wins. For
                    ' example, an account created 10.5 days ago fails <= 1 and <= 7 but passes <=
                    ' 30. Exactly 7.0 days still counts as "<= 7". A creation time in the future
                    ' gives a negative value and lands in "<= 1".
                    If DaysDiff <= 1 Then
                        strUserAccountCreatedPeriod = "<= 1"
                    ElseIf DaysDiff <= 7 Then
                        strUserAccountCreatedPeriod = "<= 7"
                    ElseIf DaysDiff <= 30 Then
                        strUserAccountCreatedPeriod = "<= 30"
                    ElseIf DaysDiff <= 90 Then
                        strUserAccountCreatedPeriod = "<= 90"
                    ElseIf DaysDiff <= 180 Then
                        strUserAccountCreatedPeriod = "<= 180"
                    ElseIf DaysDiff > 180 Then
                        strUserAccountCreatedPeriod = "> 180"
                    End If
                End If
                ' The lambda compares against the period just computed. Because the strings
                ' assigned above and the _Period keys match exactly, Find always returns a bucket
                ' here. If either set of strings changes without the other, Find returns Nothing,
                ' and the next line throws into the Catch, which stops classification for all
                ' later users.
                ClUserAccountCreated = GetUserAccountCreatedInformation.Find(Function(x) x.UserAccountCreated_Period = strUserAccountCreatedPeriod)

                ' Only the value 1 counts as disabled; any other value of UAC_02_ACCOUNTDISABLE is
                ' treated as enabled. The count and the list are updated in the same branch, so
                ' each count matches its list's Count.
                If UserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                    ClUserAccountCreated.UserAccountCreated_Disabled += 1
                    ClUserAccountCreated.lstUserAccountCreated_Disabled.Add(UserAttributes)
                Else
                    ClUserAccountCreated.UserAccountCreated_Enabled += 1
                    ClUserAccountCreated.lstUserAccountCreated_Enabled.Add(UserAttributes)
                End If
            Next

        Catch ex As Exception
            ' Logs the method name with the kind "Function"; the caller receives the list as built
            ' up to the failure.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
    End Function
    ''' <summary>
    ''' Writes the enabled users of one creation bucket as a table; the bucket's disabled list is
    ''' not read here. The table lands on worksheet "U(n)", which is created if absent.
    ''' intReferenceRow is passed through to InsertReportHeader_ unchanged.
    ''' </summary>
    Public Sub InsertUserAccountCreatedStatInCell(xlsxSDFile As SLDocument, ClUserAccountCreated As ClassUserAccountCreated,
                                                 strReportTitle As String, intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)
        Try
            Dim intCurrentRow As Integer = 0
            Dim intCurrentColumn As Integer = 0
            Dim strWorksheetName As String
            ' For intUserReportNumber = 3 the sheet is "U(3)". SelectWorksheet returns False when
            ' no such sheet exists, and AddWorksheet then creates it so the cell writes below go
            ' to that sheet. An existing sheet of that name is reused, and its cells are
            ' overwritten from row 4 down.
            strWorksheetName = "U(" & intUserReportNumber.ToString & ")"
            Dim intCounter As Integer = 0
            If xlsxSDFile.SelectWorksheet(strWorksheetName) = False Then
                xlsxSDFile.AddWorksheet(strWorksheetName)
            End If

            ' The column headings go on row 4, leaving rows 1 to 3 for the report header that
            ' InsertReportHeader_ writes after the rows are known.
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
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Created")
            intCurrentColumn += 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Description")
            ' Applies the header style across columns 1 to 7, the seven headings just written.
            xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stHeaderTableCellStyle)
            ' After the headings intCurrentColumn is 7, and every row below ends at 7 as well. So
            ' for an empty list the later header, filter and autofit calls still span seven
            ' columns, and the filter covers only row 4.
            For Each UserAccountCreated In ClUserAccountCreated.lstUserAccountCreated_Enabled

                intCurrentRow += 1
                intCounter += 1
                intCurrentColumn = 1
                ' intCounter numbers the users 1, 2, 3 in list order, independent of the sheet
                ' row.
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, intCounter)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountCreated.SAMACCOUNTNAME)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountCreated.NAME)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountCreated.MAIL)
                intCurrentColumn += 1
                ' The Last Logon cell takes GetLastLogOn's result from both last-logon attributes,
                ' not either raw attribute.
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, GetLastLogOn(UserAccountCreated.LASTLOGON, UserAccountCreated.LASTLOGONTIMESTAMP))
                intCurrentColumn += 1
                ' WHENCREATED is written as the stored text, not as a parsed date.
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountCreated.WHENCREATED)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountCreated.DESCRIPTION)
                ' Striping follows the sheet row, not intCounter. The first user sits on row 5,
                ' which is odd and gets the odd style; the second sits on row 6 and gets the even
                ' style.
                If intCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stOddRowCellStyle)
                End If
            Next
            ' The header is written last so it can span columns 1 to the final intCurrentColumn,
            ' which is 7.
            InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intCurrentColumn, 3, intReferenceRow)
            ' Freezes rows 1 to 4, so the report header and the column headings stay visible while
            ' scrolling.
            xlsxSDFile.FreezePanes(4, 0)
            ' The filter range starts at the heading row and ends at the last written row. With 12
            ' users it runs from row 4 to row 16.
            xlsxSDFile.Filter(4, 1, intCurrentRow, intCurrentColumn)
            xlsxSDFile.AutoFitColumn(1, intCurrentColumn)

            ' Autofit may leave the first two columns narrow. If their widths sum below 22, for
            ' example 4 + 12 = 16, they are set to 7 and 15. Otherwise only column 1 is reset to
            ' 7, so an autofitted 5 + 30 keeps column 2 at 30.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' Logged with the kind "Procedure". Cells written before the failure stay in the
            ' document.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
#End Region

#Region "User Account Changed"
    ''' <summary>
    ''' Mirrors GetUserAccountCreatedInformation, but ages accounts by WHENCHANGED and looks up the
    ''' "UserChanged..." and "WHENCHANGEDAttibuteNotSet" risk keys. It returns seven buckets in this
    ''' order: "&lt;= 1", "&lt;= 7", "&lt;= 30", "&lt;= 90", "&lt;= 180", "&gt; 180" and "Not Set".
    ''' Each user lands in exactly one half of one bucket.
    ''' </summary>
    Public Function GetUserAccountChangedInformation(lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountChanged)

        ' Set before the Try so that a failure partway through still returns the buckets and
        ' counts built so far.
        GetUserAccountChangedInformation = New List(Of ClassUserAccountChanged)

        Try
            Dim ClUserAccountChanged As ClassUserAccountChanged
            Dim ClTestRiskLevel As ClassRiskLevelAndDescription
            ' Each GetTestRiskLevel call fills both the enabled and the disabled risk fields of
            ' the bucket built right after it.
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserChangedLessEq1Day", "")
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "<= 1",
                                                                                 .UserAccountChanged_Description = "Changed - <= 1 day",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}
            ' Each bucket is appended right after it is built, so the list order matches the order
            ' of construction.
            GetUserAccountChangedInformation.Add(ClUserAccountChanged)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserChangedMore1DayLessEq7Days", "")
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "<= 7",
                                                                                 .UserAccountChanged_Description = "Changed - > 1 day And <= 7 days",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountChangedInformation.Add(ClUserAccountChanged)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserChangedMore7DaysLessEq30Days", "")
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "<= 30",
                                                                                 .UserAccountChanged_Description = "Changed - > 7 day And <= 30 days",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountChangedInformation.Add(ClUserAccountChanged)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserChangedMore30DaysLessEq90Days", "")
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "<= 90",
                                                                                 .UserAccountChanged_Description = "Changed - > 30 day And <= 90 days",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountChangedInformation.Add(ClUserAccountChanged)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserChangedMore90DaysLessEq180Days", "")
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "<= 180",
                                                                                 .UserAccountChanged_Description = "Changed - > 90 day And <= 180 days",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}
            GetUserAccountChangedInformation.Add(ClUserAccountChanged)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "UserChangedMore180Days", "")
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "> 180",
                                                                                 .UserAccountChanged_Description = "Changed - > 180 days",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}

            GetUserAccountChangedInformation.Add(ClUserAccountChanged)
            ClTestRiskLevel = SelectRecords.GetTestRiskLevel("USER", "WHENCHANGEDAttibuteNotSet", "")
            ' Receives users whose WHENCHANGED is empty, "0" or not a date, so the Find below
            ' never comes back empty for them.
            ClUserAccountChanged = New ClassUserAccountChanged With {.UserAccountChanged_Period = "Not Set",
                                                                                 .UserAccountChanged_Description = "Changed - Attribute Not Set",
                                                                                 .UserAccountChanged_Enabled = 0,
                                                                                 .UserAccountChanged_Enabled_Risk = ClTestRiskLevel.TestRiskLevel_Enabled,
                                                                                 .UserAccountChanged_Enabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Enabled,
                                                                                 .UserAccountChanged_Enabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Enabled = New List(Of ClassUserAttributes),
                                                                                 .UserAccountChanged_Disabled = 0,
                                                                                 .UserAccountChanged_Disabled_Risk = ClTestRiskLevel.TestRiskLevel_Disabled,
                                                                                 .UserAccountChanged_Disabled_RiskDescription = ClTestRiskLevel.TestRiskDescription_Disabled,
                                                                                 .UserAccountChanged_Disabled_ReportLink = "",
                                                                                 .lstUserAccountChanged_Disabled = New List(Of ClassUserAttributes)}

            GetUserAccountChangedInformation.Add(ClUserAccountChanged)

            ' Reassigned on every iteration by one of the branches below before the lambda reads
            ' it.
            Dim strUserAccountChangedPeriod As String = ""
            For Each UserAttributes In lstClUserAttributes
                ' Same three tests as for creation: a Nothing or empty string, the literal "0",
                ' and any text IsDate rejects all map to "Not Set".
                If UserAttributes.WHENCHANGED = "0" Or UserAttributes.WHENCHANGED = "" Or Not IsDate(UserAttributes.WHENCHANGED) Then
                    strUserAccountChangedPeriod = "Not Set"
                Else
                    Dim DaysDiff As Double
                    ' Each user's age is taken against Now read in that iteration, so users late
                    ' in a long list are measured against a slightly later time.
                    Dim d1 As Date = Now
                    Dim d2 As Date = Convert.ToDateTime(UserAttributes.WHENCHANGED)
                    Dim t As TimeSpan = d1 - d2
                    DaysDiff = t.TotalDays
                    ' Example: changed 95.3 days ago fails each test up to <= 90 and passes <=
                    ' 180, giving "<= 180". A value of exactly 1.0 stays in "<= 1".
                    If DaysDiff <= 1 Then
                        strUserAccountChangedPeriod = "<= 1"
                    ElseIf DaysDiff <= 7 Then
                        strUserAccountChangedPeriod = "<= 7"
                    ElseIf DaysDiff <= 30 Then
                        strUserAccountChangedPeriod = "<= 30"
                    ElseIf DaysDiff <= 90 Then
                        strUserAccountChangedPeriod = "<= 90"
                    ElseIf DaysDiff <= 180 Then
                        strUserAccountChangedPeriod = "<= 180"
                    ElseIf DaysDiff > 180 Then
                        strUserAccountChangedPeriod = "> 180"
                    End If
                End If
                ' Matches the computed string against each bucket's _Period key. These strings
                ' must stay identical to the keys set in the initializers above.
                ClUserAccountChanged = GetUserAccountChangedInformation.Find(Function(x) x.UserAccountChanged_Period = strUserAccountChangedPeriod)

                ' A flag value of 1 files the user under disabled; every other value, including 0,
                ' files it under enabled, and the count rises in step with the list.
                If UserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                    ClUserAccountChanged.UserAccountChanged_Disabled += 1
                    ClUserAccountChanged.lstUserAccountChanged_Disabled.Add(UserAttributes)
                Else
                    ClUserAccountChanged.UserAccountChanged_Enabled += 1
                    ClUserAccountChanged.lstUserAccountChanged_Enabled.Add(UserAttributes)
                End If
            Next

        Catch ex As Exception
            ' The exception is logged under this method's name and not rethrown.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
    End Function
    ''' <summary>
    ''' Same layout as InsertUserAccountCreatedStatInCell, but the sixth column holds WHENCHANGED.
    ''' Only the bucket's enabled list is written to worksheet "U(n)".
    ''' </summary>
    Public Sub InsertUserAccountChangedStatInCell(xlsxSDFile As SLDocument, ClUserAccountChanged As ClassUserAccountChanged,
                                                 strReportTitle As String, intUserReportNumber As Integer, Optional intReferenceRow As Integer = 0)
        Try
            Dim intCurrentRow As Integer = 0
            Dim intCurrentColumn As Integer = 0
            Dim strWorksheetName As String
            ' Uses the same "U(n)" naming, so calling both Insert procedures with the same report
            ' number writes to one sheet, and the second call overwrites the first call's cells.
            strWorksheetName = "U(" & intUserReportNumber.ToString & ")"
            Dim intCounter As Integer = 0
            If xlsxSDFile.SelectWorksheet(strWorksheetName) = False Then
                xlsxSDFile.AddWorksheet(strWorksheetName)
            End If

            ' Headings on row 4; rows 1 to 3 are filled by InsertReportHeader_ after the loop.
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
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Changed")
            intCurrentColumn += 1
            xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, "Description")
            xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stHeaderTableCellStyle)
            ' Each user takes one row below the headings, numbered from 1 in column 1.
            For Each UserAccountChanged In ClUserAccountChanged.lstUserAccountChanged_Enabled

                intCurrentRow += 1
                intCounter += 1
                intCurrentColumn = 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, intCounter)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountChanged.SAMACCOUNTNAME)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountChanged.NAME)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountChanged.MAIL)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, GetLastLogOn(UserAccountChanged.LASTLOGON, UserAccountChanged.LASTLOGONTIMESTAMP))
                intCurrentColumn += 1
                ' The Changed column shows the stored WHENCHANGED text as is.
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountChanged.WHENCHANGED)
                intCurrentColumn += 1
                xlsxSDFile.SetCellValue(intCurrentRow, intCurrentColumn, UserAccountChanged.DESCRIPTION)
                ' The first data row is row 5, which is odd, so it takes the odd style; rows then
                ' alternate.
                If intCurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(intCurrentRow, 1, intCurrentRow, intCurrentColumn, stOddRowCellStyle)
                End If
            Next
            ' Called after the loop so the header spans the final column count of 7.
            InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, intCurrentColumn, 3, intReferenceRow)
            xlsxSDFile.FreezePanes(4, 0)
            xlsxSDFile.Filter(4, 1, intCurrentRow, intCurrentColumn)
            xlsxSDFile.AutoFitColumn(1, intCurrentColumn)

            ' After autofit, if columns 1 and 2 total under 22, for example 6 + 10 = 16, they
            ' become 7 and 15. Otherwise column 1 alone is set to 7.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' Logged as "Procedure"; the exception is not rethrown.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
#End Region

End Module
